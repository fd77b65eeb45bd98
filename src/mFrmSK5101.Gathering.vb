' Builds the in-memory tables behind a product ranking report and fills them through a fixed
' sequence of stages driven from the print-range form. subMainDataTable_Set and
' subHINBANDataTable_Set give gdtbMain, gdtbTotal and gdtbHINBAN the columns and primary keys that
' every later lookup relies on. Fncデータ取得実行 reads the form's options into shared fields, clears the
' tables, and calls each loading function in turn, skipping the rest once one returns False. After
' loading, gdtbMain is re-sorted twice to stamp W_LANK and then T_LANK. Each row is then completed
' from gdtbHINBAN, and all rows are passed into a single row of gdtbTotal.
Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form

    '===============================================================================
    '   DataTable作成処理(mdtbMain)
    '===============================================================================
    Private Sub subMainDataTable_Set()

        ' Upper bound 2 gives three elements, one for each column of the composite primary key.
        Dim objColumns(2) As DataColumn

        ' Clear removes only rows. Columns.Add rejects a name the table already holds, so this
        ' must run against a table that does not yet have these columns.
        gdtbMain.Clear()
        objColumns(0) = gdtbMain.Columns.Add("BUMON", GetType(Integer))
        ' Each numeric column defaults to 0 and each string column to "", so rows created with
        ' NewRow never carry DBNull into later arithmetic or CInt/CStr conversions.
        gdtbMain.Columns("BUMON").DefaultValue = 0
        objColumns(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))
        gdtbMain.Columns("MAKER").DefaultValue = 0
        objColumns(2) = gdtbMain.Columns.Add("HINBAN", GetType(String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""
        ' The key order is BUMON, MAKER, HINBAN. Rows.Find calls elsewhere pass three values in
        ' exactly this order, and adding a second row with the same triple raises a constraint
        ' error.
        gdtbMain.PrimaryKey = objColumns

        gdtbMain.Columns.Add("T_LANK", GetType(Decimal))
        gdtbMain.Columns("T_LANK").DefaultValue = 0

        gdtbMain.Columns.Add("W_LANK", GetType(Decimal))
        gdtbMain.Columns("W_LANK").DefaultValue = 0

        gdtbMain.Columns.Add("U_LANK", GetType(Decimal))
        gdtbMain.Columns("U_LANK").DefaultValue = 0

        gdtbMain.Columns.Add("S_KOSU", GetType(Decimal))
        gdtbMain.Columns("S_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("SH_KOSU", GetType(Decimal))
        gdtbMain.Columns("SH_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("S_DKEI", GetType(Decimal))
        gdtbMain.Columns("S_DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("S_UKEI", GetType(Decimal))
        gdtbMain.Columns("S_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("U_KOSU", GetType(Decimal))
        gdtbMain.Columns("U_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("U_DKEI", GetType(Decimal))
        gdtbMain.Columns("U_DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("U_UKEI", GetType(Decimal))
        gdtbMain.Columns("U_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("U_URKEI", GetType(Decimal))
        gdtbMain.Columns("U_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("U_UNEBIK", GetType(Decimal))
        gdtbMain.Columns("U_UNEBIK").DefaultValue = 0

        gdtbMain.Columns.Add("Z_KOSU", GetType(Decimal))
        gdtbMain.Columns("Z_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("Z_UKEI", GetType(Decimal))
        gdtbMain.Columns("Z_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("Z0_KOSU", GetType(Decimal))
        gdtbMain.Columns("Z0_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("Z0_UKEI", GetType(Decimal))
        gdtbMain.Columns("Z0_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("Z1_KOSU", GetType(Decimal))
        gdtbMain.Columns("Z1_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("Z1_UKEI", GetType(Decimal))
        gdtbMain.Columns("Z1_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""

        gdtbMain.Columns.Add("DKIN", GetType(Decimal))
        gdtbMain.Columns("DKIN").DefaultValue = 0

        gdtbMain.Columns.Add("UKIN", GetType(Decimal))
        gdtbMain.Columns("UKIN").DefaultValue = 0

        gdtbMain.Columns.Add("SSDATE", GetType(Decimal))
        gdtbMain.Columns("SSDATE").DefaultValue = 0


        gdtbMain.Columns.Add("3W_KOSU", GetType(Decimal))
        gdtbMain.Columns("3W_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("3W_URKEI", GetType(Decimal))
        gdtbMain.Columns("3W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("2W_KOSU", GetType(Decimal))
        gdtbMain.Columns("2W_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("2W_URKEI", GetType(Decimal))
        gdtbMain.Columns("2W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("1W_KOSU", GetType(Decimal))
        gdtbMain.Columns("1W_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("1W_URKEI", GetType(Decimal))
        gdtbMain.Columns("1W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("0W_KOSU", GetType(Decimal))
        gdtbMain.Columns("0W_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("0W_URKEI", GetType(Decimal))
        gdtbMain.Columns("0W_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("HW_KOSU", GetType(Decimal))
        gdtbMain.Columns("HW_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("HW_URKEI", GetType(Decimal))
        gdtbMain.Columns("HW_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("AU_KOSU", GetType(Decimal))
        gdtbMain.Columns("AU_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("AU_UKEI", GetType(Decimal))
        gdtbMain.Columns("AU_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("AS_KOSU", GetType(Decimal))
        gdtbMain.Columns("AS_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("AS_UKEI", GetType(Decimal))
        gdtbMain.Columns("AS_UKEI").DefaultValue = 0
        ' Clone copies the columns, defaults and primary key but no rows, so it must come after
        ' every column above has been added; gdtbTotal therefore shares gdtbMain's key.
        gdtbTotal = gdtbMain.Clone
        gdtbTotal.Clear()
    End Sub

    '===============================================================================
    '   DataTable作成処理(mdtbHINBAN)
    '===============================================================================
    Private Sub subHINBANDataTable_Set()
        ' Two elements here: the lookup table is keyed by MAKER and HINBAN only, without BUMON.
        Dim objColumns(1) As DataColumn

        gdtbHINBAN.Clear()
        objColumns(0) = gdtbHINBAN.Columns.Add("MAKER", GetType(Integer))
        gdtbHINBAN.Columns("MAKER").DefaultValue = 0
        objColumns(1) = gdtbHINBAN.Columns.Add("HINBAN", GetType(String))
        gdtbHINBAN.Columns("HINBAN").DefaultValue = ""
        gdtbHINBAN.PrimaryKey = objColumns

        gdtbHINBAN.Columns.Add("NAME", GetType(String))
        gdtbHINBAN.Columns("NAME").DefaultValue = ""

        gdtbHINBAN.Columns.Add("DKIN", GetType(Decimal))
        gdtbHINBAN.Columns("DKIN").DefaultValue = 0

        gdtbHINBAN.Columns.Add("UKIN", GetType(Decimal))
        gdtbHINBAN.Columns("UKIN").DefaultValue = 0

        gdtbHINBAN.Columns.Add("SSDATE", GetType(Decimal))
        gdtbHINBAN.Columns("SSDATE").DefaultValue = 0

        ' ESDATE exists only in this table; SubHINBAN_Data_GET copies DKIN, UKIN, SSDATE and NAME
        ' into gdtbMain but not this column.
        gdtbHINBAN.Columns.Add("ESDATE", GetType(Decimal))
        gdtbHINBAN.Columns("ESDATE").DefaultValue = 0

    End Sub

    '------------------------------------------------------------------------------
    'サブトータル処理が必要なファンクション
    '------------------------------------------------------------------------------
    Private Function Fncデータ取得実行() As Boolean
        ' The function's own return value doubles as the running status: every stage below runs
        ' only while it is still True, so the first failure skips all later stages.
        Fncデータ取得実行 = True
        Dim vwmain As DataView
        Dim ソート順 As String = ""
        Dim WdtbMain As DataTable    'メインレイアウト
        Dim rowData As DataRow
        Dim i As Integer
        Dim intMax数 As Integer

        With gFrmプリント範囲
            ' The progress bar is sized for 17 steps, matching the step numbers 1 to 17 assigned
            ' to mcntFPintPbar(1) by the stages below.
            .CntFP.mcntFPintPbar(0) = 17
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
            .CntFP.mcntFPstrMsg = "データーの抽出中です。"
            .CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
            .CntFP.Refresh()
            ' Each option group maps to 0 when none of its buttons is checked; with 0 in
            ' gintRbn1_Type or gintRbn3_Type, no branch of the ranking sorts below matches.
            gintRbn1_Type = 0
            If .rbn1_1.Checked Then
                gintRbn1_Type = 1
            ElseIf .rbn1_2.Checked Then
                gintRbn1_Type = 2
            End If

            gintRbn2_Type = 0
            If .rbn2_1.Checked Then
                gintRbn2_Type = 1
            ElseIf .rbn2_2.Checked Then
                gintRbn2_Type = 2
            ElseIf .rbn2_3.Checked Then
                gintRbn2_Type = 3
            End If

            gintRbn3_Type = 0
            If .rbn3_1.Checked Then
                gintRbn3_Type = 1
            ElseIf .rbn3_2.Checked Then
                gintRbn3_Type = 2
            End If
            ' CInt throws on text that is not numeric, so this field must hold a number before
            ' this function runs.
            gintLANK = CInt(.txtレポートFrom.Text)
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            ' Slashes are stripped so an entry typed as yyyy/MM/dd becomes the eight-digit integer
            ' yyyyMMdd. Both start and end take the same single date, and the week and month
            ' ranges are derived from it by the two calls that follow.
            gobj日付管理.mintStartDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()
            gintMainDate = CInt(Replace(.txt日付From.Text, "/", ""))
            ' Case 1 limits the period to the one entered day, 2 to the week around it and 3 to
            ' the month around it. With gintRbn2_Type 0, gintS_Date and gintE_Date keep whatever
            ' values they already held.
            Select Case gintRbn2_Type
                Case 1 '日付
                    gintS_Date = CInt(Replace(.txt日付From.Text, "/", ""))
                    gintE_Date = CInt(Replace(.txt日付From.Text, "/", ""))
                Case 2 '週
                    gintS_Date = gobj日付管理.mintStart週日付
                    gintE_Date = gobj日付管理.mintEnd週日付
                Case 3 '月
                    gintS_Date = gobj日付管理.mintStart月日付
                    gintE_Date = gobj日付管理.mintEnd月日付
            End Select


            ' Counters and all three tables are reset here, so data from a previous run never
            ' mixes into this one.
            mdecRec_Cnt = 0
            gdtbMain.Clear()
            gdtbHINBAN.Clear()
            gdtbTotal.Clear()
            gdecTotal_Urkei = 0

            '正TBLの作成
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 1
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If FncTANAKAN_Data_Set() = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            '棚卸テーブルからデータを取得し、商品台帳レイアウトＴＢＬに設定
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)


                ' The index rebuild runs only above 10000 items; otherwise the status stays True
                ' and the step is skipped.
                If mintSyohn_Co > 10000 Then
                    Fncデータ取得実行 = FncTable_Index_Rebuild()
                End If
            End If

            '部門仕入売上集計
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc部門仕入売上_Get() = False Then
                    Fncデータ取得実行 = False
                End If
            End If
            'dtbMain処理
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 4
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If FncdtbMAIN_Syori() = False Then
                    Fncデータ取得実行 = False
                End If
            End If
            '棚卸情報の作成
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)

                ' The result is assigned directly, so a False from the rebuild stops the remaining
                ' stages.
                Fncデータ取得実行 = FncTANAKAN_Rebuild()
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc部門在庫_Get() = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 7
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                ' The weekly stages call Fnc週売上_Get with 3, 2, 1 and 0 and finally (0, True), each
                ' as its own progress step.
                If Fnc週売上_Get(3, False) = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 8
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc週売上_Get(2, False) = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 9
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc週売上_Get(1, False) = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 10
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc週売上_Get(0, False) = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 11
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc週売上_Get(0, True) = False Then
                    Fncデータ取得実行 = False
                End If
            End If

            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 12
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If Fnc総仕入売上() = False Then
                    Fncデータ取得実行 = False
                End If
            End If


            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 13
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                ' gintRbn1_Type 1 ranks highest first (DESC) and 2 lowest first. gintRbn3_Type 1
                ' orders by amount then quantity, and 2 by quantity then amount. MAKER and HINBAN
                ' are appended as final tie-breakers, so no two rows share a position.
                If gintRbn1_Type = 1 And gintRbn3_Type = 1 Then
                    ソート順 = " 1W_URKEI DESC , 1W_KOSU DESC "
                ElseIf gintRbn1_Type = 1 And gintRbn3_Type = 2 Then
                    ソート順 = " 1W_KOSU  DESC , 1W_URKEI DESC  "
                ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 1 Then
                    ソート順 = " 1W_URKEI , 1W_KOSU "
                ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 2 Then
                    ソート順 = " 1W_KOSU ,1W_URKEI "
                End If
                ソート順 = ソート順 & " ,MAKER , HINBAN "
                ' Setting DefaultView.Sort only changes the view, so rows are imported in view
                ' order into an empty clone, making the physical row order follow the sort.
                ' Example with DESC by amount: rows (500,2), (300,9), (300,4) as amount,quantity
                ' come out in that order and get W_LANK 1, 2, 3.
                vwmain = gdtbMain.DefaultView
                With vwmain
                    WdtbMain = gdtbMain.Clone
                    .Sort = ソート順
                    For Each wv As DataRowView In vwmain
                        WdtbMain.ImportRow(wv.Row)
                    Next
                End With
                gdtbMain.Clear()
                ' gdtbMain now refers to the sorted copy; ImportRow carries every column value
                ' across, so anything filled by earlier stages is kept.
                gdtbMain = WdtbMain
                intMax数 = gdtbMain.Rows.Count - 1
                For i = 0 To intMax数
                    rowData = gdtbMain.Rows(i)
                    rowData("W_LANK") = i + 1
                Next
            End If
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 14
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If gintRbn1_Type = 1 And gintRbn3_Type = 1 Then
                    ソート順 = " U_URKEI DESC , U_KOSU DESC "
                ElseIf gintRbn1_Type = 1 And gintRbn3_Type = 2 Then
                    ソート順 = " U_KOSU  DESC , U_URKEI DESC  "
                ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 1 Then
                    ソート順 = " U_URKEI , U_KOSU "
                ElseIf gintRbn1_Type = 2 And gintRbn3_Type = 2 Then
                    ソート順 = " U_KOSU ,U_URKEI "
                End If
                ソート順 = ソート順 & " ,MAKER , HINBAN "
                vwmain = gdtbMain.DefaultView
                With vwmain
                    WdtbMain = gdtbMain.Clone
                    .Sort = ソート順
                    For Each wv As DataRowView In vwmain
                        WdtbMain.ImportRow(wv.Row)
                    Next
                End With
                gdtbMain.Clear()
                gdtbMain = WdtbMain
                intMax数 = gdtbMain.Rows.Count - 1
                For i = 0 To intMax数
                    rowData = gdtbMain.Rows(i)
                    ' This second sort on the U_ columns leaves gdtbMain in T_LANK order, and the
                    ' detail fill and totals below walk the rows in that order. W_LANK from the
                    ' previous pass is carried along unchanged.
                    rowData("T_LANK") = i + 1
                Next
            End If

            '明細数取得
            mdecRec_Cnt = gdtbMain.Rows.Count

            '明細データ取得処理
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 15
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                ' The count was taken after both sorts, so the loop covers exactly the rows of the
                ' final gdtbMain.
                If mdecRec_Cnt <> 0 Then
                    For i = 0 To CInt(mdecRec_Cnt) - 1
                        rowData = gdtbMain.Rows(i)
                        ' Fills NAME, DKIN, UKIN and SSDATE of each row from gdtbHINBAN; rows with
                        ' no match keep their defaults.
                        SubHINBAN_Data_GET(rowData)
                    Next
                End If
            End If
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 16
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                If mdecRec_Cnt <> 0 Then
                    ' Runs only when there is at least one row, so gdtbTotal stays empty for an
                    ' empty result.
                    subgdtbMain_To_gdtbTotal()
                End If
            End If
            If Fncデータ取得実行 = True Then
                .CntFP.mcntFPintPbar(1) = 17
                .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                .CntFP.mcntFPstrMsg = ""
                .CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                .CntFP.Refresh()
                ' An empty result shows message 15,15 when FncGET_MSG finds it, returns focus to
                ' the store field if it is enabled or otherwise to the date field, and resets the
                ' progress step. The function returns False whether or not the message was found.
                If mdecRec_Cnt = 0 Then
                    With gobjCommDB
                        If .FncGET_MSG(15, 15) Then
                            MsgBox(.mstrMsg_1)
                            If gFrmプリント範囲.txt店舗From.Enabled = True Then
                                gFrmプリント範囲.txt店舗From.Focus()
                            Else
                                gFrmプリント範囲.txt日付From.Focus()
                            End If
                            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
                        End If
                    End With
                    Fncデータ取得実行 = False
                End If
            End If
        End With

    End Function

    ''' <summary>
    ''' Looks up the product by MAKER and HINBAN in gdtbHINBAN and copies its details into the given
    ''' gdtbMain row.
    ''' </summary>
    Private Sub SubHINBAN_Data_GET(ByRef ROW As DataRow)
        Dim myMAKER As Integer
        Dim myHINBAN As String
        Dim rowData As DataRow
        Dim myIndexFields(1) As Object
        myMAKER = CInt(ROW("MAKER"))
        ' HINBAN is trimmed before the lookup, so trailing spaces in the main row do not prevent a
        ' match.
        myHINBAN = CStr(ROW("HINBAN")).Trim
        myIndexFields(0) = myMAKER
        myIndexFields(1) = myHINBAN
        rowData = gdtbHINBAN.Rows.Find(myIndexFields)
        ' No match leaves the row untouched, with NAME "" and the numeric fields at 0 from the
        ' column defaults.
        If rowData Is Nothing Then
        Else
            ' CInt rounds to a whole number with half-to-even rounding, so 122.5 becomes 122 and
            ' 123.5 becomes 124 before being stored back into the Decimal column.
            ROW("DKIN") = CInt(rowData("DKIN"))
            ROW("UKIN") = CInt(rowData("UKIN"))
            ROW("SSDATE") = CInt(rowData("SSDATE"))
            ROW("NAME") = CStr(rowData("NAME"))
        End If

    End Sub
    ''' <summary>
    ''' 在庫使用レイアウトＴＢＬ作成
    ''' </summary>
    Public Function FncTANAKAN_Rebuild() As Boolean
        ' Removes every gdtbWORK row that has no counterpart in gdtbMain, feeds the remaining rows
        ' into gdtbHINBAN, and then hands them to mclsTANAKAN_SUB; that class's result becomes
        ' this function's result.
        FncTANAKAN_Rebuild = True

        Dim rowData As DataRow
        Dim myIndexFields(2) As Object
        Dim i As Integer
        ' Walking from the last index down means removing row i never shifts a row that has not
        ' yet been visited.
        For i = gdtbWORK.Rows.Count - 1 To 0 Step -1
            rowData = gdtbWORK.Rows(i)
            ' The three work columns fill the positions of gdtbMain's key, BUMON, MAKER and HINBAN
            ' in that order; CInt and CStr must succeed for every row, or an exception ends the
            ' loop.
            myIndexFields(0) = CInt(rowData("TENPOJAN_KOSU"))
            myIndexFields(1) = CInt(rowData("TENPOJAN_COUNT"))
            myIndexFields(2) = CStr(rowData("TENPOJAN_HINBAN"))
            rowData = gdtbMain.Rows.Find(myIndexFields)
            If rowData Is Nothing Then
                gdtbWORK.Rows.Remove(gdtbWORK.Rows(i))
            End If
        Next i

        ' Nothing above changes the status, so at this point it is still True and the copy into
        ' gdtbHINBAN always runs.
        If FncTANAKAN_Rebuild = True Then
            Call subdtbData_To_dtbHINBAN_Syori(gdtbWORK)
        End If
        ' The company, store and terminal settings are set on the helper before the call that
        ' receives the filtered gdtbWORK.
        Dim clsWORK As New clsTANAKAN_SUB.mclsTANAKAN_SUB
        With clsWORK
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末     '2011/02/24　追加　年連番の１万越え対応
            FncTANAKAN_Rebuild = .fncTANAKAN_SK5998_SET(gdtbWORK)
        End With


    End Function

    ''' <summary>
    ''' Passes every gdtbMain row into one grand-total row of gdtbTotal, whose key is (0, 0, "").
    ''' </summary>
    Private Sub subgdtbMain_To_gdtbTotal()
        Dim rowData As DataRow
        Dim rowData2 As DataRow
        Dim myIndexFields(2) As Object
        Dim i As Integer
        For i = 0 To gdtbMain.Rows.Count - 1
            rowData = gdtbMain.Rows(i)
            ' The key is the same constant for every row, so all main rows meet the same total row
            ' rather than one per BUMON, MAKER or HINBAN.
            myIndexFields(0) = 0
            myIndexFields(1) = 0
            myIndexFields(2) = ""
            ' Find works because gdtbTotal was cloned with gdtbMain's three-column primary key.
            rowData2 = gdtbTotal.Rows.Find(myIndexFields)
            ' The total row is created on the first main row. It is updated before being added,
            ' and every later row finds it again and updates it in place.
            If rowData2 Is Nothing Then
                rowData2 = gdtbTotal.NewRow
                rowData2("BUMON") = 0
                rowData2("MAKER") = 0
                rowData2("HINBAN") = ""
                ' subTotal_UpDate takes the total row first and the current main row second.
                subTotal_UpDate(rowData2, rowData)
                gdtbTotal.Rows.Add(rowData2)
            Else
                subTotal_UpDate(rowData2, rowData)
            End If
        Next i

    End Sub
End Class
