' Part of mFrmSK5101. It copies the supplier, maker and season codes that the user ticked on the
' selection forms into the filter arrays of gFrm集計明細. It also runs the shared save dialog for PDF
' output and shows that dialog's result in the range panel's message line, and it declares a
' structure of string fields. Each copy routine turns on a fixed gPara基本 condition slot, empties
' its target array, then appends the code of every selected entry in order.
Option Strict On
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Extensibility
Imports DataDynamics.ActiveReports.Export.Pdf

Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form

#Region "集計指定を作成する処理"
    ''' <summary>
    ''' Example: selection flags False, True, True give index 0 and then index 1, so the array holds
    ''' 2 codes and mintSIIRE_Free_MAX is 2.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim intSiire_Max As Integer = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max
        With gFrm集計明細

            Dim intSiire As Integer = -1
            ' Slot 7 is marked as a condition even when nothing is selected. In that case the
            ' array stays empty and the count stays 0.
            .gPara基本(7).blnWhereFlag = True
            ' A zero-length array, so codes from an earlier run do not remain.
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            Dim intCnt As Integer
            For intCnt = 0 To intSiire_Max - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intCnt).blnSEL = True Then
                    intSiire = intSiire + 1
                    ' After each append the count equals the last index plus one.
                    .mintSIIRE_Free_MAX = intSiire + 1
                    ' The array grows by one element for each selected entry, and Preserve keeps
                    ' the codes already copied.
                    ReDim Preserve .mudtSIIRE_SET(intSiire)
                    .mudtSIIRE_SET(intSiire) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intCnt).intCd
                End If
            Next intCnt
        End With
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the supplier routine, for makers, using condition slot 8.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()
        Dim intMaker_Max As Integer = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
        With gFrm集計明細

            Dim intMaker As Integer = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True

            Dim intCnt As Integer
            For intCnt = 0 To intMaker_Max - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intCnt).blnSEL = True Then
                    intMaker = intMaker + 1
                    .mintMAKER_Free_MAX = intMaker + 1
                    ReDim Preserve .mudtMAKER_SET(intMaker)
                    .mudtMAKER_SET(intMaker) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intCnt).intCd
                End If
            Next intCnt
        End With
    End Sub

    ''' <summary>
    ''' Follows the same pattern for seasons, using condition slot 29.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intKisetu_Max As Integer = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        With gFrm集計明細

            Dim intKisetu As Integer = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            Dim intCnt As Integer
            For intCnt = 0 To intKisetu_Max - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intCnt).blnSEL = True Then
                    intKisetu = intKisetu + 1
                    .mintKISETU_Free_MAX = intKisetu + 1
                    ReDim Preserve .mudtKISETU_SET(intKisetu)
                    .mudtKISETU_SET(intKisetu) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intCnt).intCd
                End If
            Next intCnt
        End With
    End Sub
#End Region

#Region "PDF書出し設定 処理"

    '   機能:PDF書き出し処理を行う
    '       作成情報：08/01/14
    '-------------------------------------------------------------------------------
    Private Function subPDFFile_Out() As Integer

        ' Returns the status from the shared dialog unchanged, so the caller sees the same value
        ' that chose the message.
        Dim intRtn As Integer

        With gobjCommDB
            '共通ダイヤログに渡す値を設定
            .mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"     'タイトルバーのタイトル文字
            .mstrCSV_Write_Path = gstrIniPDF_PATH               '初期表示するパス 
            .mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"    '初期表示するファイル名
            .mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"   'ファイルの種類
            .mstrCSV_Write_Filter_Chk = ".PDF"                  '拡張子チェック用

            '共通ダイヤログ側の処理へ移動
            Call .pfcCSV_Write_Main()
            ' The status is read right after pfcCSV_Write_Main returns. It maps to message numbers
            ' as follows: 0 to 29, 1 to 21, 2 to 22, and any other value to 20.
            intRtn = .mintCSV_Write_Status

            ' Each status value picks its own message number, and every branch shows it in the
            ' panel's message line. If the message lookup fails, the previous text is shown unchanged.
            Select Case intRtn
                Case 0
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                Case 1
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                Case 2
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                Case Else
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
            End Select
        End With
        Return intRtn

    End Function
#End Region

    ''' <summary>
    ''' A plain structure of string fields for a report's title, store, periods, filter ranges,
    ''' check and radio states, header lines and printer name.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String                '帳票タイトル
        Public Xmlタイトル As String            'タイトル
        Public Xml店舗 As String                '店舗
        Public Xml年月 As String            '年月
        Public Xml日付 As String            '作成日時
        Public Xml大分類 As String                '大分類
        Public Xml分類 As String                '分類
        Public Xml部門 As String                '部門
        Public Xml仕入先 As String              '仕入先
        Public Xmlメーカー As String            'メーカー
        Public Xml商品 As String                '商品
        Public Xml得意先 As String              '得意先
        Public Xml担当者 As String              '担当者
        Public Xmlクラス As String              'クラス
        Public Xml委託 As String            '委託
        Public Xmlレポート As String
        Public Xmlレジ As String              'レジ
        Public Xml品番 As String              '品番
        Public Xmlカラー As String              'カラー
        Public Xmlサイズ As String              'サイズ
        Public Xml季節 As String              '季節
        Public Xml年月日 As String              '年月日
        Public Xml年月日２ As String            '年月日２
        Public Xml年月日３ As String            '年月日３
        Public Xml年月日４ As String            '年月日４
        Public Xmlチェック1 As String           'チェックボックス1
        Public Xmlチェック2 As String           'チェックボックス2
        Public Xmlラジオ1 As String             'ラジオボタン1
        Public Xmlラジオ2 As String             'ラジオボタン2
        Public Xmlラジオ3 As String             'ラジオボタン3
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

End Class
