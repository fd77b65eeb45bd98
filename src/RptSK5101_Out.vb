' Prints one report detail line per row of the shared DataTable gdtbMain through an unbound
' DataDynamics ActiveReports report. Its header lists the search conditions, option choices and
' column titles, read from the print-range form and global item arrays. DataInitialize fills those
' header labels through sub検索条件設定処理, registers the fields and sets the run-wide values. The engine
' then calls FetchData once per row to format counts, amounts, ratios and day spans, and
' Detail_Format stripes each detail section. The row cursor, row count and progress values live in
' fields shared by these handlers, and gdtbMain must be filled before the report is constructed.
Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

Public Class RptSK5101_Out

	Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Zero-based cursor into gdtbMain. FetchData reads the row at this index and then advances it,
    ''' so after the last row it equals mintDetailMax and the next call signals the end of data.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Counter that decides the detail background colour. Detail_Format reads it and increments it
    ''' once per formatted detail section, independently of the row cursor.
    ''' </summary>
    Dim mintDetailCnt As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' The row count is captured from gdtbMain when the report object is created, because field
    ''' initialisers run inside New before InitializeReport. Later changes to gdtbMain are not seen:
    ''' with 5 rows at construction, FetchData delivers indexes 0 to 4 and then stops. The table
    ''' must therefore keep at least that many rows until printing ends.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    Dim mintSeq As Integer
    Dim mintTenpo As Integer
    Dim mintInitFlag As Integer
    Dim datSDate As Date
    Dim datEDate As Date
    ''' <summary>
    ''' Holds the gdtbMain row currently being formatted. FetchData reassigns it at the start of
    ''' each call, before reading any column, so no value carries over from the previous row.
    ''' </summary>
    Dim Row_M As DataRow

    ''' <summary>
    ''' Runs once before the first FetchData, and the order of its steps matters. The condition
    ''' labels are set first. The field names are then registered with Fields.Add, which must happen
    ''' before any Fields(name) lookup. Only after that are the run-wide header fields and the
    ''' progress-bar maximum assigned.
    ''' </summary>
    Private Sub RptSK5101_Out_DataInitialize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DataInitialize
        ' When gintIniTotalPage is 1, the per-page number box and Label5 are hidden and Label6 is
        ' moved to a left position of 9.66 report units. txtTotalPage is also switched to a
        ' running summary over the whole report.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' Header labels for search conditions, option groups and column titles are filled here,
        ' before any data is fetched. They are therefore already set when the group header is
        ' first formatted.
        Call sub検索条件設定処理()


        ' Every name used through Fields(...) in this class must be registered here first. The
        ' first five names carry values set once below and identical on every record; the rest are
        ' overwritten row by row in FetchData. Values reach the layout only through controls whose
        ' DataField names one of these fields, so a rename must be matched in the rpx layout.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("T_LANK")
        Fields.Add("W_LANK")
        Fields.Add("U_LANK")
        Fields.Add("BUMON")
        Fields.Add("MAKER")
        Fields.Add("HINBAN")
        Fields.Add("NAME")
        Fields.Add("SSDATE")
        Fields.Add("UKIN")
        Fields.Add("DKINR")
        Fields.Add("S_KOSU")
        Fields.Add("S_DKEI")
        Fields.Add("S_UKEI")
        Fields.Add("SH_KOSU")
        Fields.Add("U_KOSU")
        Fields.Add("U_URKEI")
        Fields.Add("U_SORI")
        Fields.Add("U_SORIR")
        Fields.Add("U_ROSUR")
        Fields.Add("Z_KOSU")
        Fields.Add("Z0_KOSU")
        Fields.Add("Z1_KOSU")
        Fields.Add("Z_UKEI")
        Fields.Add("Z0_UKEI")
        Fields.Add("Z1_UKEI")
        Fields.Add("Z_DAY")
        Fields.Add("K_KAI")
        Fields.Add("U_KAI")
        Fields.Add("SYOUKA")
        Fields.Add("3W_KOSU")
        Fields.Add("3W_URKEI")
        Fields.Add("2W_KOSU")
        Fields.Add("2W_URKEI")
        Fields.Add("1W_KOSU")
        Fields.Add("1W_URKEI")
        Fields.Add("0W_KOSU")
        Fields.Add("0W_URKEI")
        Fields.Add("HW_KOSU")
        Fields.Add("HW_URKEI")
        Fields.Add("AS_KOSU")
        Fields.Add("AS_UKEI")
        Fields.Add("AU_KOSU")
        Fields.Add("AU_UKEI")
        Fields.Add("KOUSEIHI")

        ' Resets the colour counter used by Detail_Format, so the first printed row is always
        ' White whatever mintDetailCnt held at construction.
        mintDetailCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' FetchData never writes these five fields, so every detail record carries the same
        ' program id, version, sequence, print time and title for the header to show.
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' The "#######0" picture prints the sequence as plain digits without grouping and always
        ' at least one digit, so 0 prints as "0" and 1234 as "1234".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read once here, so every page shows the same print timestamp even if producing
        ' the report takes several seconds.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Fields("TITLE").Value = gHeaderTitle

        ' Slot 0 of the progress array receives the total row count. FetchData writes the number
        ' of rows done into slot 1, so the display can show done out of total.
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub
    ''' <summary>
    ''' Called by the report engine once per record. Each call that ends with EOF = False yields one
    ''' detail record built from gdtbMain row mintI; the early return with EOF = True ends the data
    ''' once the cursor has passed the last index. With an empty table mintDetailMax is 0, so the
    ''' first call sees 0 &gt; -1 and no detail record is produced.
    ''' </summary>
    Private Sub RptSK5101_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        If mintI > (mintDetailMax - 1) Then
            eArgs.EOF = True  ' No more records after this code executes.
            Exit Sub
        End If
        ' The row is held in the shared field Row_M for the rest of this call. Every column below
        ' is read by name, so gdtbMain must contain each of them, including DKIN, U_DKEI, U_UKEI
        ' and U_UNEBIK, which feed only calculations.
        Row_M = gdtbMain.Rows(mintI)

        ' Every numeric column here is converted with CInt, so the source values must be
        ' convertible to Integer. DBNull or a value outside the Integer range raises an exception.
        ' Fractional values are rounded to the nearest integer, with halves going to the even
        ' neighbour, before any formatting or arithmetic.
        Fields("T_LANK").Value = Format(CInt(Row_M("T_LANK")), "####0")
        Fields("W_LANK").Value = Format(CInt(Row_M("W_LANK")), "####0")
        Fields("U_LANK").Value = Format(CInt(Row_M("U_LANK")), "####0")
        Fields("BUMON").Value = gFncBUMON_Nm_Get(CInt(Row_M("BUMON")))
        Fields("MAKER").Value = gFncMAKER_Nm_Get(CInt(Row_M("MAKER")))
        Fields("HINBAN").Value = CStr(Row_M("HINBAN"))
        Fields("NAME").Value = CStr(Row_M("NAME"))
        ' SSDATE is an integer whose digits the "0000/00/00" picture splits with slashes after the
        ' fourth and sixth digits. For example, 12345678 prints as "1234/56/78", and 0 prints as
        ' "0000/00/00".
        Fields("SSDATE").Value = Format(CInt(Row_M("SSDATE")), "0000/00/00")
        Fields("UKIN").Value = Format(CInt(Row_M("UKIN")), "#,##0")
        ' Ratio columns stay blank unless both operands are positive, which keeps every division
        ' away from zero and negative values. Integer / Integer in VB yields a Double, so the
        ' fraction survives. The "#0.00%" picture multiplies by 100 and rounds to two places: DKIN
        ' 600 over UKIN 1000 prints "60.00%", and 1 over 3 prints "33.33%".
        If CInt(Row_M("UKIN")) <= 0 Or CInt(Row_M("DKIN")) <= 0 Then
            Fields("DKINR").Value = ""
        Else
            Fields("DKINR").Value = Format(CInt(Row_M("DKIN")) / CInt(Row_M("UKIN")), "#0.00%")
        End If
        Fields("S_KOSU").Value = Format(CInt(Row_M("S_KOSU")), "#,##0")
        Fields("S_DKEI").Value = Format(CInt(Row_M("S_DKEI")), "#,##0")
        Fields("S_UKEI").Value = Format(CInt(Row_M("S_UKEI")), "#,##0")
        Fields("SH_KOSU").Value = Format(CInt(Row_M("SH_KOSU")), "#,##0")
        Fields("U_KOSU").Value = Format(CInt(Row_M("U_KOSU")), "#,##0")
        Fields("U_URKEI").Value = Format(CInt(Row_M("U_URKEI")), "#,##0")
        ' The margin amount is U_URKEI minus U_DKEI with no guard, so it can print negative: 1000
        ' and 1300 give "-300".
        Fields("U_SORI").Value = Format(CInt(Row_M("U_URKEI")) - CInt(Row_M("U_DKEI")), "#,##0")
        ' The margin rate divides that margin by U_URKEI: 1000 and 700 give (1000 - 700) / 1000 =
        ' 0.3, printed "30.00%". A U_DKEI above U_URKEI still passes this guard and prints a
        ' negative rate.
        If CInt(Row_M("U_URKEI")) <= 0 Or CInt(Row_M("U_DKEI")) <= 0 Then
            Fields("U_SORIR").Value = ""
        Else
            Fields("U_SORIR").Value = Format(((CInt(Row_M("U_URKEI")) - CInt(Row_M("U_DKEI"))) / CInt(Row_M("U_URKEI"))), "#0.00%")
        End If
        ' Rate of U_UNEBIK against U_UKEI, blank unless both are positive. For example, 50 over
        ' 2000 gives 0.025, printed "2.50%".
        If CInt(Row_M("U_UKEI")) <= 0 Or CInt(Row_M("U_UNEBIK")) <= 0 Then
            Fields("U_ROSUR").Value = ""
        Else
            Fields("U_ROSUR").Value = Format(CInt(Row_M("U_UNEBIK")) / CInt(Row_M("U_UKEI")), "#0.00%")
        End If
        Fields("Z_KOSU").Value = Format(CInt(Row_M("Z_KOSU")), "#,##0")
        Fields("Z0_KOSU").Value = Format(CInt(Row_M("Z0_KOSU")), "#,##0")
        Fields("Z1_KOSU").Value = Format(CInt(Row_M("Z1_KOSU")), "#,##0")
        Fields("Z_UKEI").Value = Format(CInt(Row_M("Z_UKEI")), "#,##0")
        Fields("Z0_UKEI").Value = Format(CInt(Row_M("Z0_UKEI")), "#,##0")
        Fields("Z1_UKEI").Value = Format(CInt(Row_M("Z1_UKEI")), "#,##0")
        ' Z_DAY counts days inclusively between SSDATE and the From date typed on the print-range
        ' form; a zero SSDATE leaves it blank. The form text has its slashes stripped and is
        ' rebuilt through the same "0000/00/00" picture, so both dates reach CDate in the same
        ' shape.
        If CInt(Row_M("SSDATE")) = 0 Then
            Fields("Z_DAY").Value = ""
        Else
            ' CDate parses the slash-separated text under the current culture. Text that does not
            ' form a valid date, such as a month digit pair above 12, raises an exception.
            datSDate = CDate(Format(CInt(Row_M("SSDATE")), "0000/00/00"))

            ' The form is read on every fetched row, so gFrmプリント範囲 and its txt日付From text must
            ' remain available while the report runs. An empty or non-numeric text makes CInt
            ' throw.
            datEDate = CDate(Format(CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", "")), "0000/00/00"))

            ' DateInterval.DayOfYear counts whole days here. Math.Abs makes the order of the two
            ' dates irrelevant, and + 1 counts both ends: equal dates give 1, and dates nine days
            ' apart give 10. The result is stored as a number, not a formatted string.
            Fields("Z_DAY").Value = Math.Abs(DateDiff(DateInterval.DayOfYear, datSDate, datEDate)) + 1
        End If

        ' K_KAI divides Z0_KOSU by U_KOSU and scales the quotient by gintRbn2_Type. Type 1 leaves
        ' it as is, type 2 multiplies by 7, and type 3 multiplies by a number taken from
        ' gobj日付管理.mintEnd月日付. With Z0_KOSU 30 and U_KOSU 10 the base is 3, giving "3.00" for type
        ' 1 and "21.00" for type 2. Any other type assigns nothing to the field for this row.
        If CInt(Row_M("U_KOSU")) <= 0 Or CInt(Row_M("Z0_KOSU")) <= 0 Then
            Fields("K_KAI").Value = ""
        Else
            Select Case gintRbn2_Type
                Case 1
                    Fields("K_KAI").Value = Format(CInt(Row_M("Z0_KOSU")) / CInt(Row_M("U_KOSU")), "#0.00")
                Case 2
                    Fields("K_KAI").Value = Format(CInt(Row_M("Z0_KOSU")) / CInt(Row_M("U_KOSU")) * 7, "#0.00")
                Case 3
                    ' Mid takes the seventh and eighth characters of the integer's decimal text,
                    ' and CDec turns them into the multiplier. A value whose text ends in 30
                    ' multiplies by 30, so the base 3 becomes "90.00". The text must be at least
                    ' seven characters long and those characters numeric, or CDec throws.
                    Fields("K_KAI").Value = Format(CInt(Row_M("Z0_KOSU")) / CInt(Row_M("U_KOSU")) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString(), 7, 2)), "#0.00")
                Case Else
            End Select
        End If

        ' U_KAI applies the K_KAI rule to amounts, dividing Z0_UKEI by U_UKEI, with the same
        ' gintRbn2_Type scaling and the same blank result when either value is not positive. For
        ' example, 500 over 250 prints "2.00" for type 1 and "14.00" for type 2.
        If CInt(Row_M("U_UKEI")) <= 0 Or CInt(Row_M("Z0_UKEI")) <= 0 Then
            Fields("U_KAI").Value = ""
        Else
            Select Case gintRbn2_Type
                Case 1
                    Fields("U_KAI").Value = Format(CInt(Row_M("Z0_UKEI")) / CInt(Row_M("U_UKEI")), "#0.00")
                Case 2
                    Fields("U_KAI").Value = Format(CInt(Row_M("Z0_UKEI")) / CInt(Row_M("U_UKEI")) * 7, "#0.00")
                Case 3
                    Fields("U_KAI").Value = Format(CInt(Row_M("Z0_UKEI")) / CInt(Row_M("U_UKEI")) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString(), 7, 2)), "#0.00")
                Case Else
            End Select
        End If

        ' SYOUKA is U_UKEI over the sum U_UKEI + Z_UKEI, so 300 and 700 give 0.3, printed
        ' "30.00%". The second test matters only when a negative Z_UKEI cancels U_UKEI, as with
        ' 300 and -300; it then blanks the field instead of dividing by zero.
        If CInt(Row_M("U_UKEI")) <= 0 Or (CInt(Row_M("U_UKEI")) + CInt(Row_M("Z_UKEI"))) <= 0 Then
            Fields("SYOUKA").Value = ""
        Else
            Fields("SYOUKA").Value = Format(CInt(Row_M("U_UKEI")) / (CInt(Row_M("U_UKEI")) + CInt(Row_M("Z_UKEI"))), "#0.00%")
        End If
        Fields("3W_KOSU").Value = Format(CInt(Row_M("3W_KOSU")), "#,##0")
        Fields("3W_URKEI").Value = Format(CInt(Row_M("3W_URKEI")), "#,##0")
        Fields("2W_KOSU").Value = Format(CInt(Row_M("2W_KOSU")), "#,##0")
        Fields("2W_URKEI").Value = Format(CInt(Row_M("2W_URKEI")), "#,##0")
        Fields("1W_KOSU").Value = Format(CInt(Row_M("1W_KOSU")), "#,##0")
        Fields("1W_URKEI").Value = Format(CInt(Row_M("1W_URKEI")), "#,##0")
        Fields("0W_KOSU").Value = Format(CInt(Row_M("0W_KOSU")), "#,##0")
        Fields("0W_URKEI").Value = Format(CInt(Row_M("0W_URKEI")), "#,##0")
        Fields("HW_KOSU").Value = Format(CInt(Row_M("HW_KOSU")), "#,##0")
        Fields("HW_URKEI").Value = Format(CInt(Row_M("HW_URKEI")), "#,##0")
        Fields("AS_KOSU").Value = Format(CInt(Row_M("AS_KOSU")), "#,##0")
        Fields("AS_UKEI").Value = Format(CInt(Row_M("AS_UKEI")), "#,##0")
        Fields("AU_KOSU").Value = Format(CInt(Row_M("AU_KOSU")), "#,##0")
        Fields("AU_UKEI").Value = Format(CInt(Row_M("AU_UKEI")), "#,##0")
        ' KOUSEIHI divides this row's 0W_URKEI by the shared total gdecTotal_Urkei, which must
        ' already hold its value before printing starts; 250 against 1000 prints "25.00%". The
        ' numerator goes through CDec rather than CInt, so the row value is not rounded to an
        ' integer first, although the guard still tests it with CInt.
        If CInt(Row_M("0W_URKEI")) <= 0 Or gdecTotal_Urkei <= 0 Then
            Fields("KOUSEIHI").Value = ""
        Else
            Fields("KOUSEIHI").Value = Format(CDec(Row_M("0W_URKEI")) / gdecTotal_Urkei, "#0.00%")
        End If

        ' The cursor moves on only after every field for this row has been filled. The progress
        ' slot then receives the count of rows done: after the third row of ten it holds 3,
        ' against the 10 set in DataInitialize.
        mintI = mintI + 1

        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)         'フォームに表示
        ' Marks this call as yielding a record, the counterpart of the EOF = True return at the
        ' top.
        eArgs.EOF = False
    End Sub
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format
        ' Even counts paint White and odd counts paint WhiteSmoke. The counter is mintDetailCnt,
        ' not mintI, so it follows formatted detail sections rather than fetched rows.
        If mintDetailCnt Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.White
        Else
            Detail.BackColor = System.Drawing.Color.WhiteSmoke
        End If
        mintDetailCnt = mintDetailCnt + 1
    End Sub

    ''' <summary>
    ''' Field initialisers, including the snapshot of gdtbMain.Rows.Count, run after MyBase.New and
    ''' before InitializeReport. Constructing the report therefore requires gdtbMain to be assigned
    ''' already.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' InitializeReport must run before any event handler does. The section and control fields
        ' stay Nothing until it assigns them from the loaded layout.
        InitializeReport()
    End Sub

#Region " ActiveReports Designer で生成されたコード "

    ''' <summary>
    ''' The sections are declared WithEvents, so assigning them in InitializeReport attaches the
    ''' Handles clauses. Detail_Format starts receiving Detail.Format only once Me.Detail is set
    ''' there.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    ''' <summary>
    ''' The control fields are plain references filled by position from the layout. Their names need
    ''' not match any name in the rpx file, and code reaches a control only through the field
    ''' assigned to it.
    ''' </summary>
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Each condition slot n uses four labels: lblN shows the condition name and lblNFrom the start
    ''' value. lblNKara and lblNTo are shown together, with the end value in lblNTo, only when the
    ''' row's TOFLAG is 1. Sub検索条件設定 fills slots 1 to 10 from the sorted condition rows.
    ''' </summary>
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblH01 to lblH43 receive column titles from gudt帳票ヘッダー項目Data in sub検索条件設定処理. The 29 names of
    ''' entry 1 go to lblH01 to lblH29, and the 14 names of entry 2 go to lblH30 to lblH43.
    ''' </summary>
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblH03 As DataDynamics.ActiveReports.Label
    Private lblH04 As DataDynamics.ActiveReports.Label
    Private lblH05 As DataDynamics.ActiveReports.Label
    Private lblH06 As DataDynamics.ActiveReports.Label
    Private lblH07 As DataDynamics.ActiveReports.Label
    Private lblH08 As DataDynamics.ActiveReports.Label
    Private lblH09 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH26 As DataDynamics.ActiveReports.Label
    Private lblH28 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH27 As DataDynamics.ActiveReports.Label
    Private lblH29 As DataDynamics.ActiveReports.Label
    Private lblH30 As DataDynamics.ActiveReports.Label
    Private lblH31 As DataDynamics.ActiveReports.Label
    Private lblH32 As DataDynamics.ActiveReports.Label
    Private lblH33 As DataDynamics.ActiveReports.Label
    Private lblH34 As DataDynamics.ActiveReports.Label
    Private lblh35 As DataDynamics.ActiveReports.Label
    Private lblH36 As DataDynamics.ActiveReports.Label
    Private lblH37 As DataDynamics.ActiveReports.Label
    Private lblh38 As DataDynamics.ActiveReports.Label
    Private lblh39 As DataDynamics.ActiveReports.Label
    Private lblH40 As DataDynamics.ActiveReports.Label
    Private lblH41 As DataDynamics.ActiveReports.Label
    Private lblH42 As DataDynamics.ActiveReports.Label
    Private lblH43 As DataDynamics.ActiveReports.Label
    Private lblT_LANK As DataDynamics.ActiveReports.Label
    Private lblU_LINK As DataDynamics.ActiveReports.Label
    Private lblBUMON As DataDynamics.ActiveReports.Label
    Private lblMAKER As DataDynamics.ActiveReports.Label
    Private lblHINBAN As DataDynamics.ActiveReports.Label
    Private lblNAME As DataDynamics.ActiveReports.Label
    Private lblUKIN As DataDynamics.ActiveReports.Label
    Private lblDKEIR As DataDynamics.ActiveReports.Label
    Private lblS_KOSU As DataDynamics.ActiveReports.Label
    Private lblS_DKEI As DataDynamics.ActiveReports.Label
    Private lblSH_KOSU As DataDynamics.ActiveReports.Label
    Private lblU_KOSU As DataDynamics.ActiveReports.Label
    Private lblU_URKEI As DataDynamics.ActiveReports.Label
    Private lblU_SORIR As DataDynamics.ActiveReports.Label
    Private lblU_SORI As DataDynamics.ActiveReports.Label
    Private lblU_ROSUR As DataDynamics.ActiveReports.Label
    Private lblD_KAI As DataDynamics.ActiveReports.Label
    Private lblZ_KOSU As DataDynamics.ActiveReports.Label
    Private lblU_KAI As DataDynamics.ActiveReports.Label
    Private lblZ_DAY As DataDynamics.ActiveReports.Label
    Private lblSYOUKA As DataDynamics.ActiveReports.Label
    Private lbl4W_KOSU As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private lbl4W_URKEI As DataDynamics.ActiveReports.Label
    Private Label10 As DataDynamics.ActiveReports.Label
    Private Label11 As DataDynamics.ActiveReports.Label
    Private Label12 As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    Private Label13 As DataDynamics.ActiveReports.Label
    Private Label14 As DataDynamics.ActiveReports.Label
    Private Label15 As DataDynamics.ActiveReports.Label
    Private Label16 As DataDynamics.ActiveReports.Label
    Private Label17 As DataDynamics.ActiveReports.Label
    Private Label18 As DataDynamics.ActiveReports.Label
    Private Label19 As DataDynamics.ActiveReports.Label
    Private Label20 As DataDynamics.ActiveReports.Label
    Private Label21 As DataDynamics.ActiveReports.Label
    Private Label22 As DataDynamics.ActiveReports.Label
    Private Label23 As DataDynamics.ActiveReports.Label
    Private Label24 As DataDynamics.ActiveReports.Label
    'メモ: 以下のプロシージャは ActiveReports デザイナで必要です。
    'Visual Basic を使用して変更可能です。
    'コード エディタを使用して変更しないでください。
    Public Sub InitializeReport()
        ' Loads the layout from the embedded resource named SK5101.RptSK5101_Out.rpx. The name
        ' must match the resource as embedded in the assembly, and every section lookup and cast
        ' below depends on this layout.
        Me.LoadLayout(Me.GetType, "SK5101.RptSK5101_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are picked by their index in each section's Controls collection, which follows
        ' the order in the layout file. Reordering, adding or removing controls in the designer
        ' shifts these indexes. A field could then receive a different control, or CType could
        ' throw InvalidCastException where a Line sits at an index expected to hold a Label.
        Me.Label1 = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.txtSEQ = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtPGMID = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtHead = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        ' GrpHead indexes 0 and 41 are Line controls. Indexes 1 to 40 are the condition-slot
        ' labels, 42 to 44 are the option labels lbl12, lbl11 and lbl13, and 45 to 87 are the
        ' column titles.
        Me.Line1 = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Line)
        Me.lbl1 = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lblH01 = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lblH02 = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lblH03 = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lblH04 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lblH05 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lblH06 = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lblH07 = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lblH08 = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lblH09 = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        ' The title labels are not stored in numeric order: index 58 holds lblH16 and index 59
        ' holds lblH14. Title text follows the field name, not the position in the section.
        Me.lblH16 = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblH19 = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lblH20 = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lblH21 = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lblH22 = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lblH24 = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lblH26 = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblH28 = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblH23 = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lblH25 = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lblH27 = CType(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lblH29 = CType(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lblH30 = CType(Me.GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        Me.lblH31 = CType(Me.GrpHead.Controls(75), DataDynamics.ActiveReports.Label)
        Me.lblH32 = CType(Me.GrpHead.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lblH33 = CType(Me.GrpHead.Controls(77), DataDynamics.ActiveReports.Label)
        Me.lblH34 = CType(Me.GrpHead.Controls(78), DataDynamics.ActiveReports.Label)
        Me.lblh35 = CType(Me.GrpHead.Controls(79), DataDynamics.ActiveReports.Label)
        Me.lblH36 = CType(Me.GrpHead.Controls(80), DataDynamics.ActiveReports.Label)
        Me.lblH37 = CType(Me.GrpHead.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lblh38 = CType(Me.GrpHead.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lblh39 = CType(Me.GrpHead.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lblH40 = CType(Me.GrpHead.Controls(84), DataDynamics.ActiveReports.Label)
        Me.lblH41 = CType(Me.GrpHead.Controls(85), DataDynamics.ActiveReports.Label)
        Me.lblH42 = CType(Me.GrpHead.Controls(86), DataDynamics.ActiveReports.Label)
        Me.lblH43 = CType(Me.GrpHead.Controls(87), DataDynamics.ActiveReports.Label)
        Me.lblT_LANK = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblU_LINK = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblBUMON = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblMAKER = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblHINBAN = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblNAME = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblUKIN = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblDKEIR = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblS_KOSU = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblS_DKEI = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblSH_KOSU = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblU_KOSU = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblU_URKEI = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblU_SORIR = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblU_SORI = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblU_ROSUR = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblD_KAI = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblZ_KOSU = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblU_KAI = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblZ_DAY = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblSYOUKA = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl4W_KOSU = CType(Me.Detail.Controls(21), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.Detail.Controls(22), DataDynamics.ActiveReports.Label)
        Me.Label7 = CType(Me.Detail.Controls(23), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.Detail.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl4W_URKEI = CType(Me.Detail.Controls(25), DataDynamics.ActiveReports.Label)
        Me.Label10 = CType(Me.Detail.Controls(26), DataDynamics.ActiveReports.Label)
        Me.Label11 = CType(Me.Detail.Controls(27), DataDynamics.ActiveReports.Label)
        Me.Label12 = CType(Me.Detail.Controls(28), DataDynamics.ActiveReports.Label)
        Me.Label = CType(Me.Detail.Controls(29), DataDynamics.ActiveReports.Label)
        Me.Label9 = CType(Me.Detail.Controls(30), DataDynamics.ActiveReports.Label)
        Me.Label13 = CType(Me.Detail.Controls(31), DataDynamics.ActiveReports.Label)
        Me.Label14 = CType(Me.Detail.Controls(32), DataDynamics.ActiveReports.Label)
        Me.Label15 = CType(Me.Detail.Controls(33), DataDynamics.ActiveReports.Label)
        Me.Label16 = CType(Me.Detail.Controls(34), DataDynamics.ActiveReports.Label)
        Me.Label17 = CType(Me.Detail.Controls(35), DataDynamics.ActiveReports.Label)
        Me.Label18 = CType(Me.Detail.Controls(36), DataDynamics.ActiveReports.Label)
        Me.Label19 = CType(Me.Detail.Controls(37), DataDynamics.ActiveReports.Label)
        Me.Label20 = CType(Me.Detail.Controls(38), DataDynamics.ActiveReports.Label)
        Me.Label21 = CType(Me.Detail.Controls(39), DataDynamics.ActiveReports.Label)
        Me.Label22 = CType(Me.Detail.Controls(40), DataDynamics.ActiveReports.Label)
        Me.Label23 = CType(Me.Detail.Controls(41), DataDynamics.ActiveReports.Label)
        Me.Label24 = CType(Me.Detail.Controls(42), DataDynamics.ActiveReports.Label)
    End Sub

#End Region

    ''' <summary>
    ''' Builds the condition header in three steps. It collects one row per condition in effect into
    ''' a new DataTable, reorders those rows by POSY, and hands them to Sub検索条件設定, which maps row 0
    ''' to slot 1 and so on. It then fills the option labels lbl11 to lbl13 and the column titles
    ''' from the global item arrays.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim dtbTitle As DataTable     '検索タイトル格納用DataTable
        Dim dtbTitle_S As DataTable    '検索タイトル格納用DataTable（ソート後）
        Dim strSortName As String = " POSY "
        Dim intTmax As Integer        'データセット数

        'プロシージャ名：sub検索条件設定処理
        '機能：検索条件をレイアウトに設定する
        '返り：レイアウトの置き換え文字を書き変える

        ' DataTable初期化
        dtbTitle = New DataTable
        ' DataTableのカラムを設定
        Call subdtbTitle_New_Set(dtbTitle)
        ' intTmax starts at -1, and Sub検索条件格納 adds 1 per stored row, so it ends as the index of
        ' the last row. It is 2 when three conditions are stored and stays -1 when none are.
        intTmax = -1

        Call Sub検索条件格納(dtbTitle, intTmax)

        ' Sorting goes through DefaultView with the ascending key " POSY ". Sub検索条件設定 reads rows
        ' by position with Rows(i), which follows table order rather than view order. The rows are
        ' therefore copied in view order into a clone with the same columns, and the clone
        ' replaces the original. POSY values 30, 10 and 20 end up in slots 1, 2 and 3 as 10, 20
        ' and 30.
        Dim datView As DataView = dtbTitle.DefaultView
        dtbTitle_S = dtbTitle.Clone()
        datView.Sort = strSortName

        For Each datRow As DataRowView In datView
            ' ImportRow copies each row with its values into dtbTitle_S, which has matching
            ' columns because it was made with Clone.
            dtbTitle_S.ImportRow(datRow.Row)
        Next
        dtbTitle.Clear()
        dtbTitle = dtbTitle_S

        ' Sorting leaves the row count unchanged, so intTmax still indexes the last row of the
        ' sorted table.
        Call Sub検索条件設定(dtbTitle, intTmax)
        dtbTitle = Nothing

        Dim intI As Integer

        ' Option group 2 feeds lbl11 and is chosen by gintRbn2_Type, the same value that picks the
        ' K_KAI and U_KAI scaling in FetchData. The label is made visible only when the group's
        ' mintFlag is 1. Its text joins the group name, two spaces and the option name for types 1
        ' to 8; any other type leaves the laid-out text.
        intI = 2
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            lbl11.Visible = True
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm8
                Case Else
            End Select
        End If

        ' Group 1 goes to lbl12 and is chosen by gintRbn1_Type, following the same rule: mintFlag
        ' 1, then the group name, two spaces and the option name.
        intI = 1
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm8
                Case Else
            End Select
        End If

        ' Group 3 goes to lbl13 and is chosen by gintRbn3_Type under the same rule. Its selection
        ' does not affect any calculation in FetchData.
        intI = 3
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm8
                Case Else
            End Select
        End If

        ' Column titles come from entry 1 of the header array, fields mstrHeaderNm1 to
        ' mstrHeaderNm29. They are assigned by label name, so the shuffled control order in
        ' GrpHead does not matter.
        intI = 1
        lblH01.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1
        lblH02.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2
        lblH03.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3
        lblH04.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4
        lblH05.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5
        lblH06.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH07.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH08.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH09.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13
        lblH14.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14
        lblH15.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15
        lblH16.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16
        lblH17.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17
        lblH18.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18
        lblH19.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19
        lblH20.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20
        lblH21.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21
        lblH22.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22
        lblH23.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23
        lblH24.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24
        lblH25.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25
        lblH26.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26
        lblH27.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27
        lblH28.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28
        lblH29.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29

        ' Entry 2 continues the titles: its mstrHeaderNm1 to mstrHeaderNm14 fill lblH30 to lblH43,
        ' so lblH30 shows the first name of entry 2.
        intI = 2
        lblH30.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1
        lblH31.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2
        lblH32.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3
        lblH33.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4
        lblH34.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5
        lblh35.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH36.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH37.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblh38.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblh39.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10
        lblH40.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11
        lblH41.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12
        lblH42.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13
        lblH43.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14

    End Sub
    ''' <summary>
    ''' Defines the five columns of the condition table. The defaults let a row skip TO and TOFLAG:
    ''' such a row reads TO as an empty string and TOFLAG as 0, so Sub検索条件設定 shows only its name and
    ''' start value. The column is declared as "To" but written as "TO" elsewhere. Column lookup by
    ''' name falls back to a case-insensitive match, so both refer to this column.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        ' 初期化
        dtbtitle.Clear()

        ' DataTableのカラムを追加
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        dtbtitle.Columns.Add("To", GetType(String))
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Scans the print-range form's item settings for items 1 to 20 and adds one row for each
    ''' condition in effect. Each row stores the POSY, the name with every "*" removed and the start
    ''' text. Where the item has an end text, the row also stores it and the TOFLAG. intJ is passed
    ''' ByRef and raised by one per added row, so the caller learns the last row index.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim intI As Integer     '汎用カウンタ（検索条件軸）
        '
        'プロシージャ名：Sub検索条件格納
        '機能：検索条件をDataTableに格納する
        '返り：検索条件の格納されたDataTable
        Dim drowTitle As DataRow
        With gFrmプリント範囲
            For intI = 1 To 20
                Select Case intI
                    Case 1
                        ' Item 1 is stored when its flag is 1 or when gintIni処理店舗 is anything
                        ' other than 99999. Only at 99999 are the end text and its TOFLAG
                        ' recorded. Otherwise TOFLAG keeps its default of 0, and only the start
                        ' text prints.
                        If .gudt項目Data(intI).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                drowTitle("TO") = gFrmプリント範囲.txt店舗To.Text
                                drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                        ' Flag 10 or 11 adds a row whose start text is the fixed string 自由選択, with
                        ' an empty end and TOFLAG 0. For item 1 this check is independent of the
                        ' one above. With flag 10 and gintIni処理店舗 not 99999, two rows with the
                        ' same POSY are added.
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = "自由選択"
                            drowTitle("TO") = ""
                            drowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 2
                        ' Item 2 is stored depending on whether lbl年月 is visible on the form
                        ' rather than on its mintFlag. When stored, it always records the end text
                        ' together with the item's TOFLAG.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt年月From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt年月To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 3
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' Item 3 records its end text and TOFLAG only when the txt日付To box is
                            ' visible. When that box is hidden, only the start text is stored and
                            ' the slot shows no end value.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                drowTitle("TO") = gFrmプリント範囲.txt日付To.Text
                                drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 4
                        ' Items 4 to 20 with flag 1 follow one pattern. The start and end text
                        ' come from the matching From and To boxes on the form, and TOFLAG comes
                        ' from the item. Whether the end value prints is therefore decided by each
                        ' item's mintToTxtFlag.
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt大分類To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 5
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt分類From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt分類To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 6
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt部門From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt部門To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                        ' Items 6, 7, 8 and 19 also accept flags 10 and 11 and then store a 自由選択
                        ' row, as item 1 does. For these items flag 1 and flags 10 or 11 cannot
                        ' hold together, so at most one row is added per item.
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = "自由選択"
                            drowTitle("TO") = ""
                            drowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 7
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = "自由選択"
                            drowTitle("TO") = ""
                            drowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 8
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drowTitle("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = "自由選択"
                            drowTitle("TO") = ""
                            drowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 9
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt商品From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt商品To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 10
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt得意先To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 11
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt担当者To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 12
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drowTitle("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 13
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt委託From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt委託To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 14
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drowTitle("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 15
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drowTitle("TO") = gFrmプリント範囲.txtレジTo.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 16
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt品番From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt品番to.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 17
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drowTitle("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 18
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drowTitle("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 19

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt季節From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt季節To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = "自由選択"
                            drowTitle("TO") = ""
                            drowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 20
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt年月日To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 21
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt年月日２To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 22
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt年月日３To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If
                    Case 23
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow               '新レコードを作成

                            ' 設定値をDataTableに格納
                            drowTitle("POSY") = .gudt項目Data(intI).mintPosY
                            drowTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drowTitle("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            drowTitle("TO") = gFrmプリント範囲.txt年月日４To.Text
                            drowTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)   ' レコードを追加
                        End If

                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' Copies the sorted condition rows into the ten header slots, with row i filling slot i + 1.
    ''' The name and start labels are always shown. An intmax of -1 skips the loop, leaving every
    ''' slot as the layout defines it. Rows with an index of 10 or more match Case Else and get no
    ''' slot.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim i As Integer
        For i = 0 To intmax
            ' Rows(i) reads rows in table order, which after the copy in sub検索条件設定処理 is ascending
            ' POSY order.
            With dtbTitle.Rows(i)
                Select Case i
                    Case 0
                        ' TOFLAG is always a number here because its column default is 0, so CInt
                        ' never sees DBNull. With Option Strict Off, the Object values returned by
                        ' Item are converted to the label Text strings implicitly.
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl1Kara.Visible = True
                            lbl1To.Visible = True
                            ' The end text is assigned only in the TOFLAG 1 branch. A slot with
                            ' TOFLAG 0 keeps lblNKara and lblNTo as laid out, with no text from
                            ' the row.
                            lbl1To.Text = .Item("TO")
                        End If
                        lbl1.Visible = True
                        lbl1From.Visible = True
                        lbl1.Text = .Item("NAME")
                        lbl1From.Text = .Item("FROM")
                    Case 1
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl2Kara.Visible = True
                            lbl2To.Visible = True
                            lbl2To.Text = .Item("TO")
                        End If
                        lbl2.Visible = True
                        lbl2From.Visible = True
                        lbl2.Text = .Item("NAME")
                        lbl2From.Text = .Item("FROM")
                    Case 2
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl3Kara.Visible = True
                            lbl3To.Visible = True
                            lbl3To.Text = .Item("TO")
                        End If
                        lbl3.Visible = True
                        lbl3From.Visible = True
                        lbl3.Text = .Item("NAME")
                        lbl3From.Text = .Item("FROM")
                    Case 3
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl4Kara.Visible = True
                            lbl4To.Visible = True
                            lbl4To.Text = .Item("TO")
                        End If
                        lbl4.Visible = True
                        lbl4From.Visible = True
                        lbl4.Text = .Item("NAME")
                        lbl4From.Text = .Item("FROM")
                    Case 4
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl5Kara.Visible = True
                            lbl5To.Visible = True
                            lbl5To.Text = .Item("TO")
                        End If
                        lbl5.Visible = True
                        lbl5From.Visible = True
                        lbl5.Text = .Item("NAME")
                        lbl5From.Text = .Item("FROM")
                    Case 5
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl6Kara.Visible = True
                            lbl6To.Visible = True
                            lbl6To.Text = .Item("TO")
                        End If
                        lbl6.Visible = True
                        lbl6From.Visible = True
                        lbl6.Text = .Item("NAME")
                        lbl6From.Text = .Item("FROM")
                    Case 6
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl7Kara.Visible = True
                            lbl7To.Visible = True
                            lbl7To.Text = .Item("TO")
                        End If
                        lbl7.Visible = True
                        lbl7From.Visible = True
                        lbl7.Text = .Item("NAME")
                        lbl7From.Text = .Item("FROM")
                    Case 7
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl8Kara.Visible = True
                            lbl8To.Visible = True
                            lbl8To.Text = .Item("TO")
                        End If
                        lbl8.Visible = True
                        lbl8From.Visible = True
                        lbl8.Text = .Item("NAME")
                        lbl8From.Text = .Item("FROM")
                    Case 8
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl9Kara.Visible = True
                            lbl9To.Visible = True
                            lbl9To.Text = .Item("TO")
                        End If
                        lbl9.Visible = True
                        lbl9From.Visible = True
                        lbl9.Text = .Item("NAME")
                        lbl9From.Text = .Item("FROM")
                    ' Slot 10 is the last slot. Its labels lbl10, lbl10From, lbl10To and lbl10Kara
                    ' sit at GrpHead indexes 34, 37, 39 and 40.
                    Case 9
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl10Kara.Visible = True
                            lbl10To.Visible = True
                            lbl10To.Text = .Item("TO")
                        End If
                        lbl10.Visible = True
                        lbl10From.Visible = True
                        lbl10.Text = .Item("NAME")
                        lbl10From.Text = .Item("FROM")
                    Case Else
                End Select
            End With
        Next
    End Sub

End Class
