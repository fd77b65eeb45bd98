' Merges rows from summary tables into two form-level tables, then writes the main table out as
' CSV lines. Each merge looks a row up by its composite key and either inserts a new row or adds
' the source values into columns chosen by a type code. `gItemData` carries the key from the
' lookup step to the insert step, so both run for the same row in sequence. `gdecTotal_Urkei` is
' accumulated during type 2 merges and later divides the 0W sales share in the CSV, so merging has
' to finish before `fncCSV_Write_Item` runs.
Imports System.Data.OracleClient

Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when the title and every data line are written; returns False if the title
    ''' write fails (no lines are written) or a line write fails (writing stops at that row).
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim intLoopCnt As Integer
        Dim intRowCnt As Integer
        Dim dteS As DateTime
        Dim dteH As DateTime
        Dim rowTarget As DataRow
        Dim strBuf As String

        ' Rows are written in `gdtbMain` order; with zero rows only the title is written and the
        ' result stays True.
        intRowCnt = gdtbMain.Rows.Count
        intLoopCnt = 0
        fncCSV_Write_Item = True
        If fncCSV_Write_Title() = True Then
            With gFrmプリント範囲
                '明細書き込み
                .CntFP.mcntFPintPbar(0) = intRowCnt - 1 'プログレスバーに最大値を設定
                .CntFP.mcntFPintPbar(1) = 0    'プログレスバーに初期値を設定
                fncCSV_Write_Item = True
                ' The progress value is set to the loop index, so the last row reaches the maximum
                ' of row count minus one.
                For intLoopCnt = 0 To intRowCnt - 1
                    .CntFP.mcntFPintPbar(1) = intLoopCnt
                    .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                    rowTarget = gdtbMain.Rows(intLoopCnt)
                    ' Each field is appended followed by a comma, so every line ends with a comma
                    ' and blank fields are just commas that keep later columns in place.
                    strBuf = ""
                    strBuf = strBuf & ","       'ダミー部門
                    strBuf = strBuf & ","       'ダミーメーカー
                    strBuf = strBuf & ","       'ダミー品番
                    ' The `####0` format still prints a zero rank as `0`.
                    strBuf = strBuf & Format(CInt(rowTarget("W_LANK")), "####0") & ","
                    strBuf = strBuf & Format(CInt(rowTarget("T_LANK")), "####0") & ","
                    ' Department and maker codes are written as names looked up by code, while the
                    ' item number and name are copied as they are.
                    strBuf = strBuf & gFncBUMON_Nm_Get(CInt(rowTarget("BUMON"))) & ","
                    strBuf = strBuf & gFncMAKER_Nm_Get(CInt(rowTarget("MAKER"))) & ","
                    strBuf = strBuf & CStr(rowTarget("HINBAN")) & ","
                    strBuf = strBuf & CStr(rowTarget("NAME")) & ","
                    strBuf = strBuf & ","       '棚番
                    ' An `SSDATE` of zero means no arrival date, so the elapsed-days field is left
                    ' blank.
                    If CInt(rowTarget("SSDATE")) = 0 Then
                        strBuf = strBuf & ","   '入荷機関
                    Else
                        ' `SSDATE` holds eight digits, year, month and day; formatting with
                        ' `0000/00/00` puts slashes between them, and the string is then converted
                        ' implicitly to a `DateTime`.
                        dteS = Format(CInt(rowTarget("SSDATE")), "0000/00/00")    '開始日
                        ' The start date is taken from the print-range form's From text box:
                        ' slashes are stripped, the digits are read as an integer and reformatted
                        ' in the same way.
                        dteH = Format(CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", "")), "0000/00/00")

                        ' Inclusive day count: the absolute difference plus one, so the same day
                        ' gives 1 and dates three days apart give 4, whichever comes first.
                        strBuf = strBuf & Format(Math.Abs(DateDiff(DateInterval.DayOfYear, dteS, dteH)) + 1, "#0") & ","
                    End If
                    ' Unlike the elapsed-days field, the raw date is always written, so a missing
                    ' date appears as `0`.
                    strBuf = strBuf & Format(CInt(rowTarget("SSDATE")), "0") & ","          '入荷年月日
                    strBuf = strBuf & Format(CInt(rowTarget("UKIN")), "#0") & ","           '上代

                    strBuf = strBuf & ","                                                   '伝票番号
                    strBuf = strBuf & ","                                                   '入荷店
                    strBuf = strBuf & ","                                                   '仕入先頭6
                    strBuf = strBuf & Format(CInt(rowTarget("3W_KOSU")), "#0") & ","        '3W個数
                    strBuf = strBuf & Format(CInt(rowTarget("2W_KOSU")), "#0") & ","        '2W個数
                    strBuf = strBuf & Format(CInt(rowTarget("1W_KOSU")), "#0") & ","        '1W個数
                    strBuf = strBuf & Format(CInt(rowTarget("0W_KOSU")), "#0") & ","        '0W個数
                    strBuf = strBuf & Format(CInt(rowTarget("HW_KOSU")), "#0") & ","        '月前個数
                    strBuf = strBuf & Format(CInt(rowTarget("AU_KOSU")), "#0") & ","        '合計個数
                    'ここから－－－－－－－－－－－－－－－－－－－－
                    If (CInt(rowTarget("U_KOSU")) <= 0 Or CInt(rowTarget("Z0_KOSU")) <= 0) Then
                        '平均売価重みつけ率
                        strBuf = strBuf & ","
                    Else
                        ' `/` on two Integers yields a fractional result here. `Z0_KOSU / U_KOSU`
                        ' is scaled by the period type: 1 as is, 2 times 7, 3 times the two digits
                        ' at positions 7–8 of `mintEnd月日付`. For example, `Z0_KOSU` 30 and `U_KOSU`
                        ' 10 with type 2 give 3 × 7 = `21.00`.
                        Select Case gintRbn2_Type
                            Case 1
                                '月数
                                strBuf = strBuf & Format(CInt(rowTarget("Z0_KOSU")) / CInt(rowTarget("U_KOSU")), "#0.00") & ","
                            Case 2
                                '週数
                                strBuf = strBuf & Format(CInt(rowTarget("Z0_KOSU")) / CInt(rowTarget("U_KOSU")) * 7, "#0.00") & ","
                            Case 3
                                '日数
                                strBuf = strBuf & Format(CInt(rowTarget("Z0_KOSU")) / CInt(rowTarget("U_KOSU")) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2)), "#0.00") & ","
                        End Select
                    End If
                    'ここまで－－－－－－－－－－－－－－－－－－－－
                    strBuf = strBuf & Format(CInt(rowTarget("Z0_KOSU")), "#0") & ","        '0W除く個数
                    strBuf = strBuf & Format(CInt(rowTarget("Z1_KOSU")), "#0") & ","        '月前除く個数
                    strBuf = strBuf & Format(CInt(rowTarget("Z_KOSU")), "#0") & ","         '棚不一致数
                    'ここから－－－－－－－－－－－－－－－－－－－－
                    If (CInt(rowTarget("U_KOSU")) <= 0 Or CInt(rowTarget("Z_KOSU")) <= 0) Then
                        '平均売価重みつけ率
                        strBuf = strBuf & ","
                    Else
                        ' Same period scaling as above, applied to `Z_KOSU`; a non-positive sales
                        ' or mismatch count leaves the field blank, so there is no division by
                        ' zero.
                        Select Case gintRbn2_Type
                            Case 1
                                '月数
                                strBuf = strBuf & Format(CInt(rowTarget("Z_KOSU")) / CInt(rowTarget("U_KOSU")), "#0.00") & ","
                            Case 2
                                '週数
                                strBuf = strBuf & Format(CInt(rowTarget("Z_KOSU")) / CInt(rowTarget("U_KOSU")) * 7, "#0.00") & ","
                            Case 3
                                '日数
                                strBuf = strBuf & Format(CInt(rowTarget("Z_KOSU")) / CInt(rowTarget("U_KOSU")) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2)), "#0.00") & ","
                        End Select
                    End If
                    'ここまで－－－－－－－－－－－－－－－－－－－－
                    strBuf = strBuf & Format(CInt(rowTarget("3W_URKEI")), "#0") & ","       '3W売上計
                    strBuf = strBuf & Format(CInt(rowTarget("2W_URKEI")), "#0") & ","       '2W売上計
                    strBuf = strBuf & Format(CInt(rowTarget("1W_URKEI")), "#0") & ","       '1W売上計
                    strBuf = strBuf & Format(CInt(rowTarget("0W_URKEI")), "#0") & ","       '0W売上計
                    'ここから－－－－－－－－－－－－－－－－－－－－
                    If (CInt(rowTarget("0W_URKEI")) <= 0 Or gdecTotal_Urkei <= 0) Then
                        strBuf = strBuf & ","
                    Else
                        ' For example, 0W sales of 250 against a total of 1000 give `25.00`.
                        strBuf = strBuf & Format(CDec(rowTarget("0W_URKEI")) / gdecTotal_Urkei * 100, "#0.00") & ","
                    End If
                    'ここまで－－－－－－－－－－－－－－－－－－－－
                    strBuf = strBuf & Format(CInt(rowTarget("U_URKEI")) - CInt(rowTarget("U_DKEI")), "#0") & ","    '売上計
                    strBuf = strBuf & Format(CInt(rowTarget("Z0_UKEI")), "#0") & ","    '0W除く売上計
                    strBuf = strBuf & Format(CInt(rowTarget("Z1_UKEI")), "#0") & ","    '月前除く売上計

                    '粗利額
                    If (CInt(rowTarget("UKIN")) <= 0 Or CInt(rowTarget("DKIN")) <= 0) Then
                        strBuf = strBuf & ","
                    Else
                        ' Written only when both `UKIN` and `DKIN` are positive; a `DKIN` of 30
                        ' with a `UKIN` of 120 gives `25.00`.
                        strBuf = strBuf & Format(CInt(rowTarget("DKIN")) / CInt(rowTarget("UKIN")) * 100, "#0.00") & ","
                    End If
                    '値引率
                    If (CInt(rowTarget("U_UKEI")) <= 0 Or CInt(rowTarget("U_UNEBIK")) <= 0) Then
                        strBuf = strBuf & ","
                    Else
                        ' `U_UNEBIK` is stored negated during merging, so a negative discount in
                        ' the source becomes positive here. A value of zero or below leaves this
                        ' field blank.
                        strBuf = strBuf & Format(CInt(rowTarget("U_UNEBIK")) / CInt(rowTarget("U_UKEI")) * 100, "#0.00") & ","
                    End If

                    '純利率
                    If (CInt(rowTarget("U_URKEI")) <= 0 Or CInt(rowTarget("U_DKEI")) <= 0) Then
                        strBuf = strBuf & ","
                    Else
                        ' Margin over sales: sales of 1000 with cost of 700 give (1000 − 700) /
                        ' 1000 × 100 = `30.00`.
                        strBuf = strBuf & Format((CInt(rowTarget("U_URKEI")) - CInt(rowTarget("U_DKEI"))) / CInt(rowTarget("U_URKEI")) * 100, "#0.00") & ","
                    End If

                    strBuf = strBuf & Format(CInt(rowTarget("S_KOSU")), "#0") & ","     '仕入個数
                    strBuf = strBuf & Format(CInt(rowTarget("S_UKEI")), "#0") & ","     '仕入売価
                    strBuf = strBuf & Format(CInt(rowTarget("AS_KOSU")), "#0") & ","    '当年仕入個数
                    strBuf = strBuf & Format(CInt(rowTarget("AS_UKEI")), "#0") & ","     '当年仕入売価

                    '平均売価
                    If (CInt(rowTarget("U_UKEI")) <= 0 Or CInt(rowTarget("U_UKEI")) + CInt(rowTarget("Z_UKEI")) <= 0) Then
                        strBuf = strBuf & ","
                    Else
                        ' Share of sold price value in sold plus mismatched value: `U_UKEI` 800
                        ' and `Z_UKEI` 200 give `80.00`.
                        strBuf = strBuf & Format(CInt(rowTarget("U_UKEI")) / (CInt(rowTarget("U_UKEI")) + CInt(rowTarget("Z_UKEI"))) * 100, "#0.00") & ","
                    End If

                    ' The line goes out under the program ID. On failure, message 20/20 is shown
                    ' only if it can be fetched, and the loop stops, so later rows are not
                    ' written.
                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuf) = False Then
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) = True Then
                                MsgBox(.mstrMsg_1)
                            End If
                        End With
                        fncCSV_Write_Item = False
                        Exit For
                    End If
                Next intLoopCnt
            End With
        Else
            ' A failed title write skips the whole detail loop.
            fncCSV_Write_Item = False
        End If
    End Function

    ''' <summary>
    ''' For the listed type codes, every row of `gudtOutTable_1` on the summary form is merged into
    ''' `gdtbMain`; any other code, such as 3, merges nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        Dim intRowCnt As Integer
        Dim introwLoop As Integer

        With gFrm集計明細
            Select Case intType
                Case 1, 2, 4, 5, 6, 7, 8, 9
                    intRowCnt = .gudtOutTable_1.Rows.Count
                    For introwLoop = 0 To intRowCnt - 1
                        '行単位の取込み
                        Call subRowData_Syori(intType, .gudtOutTable_1.Rows(introwLoop))
                    Next introwLoop
            End Select
        End With

    End Sub

    '　　機能：行単位の取込み																　	*
    '　　引数：intType		= 	処理Ｉ/Ｆ															    *
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)
        ' Key values in the order department, maker, item number. `Rows.Find` needs `gdtbMain` to
        ' have a primary key whose columns are in this same order.
        Dim alist(2) As Object

        ' These `gItemData` fields are also read by `subMain_Insert` for the new row's key, so
        ' they must be set before it is called.
        gItemData.intBUMON = CInt(dROW.Item("GBUMON"))
        gItemData.intMaker = CInt(dROW.Item("GMAKER"))
        ' The item number is trimmed so that padded and unpadded values match the same key.
        gItemData.strHINBAN = CStr(dROW.Item("GHINBAN")).Trim

        alist(0) = gItemData.intBUMON
        alist(1) = gItemData.intMaker
        alist(2) = gItemData.strHINBAN

        Dim rowFind As DataRow
        rowFind = gdtbMain.Rows.Find(alist)

        ' A new key creates a row; an existing key has this row's values added to it.
        If rowFind Is Nothing Then
            'Main_Insert処理
            Call subMain_Insert(intType, dROW)
        Else
            'Main_UpDate処理
            Call subMain_UpDate(intType, rowFind, dROW)
        End If

    End Sub

    Private Sub subMain_Insert(ByVal intType As Integer, ByVal dROW As DataRow)
        Dim rowNew As DataRow

        ' `subMain_UpDate` reads the new row's counters with `CType` to `Decimal`, which throws on
        ' `DBNull`, so those columns need non-null defaults such as zero.
        rowNew = gdtbMain.NewRow
        rowNew.Item("BUMON") = gItemData.intBUMON
        rowNew.Item("MAKER") = gItemData.intMaker
        rowNew.Item("HINBAN") = gItemData.strHINBAN

        ' Counters are filled before the row is added. `Find` has already shown that the key is
        ' absent, so the `Add` does not hit a duplicate key.
        Call subMain_UpDate(intType, rowNew, dROW)

        gdtbMain.Rows.Add(rowNew)
    End Sub

    ''' <summary>
    ''' Adds values from the source row into the columns that belong to `intType`. Each case touches
    ''' only its own columns, so merging several types into one row builds up its totals
    ''' independently.
    ''' </summary>
    Private Sub subMain_UpDate(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dROW As DataRow)
        Dim alist(0) As Object
        Dim rowFind_Tenpo As DataRow

        Select Case intType
            Case 1
                '１．棚卸データより棚不一致数作成()
                RowFind.Item("Z_KOSU") = CType(RowFind.Item("Z_KOSU"), Decimal) + CType(dROW.Item("TOT1_KOSU"), Decimal)    '個数
                RowFind.Item("Z_UKEI") = CType(RowFind.Item("Z_UKEI"), Decimal) + CType(dROW.Item("TOT1_UKEI"), Decimal)    '売上計

                '棚不一致なので、戻り
                alist(0) = CInt(dROW.Item("GTENPO"))
                ' Stores are looked up by `GTENPO`: a store with `BUKACD` 0 adds to the `Z0_`
                ' columns and any other store adds to `Z1_`. An unknown store adds only to the
                ' `Z_` totals, so `Z_` equals `Z0_` plus `Z1_` only when every store is found.
                rowFind_Tenpo = gdtbTenpo.Rows.Find(alist)

                If (rowFind_Tenpo Is Nothing) = False Then

                    '営業の場合
                    If CInt(rowFind_Tenpo.Item("BUKACD")) = 0 Then
                        RowFind.Item("Z0_KOSU") = CType(RowFind.Item("Z0_KOSU"), Decimal) + CType(dROW.Item("TOT1_KOSU"), Decimal)    '個数
                        RowFind.Item("Z0_UKEI") = CType(RowFind.Item("Z0_UKEI"), Decimal) + CType(dROW.Item("TOT1_UKEI"), Decimal)    '売上計
                    Else
                        '営業以外の場合
                        RowFind.Item("Z1_KOSU") = CType(RowFind.Item("Z1_KOSU"), Decimal) + CType(dROW.Item("TOT1_KOSU"), Decimal)    '個数
                        RowFind.Item("Z1_UKEI") = CType(RowFind.Item("Z1_UKEI"), Decimal) + CType(dROW.Item("TOT1_UKEI"), Decimal)    '売上計
                    End If
                End If

            ' Type 2 fills both the purchase (`S_`) and sales (`U_`) columns and is the only case
            ' that adds to `gdecTotal_Urkei`.
            Case 2
                '２．仕入データから仕入・売上作成()
                RowFind.Item("S_KOSU") = CType(RowFind.Item("S_KOSU"), Decimal) + CType(dROW.Item("SIR_KOSU"), Decimal)  '仕入個数
                RowFind.Item("SH_KOSU") = CType(RowFind.Item("SH_KOSU"), Decimal) + CType(dROW.Item("SIR_H_KOSU"), Decimal)  '仕入返品個数
                RowFind.Item("S_DKEI") = CType(RowFind.Item("S_DKEI"), Decimal) + CType(dROW.Item("SIRALL_DKEI"), Decimal)  '原価計
                RowFind.Item("S_UKEI") = CType(RowFind.Item("S_UKEI"), Decimal) + CType(dROW.Item("SIRALL_UKEI"), Decimal)  '売価計

                RowFind.Item("U_KOSU") = CType(RowFind.Item("U_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal) '売上個数
                RowFind.Item("U_DKEI") = CType(RowFind.Item("U_DKEI"), Decimal) + CType(dROW.Item("URIALL_DKEI"), Decimal) '売上原価
                RowFind.Item("U_UKEI") = CType(RowFind.Item("U_UKEI"), Decimal) + CType(dROW.Item("URIALL_UKEI"), Decimal) '売価計
                RowFind.Item("U_URKEI") = CType(RowFind.Item("U_URKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal) '売上計
                ' The source discount is multiplied by −1 before adding, so a negative discount
                ' amount in the source builds up as a positive total.
                RowFind.Item("U_UNEBIK") = CType(RowFind.Item("U_UNEBIK"), Decimal) + CType(dROW.Item("URI_N_UNEBIK"), Decimal) * -1  '値引き額

                'U/LANK売上計集計処理以降で使用する為Struct変数に格納しておく。
                gdecTotal_Urkei = gdecTotal_Urkei + CType(dROW.Item("URIALL_URKEI"), Decimal)  '売上計

            ' Types 4 to 8 all read `URIALL_KOSU` and `URIALL_URKEI`; only the target bucket
            ' differs: 7 to 3W, 6 to 2W, 5 to 1W, 4 to 0W, 8 to HW.
            Case 7
                '７．取込みデータの3W作成()
                RowFind.Item("3W_KOSU") = CType(RowFind.Item("3W_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal)    '個数
                RowFind.Item("3W_URKEI") = CType(RowFind.Item("3W_URKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal)    '売上計
            Case 6
                '６．取込みデータの2W作成()
                RowFind.Item("2W_KOSU") = CType(RowFind.Item("2W_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal)    '個数
                RowFind.Item("2W_URKEI") = CType(RowFind.Item("2W_URKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal)    '売上計
            Case 5
                '５．取込みデータの1W作成()
                RowFind.Item("1W_KOSU") = CType(RowFind.Item("1W_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal)    '個数
                RowFind.Item("1W_URKEI") = CType(RowFind.Item("1W_URKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal)    '売上計
            Case 4
                '４．取込みデータの0W作成()
                RowFind.Item("0W_KOSU") = CType(RowFind.Item("0W_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal)    '個数
                RowFind.Item("0W_URKEI") = CType(RowFind.Item("0W_URKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal)    '売上計
            Case 8
                '８．取込みデータの月前作成()
                RowFind.Item("HW_KOSU") = CType(RowFind.Item("HW_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal)    '個数
                RowFind.Item("HW_URKEI") = CType(RowFind.Item("HW_URKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal)    '売上計

            ' Type 9 builds the year totals for sales and purchases, which are written as the
            ' yearly count and price fields.
            Case 9
                '９．取込みデータの年迄作成()
                RowFind.Item("AU_KOSU") = CType(RowFind.Item("AU_KOSU"), Decimal) + CType(dROW.Item("URIALL_KOSU"), Decimal)    '売上個数
                RowFind.Item("AU_UKEI") = CType(RowFind.Item("AU_UKEI"), Decimal) + CType(dROW.Item("URIALL_URKEI"), Decimal)    '売上計

                '当年仕入
                RowFind.Item("AS_KOSU") = CType(RowFind.Item("AS_KOSU"), Decimal) + CType(dROW.Item("SIRALL_KOSU"), Decimal)  '仕入個数
                RowFind.Item("AS_UKEI") = CType(RowFind.Item("AS_UKEI"), Decimal) + CType(dROW.Item("SIRALL_UKEI"), Decimal)  '売価計

        End Select
    End Sub
    ''' <summary>
    ''' Merges every row of the given table into `gdtbHINBAN`; an empty table changes nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbHINBAN_Syori(ByVal dtbtable As DataTable)

        Dim intRowCnt As Integer
        Dim introwLoop As Integer

        intRowCnt = dtbtable.Rows.Count
        For introwLoop = 0 To intRowCnt - 1
            '行単位の取込み
            Call subRowData_Hinban(dtbtable.Rows(introwLoop))
        Next introwLoop
    End Sub


    '　　機能：行単位の取込み																　	*
    Private Sub subRowData_Hinban(ByVal dROW As DataRow)
        Dim alist(1) As Object

        ' The maker field of `gItemData` is reused for `TENPOJAN_COUNT`, which becomes the first
        ' part of the item key.
        gItemData.intMaker = CInt(dROW.Item("TENPOJAN_COUNT"))
        gItemData.strHINBAN = CStr(dROW.Item("TENPOJAN_HINBAN")).Trim

        ' Two-part key for `gdtbHINBAN`, in the order count then item number; it must match that
        ' table's primary key order.
        alist(0) = gItemData.intMaker
        alist(1) = gItemData.strHINBAN

        Dim rowFind As DataRow
        rowFind = gdtbHINBAN.Rows.Find(alist)

        If rowFind Is Nothing Then
            'Hinban_Insert処理
            subHinban_Insert(dROW)
        Else
            'hinban_UpDate処理
            Call subhinban_UpDate(rowFind, dROW)
        End If
    End Sub

    ''' <summary>
    ''' Price columns and the name are set only when the row is created, so when the same key
    ''' repeats, the first source row's values are kept.
    ''' </summary>
    Private Sub subHinban_Insert(ByVal dROW As DataRow)
        Dim rowNew As DataRow

        rowNew = gdtbHINBAN.NewRow
        rowNew.Item("MAKER") = gItemData.intMaker
        rowNew.Item("HINBAN") = gItemData.strHINBAN
        rowNew.Item("DKIN") = CType(dROW.Item("TENPOJAN_URKEI"), Decimal)
        rowNew.Item("UKIN") = CType(dROW.Item("TENPOJAN_DKEI"), Decimal)
        rowNew.Item("NAME") = CType(dROW.Item("TENPOJAN_NAME"), String)

        ' The new row's `SSDATE` is read with `CInt` inside the update, so the column needs a
        ' non-null default such as zero.
        Call subhinban_UpDate(rowNew, dROW)

        gdtbHINBAN.Rows.Add(rowNew)

    End Sub

    ''' <summary>
    ''' Keeps the smallest date, treating a stored 0 as unset. Stored 0 and incoming date D give D;
    ''' a stored value later than D is replaced; an incoming 0 is smaller than any stored date and
    ''' so replaces it.
    ''' </summary>
    Private Sub subhinban_UpDate(ByVal RowFind As DataRow, ByVal dROW As DataRow)
        Dim intSSDATE As Integer
        Dim intSSDATE_DB As Integer

        intSSDATE = CInt(RowFind.Item("SSDATE"))
        intSSDATE_DB = CInt(dROW.Item("TENPOJAN_UKEI_S"))

        If intSSDATE = 0 Or intSSDATE > intSSDATE_DB Then
            RowFind.Item("SSDATE") = intSSDATE_DB
        End If
    End Sub
End Class
