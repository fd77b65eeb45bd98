' Loads definition rows into the shared gudt項目Data, gudtCommandData and gudt帳票ヘッダー項目Data arrays,
' builds keyed lookup tables, and uses the shared gFrm集計明細 object to fetch inventory,
' purchase/sales, weekly and cumulative figures. Each fetch function clears the object's
' parameters with subPara_new, sets hints, grouping and wanted columns, shows it with ShowDialog,
' and reads gblnCancel and gudtOutTable_1 afterwards. Four of them pass a distinct slot number to
' subdtbData_To_dtbMain_Syori to merge rows into gdtbMain; FncTANAKAN_Data_Set instead stores its
' result in gdtbWORK. FncdtbMAIN_Syori then sorts gdtbMain, ranks rows within each BUMON and drops
' rows ranked above gintLANK. The print-range handlers react to focus and radio events, and the
' CSV export opens a target through gobjCommDB and writes the header first.
Option Explicit On 
Imports System.Data.OracleClient
Partial Public Class mFrmSK5101
    Inherits Form

#Region "　　ワーク定義　　"

    '起動条件設定

#End Region

#Region "　　初期処理　　"

    ''' <summary>
    ''' Copies fields 1 to 18 of one split definition row into gudt項目Data(intI); element 0 is never
    ''' read. strData needs an upper bound of at least 18, or an IndexOutOfRangeException is raised.
    ''' Numeric fields go through CInt/CLng, so an empty or non-numeric field throws
    ''' InvalidCastException and leaves the entry half filled.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudt項目Data(intI).mstrName = strData(1)
        gudt項目Data(intI).mintFlag = CInt(strData(2))
        gudt項目Data(intI).mintKey = CInt(strData(3))
        gudt項目Data(intI).mintPosX = CInt(strData(4))
        gudt項目Data(intI).mintPosY = CInt(strData(5))
        gudt項目Data(intI).mintIndex = CInt(strData(6))
        gudt項目Data(intI).mintTabStop = CInt(strData(7))
        gudt項目Data(intI).mintHome = CInt(strData(8))
        gudt項目Data(intI).mintOrder = CInt(strData(9))
        gudt項目Data(intI).mintNoteFlag = CInt(strData(10))
        gudt項目Data(intI).mstrNoteContents = strData(11)
        ' Field 12 is read only when mintFlag is 1; for any other flag it is ignored and
        ' mintToTxtFlag is forced to 0.
        If gudt項目Data(intI).mintFlag = 1 Then
            gudt項目Data(intI).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(intI).mintToTxtFlag = 0
        End If
        ' Entry 16 keeps its initial range as text (only the To side is trimmed), so a value such
        ' as "00123" stays "00123". Every other entry parses the range into Long, where the same
        ' text becomes 123.
        If intI = 16 Then
            gudt項目Data(intI).mstrInitFrom = strData(13)
            gudt項目Data(intI).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(intI).mlngInitFrom = CLng(strData(13))
            gudt項目Data(intI).mlngInitTo = CLng(strData(14))
        End If
        gudt項目Data(intI).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(intI).mintCopyFlag = CInt(strData(16))
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)

    End Sub

    ''' <summary>
    ''' Maps array element n to gudtCommandData(n + 1) for n from 0 to 4, so the command slots are
    ''' 1-based. Elements past index 4 are ignored. A shorter array leaves the higher slots with
    ''' whatever they held before.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies elements 1 to 30 into header names 1 to 30 of entry intI; element 0 is skipped, and
    ''' the array needs an upper bound of at least 30.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub

#End Region

#Region "　　個別メニュー実行処理　　"

#Region "　　マスタ情報取得処理　　"

    ''' <summary>
    ''' Builds both lookup tables. Each helper adds columns with fixed names, so a second call on
    ''' the same tables raises DuplicateNameException.
    ''' </summary>
    Private Sub subMF_Index_Get()
        Call subMF_Index_Get_Tenpo()        '店舗テーブルのインデックスの形成
        Call subMF_Index_Get_SName()        '商品名テーブルのインデックスの形成
    End Sub

    Private Sub subMF_Index_Get_Tenpo()
        Dim pobjColumns(0) As DataColumn

        '店舗テーブルのインデックス機能をもたせる。
        pobjColumns(0) = gdtbTenpo.Columns.Add("CD", Type.GetType("System.Int32"))
        ' Making CD the primary key keeps CD unique and non-null and allows single-value lookups
        ' with Rows.Find(cd).
        gdtbTenpo.PrimaryKey = pobjColumns
        gdtbTenpo.Columns.Add("BUKACD", Type.GetType("System.String"))

        With gobjTenpo
            .mintKAISYA = gintIni会社
            .FncBUKA_DataTable_Get(gdtbTenpo, 0, 99999)
        End With
    End Sub
    Private Sub subMF_Index_Get_SName()
        Dim pobjColumn(1) As DataColumn

        '商品名テーブルのインデックス機能をもたせる。
        pobjColumn(0) = gdtbsname.Columns.Add("MAIN", Type.GetType("System.Int32"))
        ' Composite key: lookups need both values in key order, MAIN (Int32) then SUB (Int64),
        ' e.g. Rows.Find(New Object() {main, sub}).
        pobjColumn(1) = gdtbsname.Columns.Add("SUB", Type.GetType("System.Int64"))
        gdtbsname.PrimaryKey = pobjColumn
        gdtbsname.Columns.Add("NM", Type.GetType("System.String"))
        With gobjSname
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbsname)
        End With
    End Sub

    ''' <summary>
    ''' Shows the aggregation dialog with store, type, name, price and size columns, then hands the
    ''' WHERE text it produced to mclsTANAKAN_SUB with the configured company, store and terminal.
    ''' Returns False on cancel, or when fncTANAKAN_集計明細_SET returns False; in that case gdtbWORK
    ''' keeps its previous table.
    ''' </summary>
    Private Function FncTANAKAN_Data_Set() As Boolean
        Dim pblnRet As Boolean = True
        Dim pstrSQL_Where As String
        Dim pobjTANAKAN_SUB As clsTANAKAN_SUB.mclsTANAKAN_SUB


        With gFrm集計明細
            ' Called before any parameter is assigned, as in every function here that drives the
            ' shared gFrm集計明細 object.
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            ' Oracle optimizer hint text; Oracle honours it only where it directly follows the
            ' SELECT keyword of the statement built from it.
            .gParaヒント(0).strHinto = " /*+ INDEX(syohn syohn_idx_4) */ "
            '店舗単価
            .gPara基本(3).intGroup = 0
            '店舗種別
            .gPara基本(10).intGroup = 1
            '単価　
            .gPara取得(68).blnGetFlag = True
            '店舗
            .gPara明細(1).blnGetFlag = True
            '種別
            .gPara明細(2).blnGetFlag = True
            '商品名
            .gPara明細(4).blnGetFlag = True
            '単価　
            .gPara明細(15).blnGetFlag = True
            '容量
            .gPara明細(18).blnGetFlag = True
            '色名
            .gPara明細(19).blnGetFlag = True
            'サイズ名
            .gPara明細(20).blnGetFlag = True

            ' Runs after the specific flags and before ShowDialog, so whatever it sets is added on
            ' top of the settings above.
            Call sub集計明細_共通項目作成_1()

            .ShowDialog()

            ' Read as soon as the dialog closes, even on cancel, but used only on the non-cancel
            ' path.
            pstrSQL_Where = .mstrSQL_Where
            'デバック用
            mintSyohn_Co = .gudtOutTable_1.Rows.Count

            If .gblnCancel = False Then
                pobjTANAKAN_SUB = New clsTANAKAN_SUB.mclsTANAKAN_SUB

                With pobjTANAKAN_SUB
                    .mintKAISYA = gintIni会社
                    .mintTENPO = gintIni店舗
                    .mintTNMTNO = gintIni端末

                    pblnRet = .fncTANAKAN_集計明細_SET(pstrSQL_Where, True)
                End With

                ' Drops the helper reference once its single call has returned.
                pobjTANAKAN_SUB = Nothing

                ' DataTable is a reference type, so gdtbWORK and the dialog's gudtOutTable_1 then
                ' name the same table object.
                If pblnRet = True Then
                    '棚卸原票のデータが取得されたとき
                    gdtbWORK = .gudtOutTable_1

                End If
            Else
                pblnRet = False

            End If

        End With

        FncTANAKAN_Data_Set = pblnRet

    End Function

    ''' <summary>
    ''' Fetches stock quantities for a single day and merges them into gdtbMain slot 1. Of the
    ''' quantities, only item 11 is given intTotal41 = -1.
    ''' </summary>
    Private Function Fnc部門在庫_Get() As Boolean
        Dim pblnRet As Boolean = True

        With gFrm集計明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            '商品Ｍ
            .gblnTanaJanFlag = True
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_4) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_4) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_4) */ "
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '本日在庫
            .gPara基本(6).intGroup = 0
            '日時在庫 
            .gPara基本(8).intGroup = 1
            '本日在庫(自店)
            .gPara基本(26).intGroup = 2
            '部門
            .gPara基本(3).intGroup = 3
            '棚卸数量（呈示）
            .gPara取得(1).blnGetFlag = True : .gPara取得(1).intTotal41 = 1
            '調整在庫数量
            .gPara取得(7).blnGetFlag = True : .gPara取得(7).intTotal41 = 1
            '移動在庫数量
            .gPara取得(8).blnGetFlag = True : .gPara取得(8).intTotal41 = 1
            '日時在庫数量
            .gPara取得(9).blnGetFlag = True : .gPara取得(9).intTotal41 = 1
            '本日在庫数量
            .gPara取得(10).blnGetFlag = True : .gPara取得(10).intTotal41 = 1
            '本日不足数量
            .gPara取得(11).blnGetFlag = True : .gPara取得(11).intTotal41 = -1
            '手持不足数量
            .gPara取得(12).blnGetFlag = True : .gPara取得(12).intTotal41 = 1
            '自店在庫数量
            .gPara取得(41).blnGetFlag = True
            '部門
            .gPara明細(1).blnGetFlag = True
            '区分
            .gPara明細(2).blnGetFlag = True
            '節種
            .gPara明細(3).blnGetFlag = True
            '在庫日付
            .gPara基本(1).blnWhereFlag = False
            ' From and To are both gintE_Date, so the range covers exactly one day.
            .gPara基本(1).lngFrom = gintE_Date
            .gPara基本(1).lngTo = gintE_Date
            .ShowDialog()
            If .gblnCancel = False Then
                ' An empty result skips the merge but still returns True; only a cancel returns
                ' False.
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    Call subdtbData_To_dtbMain_Syori(1)
                End If
            Else
                pblnRet = False
            End If
        End With

        Fnc部門在庫_Get = pblnRet

    End Function

    ''' <summary>
    ''' Same flow as Fnc部門在庫_Get over the gintS_Date to gintE_Date range, with purchase and sales
    ''' amounts merged into slot 2.
    ''' </summary>
    Private Function Fnc部門仕入売上_Get() As Boolean
        Dim pblnRet As Boolean = True

        With gFrm集計明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .gblnTanaJanFlag = True
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_4) */ "
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '本日在庫
            .gPara基本(6).intGroup = 0
            '日時在庫 
            .gPara基本(8).intGroup = 1
            '本日在庫(自店)
            .gPara基本(26).intGroup = 2
            '仕入本体金額（純売上）
            .gPara取得(14).blnGetFlag = True

            '仕入処理区分による仕入数量１６年までは仕入処理区分 1 7 8 9 1 10
            .gPara取得(15).blnGetFlag = True

            '売上金額（純売上）（内税）：売上数量１６年までは売上処理区分 1 2 4 5  7 1 10 11
            .gPara取得(25).blnGetFlag = True
            '消費増税額　：税差額
            .gPara取得(51).blnGetFlag = True
            '本体値引額　
            .gPara取得(53).blnGetFlag = True
            '部門
            .gPara明細(1).blnGetFlag = True
            '区分
            .gPara明細(2).blnGetFlag = True
            '節種
            .gPara明細(3).blnGetFlag = True
            'メーカー
            .gPara明細(4).blnGetFlag = True
            '直入先
            .gPara明細(11).blnGetFlag = True
            '取引日付
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gintS_Date
            .gPara基本(1).lngTo = gintE_Date
            .ShowDialog()
            If .gblnCancel = False Then
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    Call subdtbData_To_dtbMain_Syori(2)
                End If
            Else
                pblnRet = False
            End If
        End With

        Fnc部門仕入売上_Get = pblnRet

    End Function

    ''' <summary>
    ''' Takes the week that lies intWeek weeks before gintMainDate and fetches sales quantity by
    ''' department and maker for that week. Rows go to slot intWeek + 4 (intWeek 0 gives 4, intWeek
    ''' 1 gives 5), or to slot 8 when blnHoliday is True.
    ''' </summary>
    Private Function Fnc週売上_Get(ByVal intWeek As Integer, ByVal blnHoliday As Boolean) As Boolean
        Dim pblnRet As Boolean = True
        Dim pdatWork As Date
        Dim pintWork As Integer

        ' Inserts slashes into the 8-digit yyyyMMdd integer (digits 1-4 / 5-6 / 7-8) and lets the
        ' text convert implicitly to Date.
        pdatWork = Format(gintMainDate, "0000/00/00")
        ' Steps back 7 days per week and converts back to a yyyyMMdd integer: intWeek 0 keeps the
        ' day, and intWeek 2 moves 14 days back.
        pintWork = CInt(Format(pdatWork.AddDays(intWeek * -7), "yyyyMMdd"))

        With gobj日付管理
            ' Start and end are set to that one day before Fnc日付範囲取得 and Fnc年月範囲取得 run; the week
            ' bounds are read later from mintStart週日付 and mintEnd週日付.
            .mintStartDate = pintWork
            .mintEndDate = pintWork
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            ' In holiday mode the start is replaced by the day before the week end, so the range
            ' becomes two days: the day before the end day, and the end day itself.
            If blnHoliday = True Then
                pdatWork = Format(.mintEnd週日付, "0000/00/00")
                .mintStart週日付 = CInt(Format(pdatWork.AddDays(-1), "yyyyMMdd"))
            End If
        End With

        With gFrm集計明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .gblnTanaJanFlag = True
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '本日在庫
            .gPara基本(6).intGroup = 0
            '日時在庫 
            .gPara基本(8).intGroup = 1
            '本日在庫(自店)
            .gPara基本(26).intGroup = 2
            '売上数量
            .gPara取得(51).blnGetFlag = True
            '部門
            .gPara明細(1).blnGetFlag = True
            'メーカー
            .gPara明細(4).blnGetFlag = True
            '取引日付
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付
            .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付
            .ShowDialog()
            If .gblnCancel = False Then
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    ' Holiday mode writes to the fixed slot 8; otherwise the slot follows intWeek.
                    If blnHoliday = True Then
                        Call subdtbData_To_dtbMain_Syori(8)
                    Else
                        Call subdtbData_To_dtbMain_Syori(intWeek + 4)
                    End If
                End If
            Else
                pblnRet = False
            End If
        End With

        Fnc週売上_Get = pblnRet

    End Function

    ''' <summary>
    ''' Fetches sales and tax-difference amounts by department, type and maker over every date up to
    ''' gintE_Date, and merges them into slot 9.
    ''' </summary>
    Private Function Fnc総仕入売上() As Boolean
        Dim pblnRet As Boolean = True

        With gFrm集計明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .gblnTanaJanFlag = True
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_4) */ "
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_4) */ "
            '本日在庫
            .gPara基本(6).intGroup = 0
            '日時在庫 
            .gPara基本(8).intGroup = 1
            '本日在庫(自店)
            .gPara基本(26).intGroup = 2
            '売上金額（純売上）（内税）：売上数量１６年までは売上処理区分 1 2 4 5  7 1 10
            .gPara取得(51).blnGetFlag = True
            '仕入処理区分による売上数量１６年までは売上処理区分 1 2 4 5  7 1 10

            '消費増税額
            .gPara取得(53).blnGetFlag = True
            '部門
            .gPara明細(1).blnGetFlag = True
            '節種
            .gPara明細(3).blnGetFlag = True
            'メーカー
            .gPara明細(4).blnGetFlag = True
            '取引日付
            .gPara基本(1).blnWhereFlag = True
            ' A lower bound of 0 is below any yyyyMMdd value, so the range starts with the
            ' earliest data.
            .gPara基本(1).lngFrom = 0
            .gPara基本(1).lngTo = gintE_Date
            .ShowDialog()
            If .gblnCancel = False Then
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    Call subdtbData_To_dtbMain_Syori(9)
                End If
            Else
                pblnRet = False
            End If
        End With

        Fnc総仕入売上 = pblnRet

    End Function

    ''' <summary>
    ''' Sorts gdtbMain, numbers the rows within each BUMON in U_LANK, and keeps only ranks up to
    ''' gintLANK. Must run after the merges into gdtbMain. Always returns True.
    ''' </summary>
    Private Function FncdtbMAIN_Syori() As Boolean
        Dim pblnRet As Boolean = True
        Dim i As Integer
        Dim pdtb As DataTable
        Dim pintBumon_Work As Integer
        Dim pintBumon_Bak As Integer

        '期間指定を２つに分割、売上個数２００２の期間４月＞12月２００３の期間４月＞12月
        'ソフト的にランクづけしたいが？～１０位だけ出力したい、
        '大分類（店コード）に売上高、売上個数高順

        Dim pintMaxRecord As Integer
        Dim pstrOrder As String = ""

        '最大要素数
        pintMaxRecord = gdtbMain.Rows.Count - 1

        '事業部、区分、節種、メーカー別の構成比＞５のフィルター
        '例の場合１＞プラス順例２＞マイナス順などソート機能
        pintBumon_Work = 0

        'SORT指定
        If gintRbn1_Type = 1 And gintRbn3_Type = 1 Then
            ' Rbn1 value 1 sorts descending and value 2 ascending; Rbn3 value 1 sorts by sales
            ' amount (U_URKEI) first and value 2 by quantity (U_KOSU) first. BUMON always leads
            ' the sort, so the rank loop sees each department as one contiguous block.
            pstrOrder = " BUMON , U_URKEI DESC , U_KOSU DESC "
        ElseIf gintRbn1_Type = 1 And gintRbn3_Type = 2 Then
            pstrOrder = " BUMON , U_KOSU  DESC , U_URKEI DESC  "
        ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 1 Then
            pstrOrder = " BUMON , U_URKEI , U_KOSU "
        ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 2 Then
            pstrOrder = " BUMON , U_KOSU ,U_URKEI "
        End If
        ' MAKER and HINBAN are appended in ascending order as tie-breakers after the two key
        ' columns.
        pstrOrder = pstrOrder & " ,MAKER , HINBAN "

        Dim dtv1 As DataView = gdtbMain.DefaultView
        ' Clone copies the columns and constraints but no rows, giving an empty table to receive
        ' the sorted copy.
        pdtb = gdtbMain.Clone

        ' Iterating the view after Sort is set returns rows in sort order, while gdtbMain's own
        ' row order is unchanged.
        dtv1.Sort = pstrOrder

        '並び替えたデータをコピーして入れる
        For Each drv As DataRowView In dtv1
            ' ImportRow copies values and row state, so pdtb ends up holding the rows physically
            ' in sorted order.
            pdtb.ImportRow(drv.Row)
        Next

        'dTableのデータを削除
        gdtbMain.Clear()

        ' From here gdtbMain is the sorted copy. The old table was emptied just before, so
        ' anything still holding it sees no rows.
        gdtbMain = pdtb

        '最初limitとなるデータを求める
        Dim pintLankWork As Integer
        pintLankWork = 1

        Dim pintRowNo As Integer

        ' pintBumon_Bak starts at 0. A change of BUMON restarts the counter at 1, and the same
        ' BUMON adds 1: BUMON 10, 10, 10, 20 gives ranks 1, 2, 3, 1.
        For i = 0 To pintMaxRecord
            Dim dr As DataRow = gdtbMain.Rows(i)

            pintBumon_Work = CInt(dr("BUMON"))  'マスター更新配列のセット
            If pintBumon_Work = pintBumon_Bak Then
                pintLankWork += 1
            Else
                pintBumon_Bak = pintBumon_Work
                pintLankWork = 1
            End If
            ' gdtbMain must already contain a U_LANK column, or this assignment throws
            ' ArgumentException.
            dr.Item("U_LANK") = pintLankWork
        Next

        'gintLANK超える行削除
        For i = pintMaxRecord To 0 Step -1
            ' Walks from the last row back to the first, so removing a row never shifts the
            ' indexes still to be visited.
            Dim dr As DataRow = gdtbMain.Rows(i)  'マスター更新配列のセット

            pintRowNo = CInt(dr("U_LANK"))
            ' With gintLANK 2, the example ranks 1, 2, 3, 1 lose only the third row, leaving the
            ' top two of each department.
            If pintRowNo > gintLANK Then
                gdtbMain.Rows.Remove(dr)
            End If
        Next

        FncdtbMAIN_Syori = pblnRet

    End Function

#End Region

#End Region

#Region "　　共通コントロール制御　　"

#Region "　　帳票用　共通項目　　"

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
            Case 1  '対象処理店舗コード
        End Select
    End Sub

    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲
            ' Puts the report title into the first header slot before mcntHP_Disp redraws it, then
            ' places the cursor on the start-store box.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()
            .txt店舗From.Focus()
        End With
    End Sub

    Public Sub gFrmプリント範囲_Disp_New_Go()

        With gFrmプリント範囲
            ' 99999 selects the store-aware layout. There, item 1's mintFlag decides whether input
            ' starts at the store range (1) or at the date with free store selection; any other
            ' value starts at the date box.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then      '帳票パターンマスターの店抽出項目規定=1の時
                    .txt店舗From.Focus()
                Else                                    '帳票パターンマスターの店抽出項目規定=0の時
                    .txt年月日From.Focus()  'Start店ｺｰﾄﾞから年月日へ
                    .Sub店舗自由選択()
                End If
            Else    '店関連が無い時
                .txt日付From.Focus()
            End If
        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        Select Case e
            Case 1  ' 開始店舗ＣＳＶコード　（至店チェック）
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        ' Guards against a form that has not been created. The cancel flag is reset at the end on
        ' every path, so it suppresses the checks for one lost-focus event only.
        If IsNothing(gFrmプリント範囲) = True Then Exit Sub
        If gFrmプリント範囲.mblnChk_Cancel = False Then
            Select Case e
                Case 1  '対象処理店舗コード
            End Select
        End If
        gFrmプリント範囲.mblnChk_Cancel = False
    End Sub

    '帳票用　共通項目　2003/02/24
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1  '店舗ＣＳＶ
            Case 2  'ＣＳＶ
            Case 3  '全店
            Case 4  '選択店除く
            Case 5  '選択店
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1  '店舗ＣＳＶ
            Case 2  'ＣＳＶ
            Case 3  '全店
            Case 4  '選択店除く
            Case 5  '選択店
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1  '店舗ＣＳＶ
            Case 2  'ＣＳＶ
            Case 3  '全店
            Case 4  '選択店除く
            Case 5  '選択店
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e
            Case 1  '除外
            Case 2  'ＣＳＶ
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1  '印字なし
            Case 2  '４８頁
            Case 3  '２４頁
            Case 4  '１２頁
            Case 5  '６頁
        End Select

    End Sub

    '### 起動条件設定　呼出し
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' Repeated focus events for the same e return at once. Each free-selection list (102
        ' department, 104 maker, 105 season) is loaded once, guarded by its own flag, and any
        ' other e only updates mintBakGot_e.
        If mintBakGot_e = e Then Exit Sub

        mintBakGot_e = e

        With gFrmプリント範囲

            Select Case e
                Case 102    '部門起動条件
                    If mblnBumonFree_Get = False Then
                        Call .Sub部門自由選択()
                        mblnBumonFree_Get = True
                    End If
                Case 104    'メーカー起動条件
                    If mblnMakerFree_Get = False Then
                        Call .Subメーカー自由選択()
                        mblnMakerFree_Get = True
                    End If
                Case 105    '季節起動条件
                    If mblnkisetFree_Get = False Then
                        Call .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If

            End Select
        End With
    End Sub

    Private Sub sub表示実行()

        Dim pblnRet As Boolean
        Dim plngF_Qty As Long = 0


    End Sub

    ''' <summary>
    ''' Shows message 26 and sets the title, folder, file name and filter on gobjCommDB before
    ''' pfcCSV_Write_Main runs. Status 0 writes the header, totals and items in that order. Statuses
    ''' 1 and 2 show messages 21 and 22, and any other status shows message 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim pintReturn_Stats As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

        ' Both full-width and half-width spaces are stripped from the title used in the dialog
        ' caption and file name.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When gintIniCSV_WRITE_Last is 1, the folder used by the last successful export is
        ' offered; otherwise the configured path is used.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' The file name becomes the spaceless title, an underscore, the program ID and .csv.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()

        pintReturn_Stats = gobjCommDB.mintCSV_Write_Status

        If pintReturn_Stats = 0 Then
            ' Each later write step runs only if the one before it returned True, so a failure
            ' stops the chain.
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Total() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

                        ' The chosen folder is kept only after all three steps succeed, so the
                        ' next export with the last-path option starts there.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

                    End If
                End If
            End If
        ElseIf pintReturn_Stats = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

            End With
        ElseIf pintReturn_Stats = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

            End With
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

            End With
        End If
    End Sub

    ''' <summary>
    ''' Writes a first line of the spaceless title followed by the program ID in parentheses and
    ''' CRLF, then the range lines through FncCSV_Write_FromTo. Either failure jumps to the label,
    ''' shows message 20 in a MsgBox and returns False.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim pblnRet As Boolean = True
        Dim pstrString As String

        pstrString = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, pstrString) = True Then
            If FncCSV_Write_FromTo() = True Then
            Else
                pblnRet = False
                GoTo fncCSV_Write_Head_END
            End If
        Else
            pblnRet = False
            GoTo fncCSV_Write_Head_END
        End If


' Success also falls through to this label, but the message appears only when pblnRet is False.
fncCSV_Write_Head_END:
        If pblnRet = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            pblnRet = False
        End If

        fncCSV_Write_Head = pblnRet

    End Function

#End Region

#End Region

End Class
