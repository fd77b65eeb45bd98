' Builds the CSV output for the list in two blocks: the print-range conditions the user chose, and
' a single total row. FncCSV_Write_FromTo reads the form gFrmプリント範囲 and the radio selections
' gintRbn1_Type, gintRbn3_Type and gintRbn2_Type, and writes one labelled line per condition
' through gobjCommDB.pfcCSV_Write_Item. fncCSV_Write_Total calls fncCSV_Write_Title for a
' 43-column header taken from entries 3 and 4 of gudt帳票ヘッダー項目Data. It then calls
' fncCSV_Write_Title_Data for the matching 43-column row built from the first row of gdtbTotal.
' Each block ends with an empty line, and a failed write shows the message fetched by
' FncGET_MSG(20, 20) and returns False.
Option Explicit On
Imports System.Data.OracleClient
Imports SK5101.ModSK5101_Main
Imports SK5101.ModSK5101_Sub

Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form

#Region "一覧作成"

    ''' <summary>
    ''' Writes the condition lines as a chain: each line is written only if the previous write
    ''' returned True, so the first failure skips every later condition line. Every line is a
    ''' caption followed by its value fields, each field ending in a comma. Returns False if any
    ''' write failed, including the closing empty line.
    ''' </summary>
    Private Function FncCSV_Write_FromTo() As Boolean

        Dim rtncode As Boolean = True

        ' Reused for every line; it is reset to an empty string before each field group so nothing
        ' carries over into the next line.
        Dim wkCSVBuffer As String

        '初期化
        wkCSVBuffer = ""

        '店ｺｰﾄﾞ(FROM)
        wkCSVBuffer = wkCSVBuffer & Replace(gFrmプリント範囲.lbl店舗.Text, "*", "") & ","
        ' The caption before this has every asterisk removed by Replace, so a label "*店舗" is
        ' written as "店舗"; the same stripping is applied to each lbl caption used for a value line
        ' below.
        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.lbl店舗NmFrom.Text & ","

        'ＣＳＶ出力（店舗）
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then

            '初期化
            wkCSVBuffer = ""
            '部門コード(FROM)
            wkCSVBuffer = wkCSVBuffer & Replace(gFrmプリント範囲.lbl部門.Text, "*", "") & ","
            wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.lbl部門NmFrom.Text & ","

            'ＣＳＶ出力（商品部門）
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                '初期化
                wkCSVBuffer = ""
                '季節コード(FROM)
                wkCSVBuffer = wkCSVBuffer & Replace(gFrmプリント範囲.lbl季節.Text, "*", "") & ","
                ' The season line holds the code and name for both ends of the range, split by a
                ' literal ～ field: caption, from code, from name, ～, to code, to name.
                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.txt季節From.Text & ","
                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.lbl季節NmFrom.Text & ","
                wkCSVBuffer = wkCSVBuffer & "～,"
                '季節コード(TO)
                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.txt季節To.Text & ","
                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.lbl季節NmTo.Text & ","

                'ＣＳＶ出力（季節）
                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                    '初期化
                    wkCSVBuffer = ""
                    'ラジオボタン１
                    wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.gbox_rbn_1.Text & ","

                    ' Only values 1 and 2 add an option label; any other value leaves the line
                    ' with just the group caption.
                    Select Case gintRbn1_Type
                        Case 1
                            '指定なし
                            wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn1_1.Text & ","
                        Case 2
                            '指定あり
                            wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn1_2.Text & ","
                    End Select


                    'ＣＳＶ出力（ラジオボタン1）
                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                        '初期化
                        wkCSVBuffer = ""
                        'ラジオボタン3
                        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.gbox_rbn_3.Text & ","

                        ' As with group 1, only values 1 and 2 add a label; any other value writes
                        ' the caption alone.
                        Select Case gintRbn3_Type
                            Case 1
                                '単品
                                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn3_1.Text & ","
                            Case 2
                                'クラス
                                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn3_2.Text & ","
                        End Select

                        'ＣＳＶ出力（ラジオボタン3）
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                            '初期化
                            wkCSVBuffer = ""
                            '作成パターン(FROM)
                            wkCSVBuffer = wkCSVBuffer & Replace(gFrmプリント範囲.lblレポート.Text, "*", "") & ","
                            ' CInt needs numeric text: "05" becomes 5 and "#0" writes it as "5".
                            ' Blank or non-numeric text makes CInt throw.
                            wkCSVBuffer = wkCSVBuffer & Format(CInt(gFrmプリント範囲.txtレポートFrom.Text), "#0") & ","

                            'ＣＳＶ出力（作成パターン)
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                                '初期化
                                wkCSVBuffer = ""
                                'ラジオボタン2
                                wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.gbox_rbn_2.Text & ","

                                ' Values 1 to 3 each pick one of three labels; any other value
                                ' writes only the caption.
                                Select Case gintRbn2_Type
                                    Case 1
                                        '日単位
                                        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn2_1.Text & ","
                                    Case 2
                                        '月単位
                                        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn2_2.Text & ","
                                    Case 3
                                        '週単位
                                        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.rbn2_3.Text & ","
                                End Select

                                'ＣＳＶ出力（ラジオボタン2）
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                                    '初期化
                                    wkCSVBuffer = ""
                                    '日付
                                    wkCSVBuffer = wkCSVBuffer & Replace(gFrmプリント範囲.lbl日付.Text, "*", "") & ","
                                    wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.txt日付From.Text & ","

                                    'ＣＳＶ出力（日付)
                                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                                        '初期化
                                        wkCSVBuffer = ""
                                        '（年月日）
                                        wkCSVBuffer = wkCSVBuffer & Replace(gFrmプリント範囲.lbl年月日.Text, "*", "") & ","
                                        ' Unlike the single date field above, this line carries a
                                        ' from/to pair joined by a ～ field.
                                        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.txt年月日From.Text & ","
                                        wkCSVBuffer = wkCSVBuffer & "～,"
                                        wkCSVBuffer = wkCSVBuffer & gFrmプリント範囲.txt年月日To.Text & ","

                                        'ＣＳＶ出力（年月日)
                                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
                                        Else
                                            ' A failure anywhere in the chain lands in exactly one
                                            ' of these Else branches, so rtncode records it once
                                            ' and no later condition line is attempted.
                                            rtncode = False
                                        End If
                                    Else
                                        rtncode = False
                                    End If
                                Else
                                    rtncode = False
                                End If
                            Else
                                rtncode = False
                            End If
                        Else
                            rtncode = False
                        End If
                    Else
                        rtncode = False
                    End If
                Else
                    rtncode = False
                End If
            Else
                rtncode = False
            End If
        Else
            rtncode = False
        End If

        'スペース１行出力
        wkCSVBuffer = ""
        ' Written after the chain whatever its result, so an empty separator line is attempted
        ' even when a condition line failed; its own failure also sets False.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
        Else
            rtncode = False
        End If

        ' The message is shown once for any failure in this method. FncGET_MSG fills mstrMsg_1,
        ' and the box appears only if that lookup returns True.
        If rtncode = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
        End If

        Return rtncode

    End Function

    ''' <summary>
    ''' ＣＳＶ出力（テータ）
    ''' </summary>
    ''' <returns>処理結果（True:成功,False:失敗)</returns>
    Private Function fncCSV_Write_Total() As Boolean

        ' Stays True only if the header, the total row and the trailing empty line are all
        ' written, in that order; a failure stops the later writes.
        Dim rtncode As Boolean = True

        If fncCSV_Write_Title() = True Then
            If fncCSV_Write_Title_Data() = True Then
                'ＣＳＶ出力（スペース１行）
                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, "") = True Then
                Else
                    rtncode = False
                End If
            Else
                rtncode = False
            End If
        Else
            rtncode = False
        End If

        ' fncCSV_Write_Title and fncCSV_Write_Title_Data already show this message when their own
        ' write fails, so a failure there displays it a second time here.
        If rtncode = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
        End If

        Return rtncode

    End Function

    ''' <summary>
    ''' Builds the single header line: 30 names from gudt帳票ヘッダー項目Data(3) followed by 13 from entry
    ''' 4, 43 columns in all, matching the 43 fields that fncCSV_Write_Title_Data writes. Every name
    ''' is followed by a comma, so the line ends with one.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim rtncode As Boolean = True

        Dim wkCSVBuffer As String = ""
        Dim wkCnt As Integer = 3

        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm1 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm2 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm3 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm4 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm5 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm6 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm7 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm8 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm9 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm10 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm11 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm12 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm13 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm14 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm15 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm16 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm17 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm18 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm19 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm20 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm21 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm22 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm23 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm24 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm25 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm26 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm27 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm28 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm29 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm30 & ","

        ' Index 4 continues the same line; only its first 13 names are used, bringing the count
        ' from 30 to 43.
        wkCnt = 4
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm1 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm2 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm3 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm4 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm5 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm6 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm7 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm8 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm9 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm10 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm11 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm12 & ","
        wkCSVBuffer = wkCSVBuffer & gudt帳票ヘッダー項目Data(wkCnt).mstrHeaderNm13 & ","

        'ＣＳＶ出力
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
            ' Returning False makes fncCSV_Write_Total skip the total row and the empty line.
            rtncode = False
        End If

        Return rtncode
    End Function

    ''' <summary>
    ''' Writes the one total line from gdtbTotal.Rows(0), which must exist; the numbered trailing
    ''' comments give each field's column. Fields are read with CInt, so each must be numeric and
    ''' not DBNull, and fractional values are rounded to an integer before use. Ratio columns are
    ''' left empty when a divisor or dividend is zero or negative, so nothing is divided by zero.
    ''' </summary>
    Private Function fncCSV_Write_Title_Data() As Boolean
        Dim rtncode As Boolean = True
        Dim drParent As DataRow

        Dim wkCSVBuffer As String = ""

        ' Column 1 is empty and column 2 holds the literal label トータル.
        wkCSVBuffer = wkCSVBuffer & "," & "トータル" & ","	'1,2

        '取得したデータをセット
        drParent = gdtbTotal.Rows(0)

        ' Columns 3 to 16 are left empty on the total line.
        wkCSVBuffer = wkCSVBuffer & ","	'3
        wkCSVBuffer = wkCSVBuffer & ","	'4
        wkCSVBuffer = wkCSVBuffer & ","	'5
        wkCSVBuffer = wkCSVBuffer & ","	'6
        wkCSVBuffer = wkCSVBuffer & ","	'7
        wkCSVBuffer = wkCSVBuffer & ","	'8
        wkCSVBuffer = wkCSVBuffer & ","	'9
        wkCSVBuffer = wkCSVBuffer & ","	'10
        wkCSVBuffer = wkCSVBuffer & ","	'11
        wkCSVBuffer = wkCSVBuffer & ","	'12
        wkCSVBuffer = wkCSVBuffer & ","	'13
        wkCSVBuffer = wkCSVBuffer & ","	'14
        wkCSVBuffer = wkCSVBuffer & ","	'15
        wkCSVBuffer = wkCSVBuffer & ","	'16


        ' Columns 17 to 22 are the KOSU fields in the fixed order 3W, 2W, 1W, 0W, HW, AU.
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("3W_KOSU")), "#0") & ","	'17
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("2W_KOSU")), "#0") & ","	'18
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("1W_KOSU")), "#0") & ","	'19
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("0W_KOSU")), "#0") & ","	'20
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("HW_KOSU")), "#0") & ","	'21
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("AU_KOSU")), "#0") & ","	'22


        ' VB Or evaluates both operands, so both fields are converted even when the first test
        ' already decides the result.
        If CInt(drParent("U_KOSU")) <= 0 Or _
                                CInt(drParent("Z0_KOSU")) <= 0 Then
            wkCSVBuffer = wkCSVBuffer & ","	'23
        Else
            ' The ratio Z0_KOSU / U_KOSU is scaled by gintRbn2_Type: unchanged in case 1, times 7
            ' in case 2, and in case 3 times the number formed by digits 7–8 of mintEnd月日付. With
            ' Z0_KOSU 150 and U_KOSU 60 the ratio is 2.5, written as 2.50, or 17.50 in case 2; in
            ' case 3 an eight-digit value ending in 30 gives 75.00. For any other type value
            ' nothing is appended, not even the comma, so every later field moves one column left.
            Select Case gintRbn2_Type
                Case 1
                    wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z0_KOSU")) / CInt(drParent("U_KOSU")), "#0.00") & ","	'23
                Case 2
                    wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z0_KOSU")) / CInt(drParent("U_KOSU")) * 7, "#0.00") & ","	'23
                Case 3
                    ' Mid needs mintEnd月日付 to have at least seven digits; a shorter value yields
                    ' an empty string and CDec throws.
                    wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z0_KOSU")) / CInt(drParent("U_KOSU")) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2)), "#0.00") & ","	'23

            End Select
        End If

        ' Columns 24 to 26 are the raw Z0, Z1 and Z counts.
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z0_KOSU")), "#0") & ","	'24
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z1_KOSU")), "#0") & ","	'25
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z_KOSU")), "#0") & ","	'26

        ' Column 27 repeats the column-23 calculation with Z_KOSU in place of Z0_KOSU. It has the
        ' same empty result for non-positive inputs and the same missing column for an unlisted
        ' gintRbn2_Type.
        If CInt(drParent("U_KOSU")) <= 0 Or _
                                CInt(drParent("Z_KOSU")) <= 0 Then
            wkCSVBuffer = wkCSVBuffer & ","	'27
        Else
            Select Case gintRbn2_Type
                Case 1
                    wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z_KOSU")) / CInt(drParent("U_KOSU")), "#0.00") & ","	'27
                Case 2
                    wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z_KOSU")) / CInt(drParent("U_KOSU")) * 7, "#0.00") & ","	'27
                Case 3
                    wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z_KOSU")) / CInt(drParent("U_KOSU")) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2)), "#0.00") & ","	'27
            End Select
        End If

        ' Columns 28 to 31 are the URKEI amounts for 3W, 2W, 1W and 0W.
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("3W_URKEI")), "#0") & ","	'28
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("2W_URKEI")), "#0") & ","	'29
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("1W_URKEI")), "#0") & ","	'30
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("0W_URKEI")), "#0") & ","	'31

        ' Column 32 is the 0W_URKEI share of gdecTotal_Urkei in percent, so 250 of 1000 gives
        ' 25.00. The test uses CInt but the division uses CDec, so the fraction of 0W_URKEI is
        ' kept in the quotient.
        If CInt(drParent("0W_URKEI")) <= 0 Or _
            gdecTotal_Urkei <= 0 Then
            wkCSVBuffer = wkCSVBuffer & ","	'32
        Else
            wkCSVBuffer = wkCSVBuffer & Format((CDec(drParent("0W_URKEI")) / gdecTotal_Urkei) * 100, "#0.00") & ","	'32
        End If

        ' Column 33 is U_URKEI minus U_DKEI; a negative difference is written with its minus sign.
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("U_URKEI")) - CInt(drParent("U_DKEI")), "#0") & ","	'33
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z0_UKEI")), "#0") & ","	'34
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("Z1_UKEI")), "#0") & ","	'35

        ' Column 36 is DKIN as a percentage of UKIN: 45 of 300 gives 15.00. It is empty if either
        ' value is zero or negative.
        If CInt(drParent("UKIN")) <= 0 Or _
            CInt(drParent("DKIN")) <= 0 Then
            wkCSVBuffer = wkCSVBuffer & ","	'36
        Else
            wkCSVBuffer = wkCSVBuffer & Format((CInt(drParent("DKIN")) / CInt(drParent("UKIN"))) * 100, "#0.00") & ","	'36
        End If


        ' Column 37 is U_UNEBIK as a percentage of U_UKEI, left empty when either is zero or
        ' negative.
        If CInt(drParent("U_UKEI")) <= 0 Or _
            CInt(drParent("U_UNEBIK")) <= 0 Then
            wkCSVBuffer = wkCSVBuffer & ","	'37
        Else
            wkCSVBuffer = wkCSVBuffer & Format((CInt(drParent("U_UNEBIK")) / CInt(drParent("U_UKEI"))) * 100, "#0.00") & ","	'37
        End If

        ' Column 38 is (U_URKEI - U_DKEI) / U_URKEI in percent: 1000 and 700 give 30.00. It is
        ' blank whenever either field is zero or negative.
        If CInt(drParent("U_URKEI")) <= 0 Or _
            CInt(drParent("U_DKEI")) <= 0 Then
            wkCSVBuffer = wkCSVBuffer & ","	'38
        Else
            wkCSVBuffer = wkCSVBuffer & Format(((CInt(drParent("U_URKEI")) - CInt(drParent("U_DKEI"))) / CInt(drParent("U_URKEI"))) * 100, "#0.00") & ","	'38
        End If

        ' Columns 39 to 42 are the S and AS counts and amounts, written as integers.
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("S_KOSU")), "#0") & ","	'39
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("S_UKEI")), "#0") & ","	'40
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("AS_KOSU")), "#0") & ","	'41
        wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("AS_UKEI")), "#0") & ","	'42

        ' Column 43 is U_UKEI as a percentage of U_UKEI plus Z_UKEI: 300 and 700 give 30.00.
        If CInt(drParent("U_UKEI")) <= 0 Or (CInt(drParent("U_UKEI")) + CInt(drParent("Z_UKEI"))) <= 0 Then

            wkCSVBuffer = wkCSVBuffer & ","	'43
        Else
            wkCSVBuffer = wkCSVBuffer & Format(CInt(drParent("U_UKEI")) / (CInt(drParent("U_UKEI")) + CInt(drParent("Z_UKEI"))) * 100, "#0.00") & ","	'43
        End If

        'ＣＳＶ出力
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkCSVBuffer) = True Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
            ' Returning False makes fncCSV_Write_Total skip the trailing empty line.
            rtncode = False
        End If

        Return rtncode
    End Function
#End Region


End Class
