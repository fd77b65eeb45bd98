''' <summary>Free selection and the gathering that every output key runs: the checks, then the ranked data.</summary>
Public Class GatherTests

    Public Sub New()
        AppDriver.Start()
    End Sub

    ''' <summary>
    ''' Joins the named columns of each gdtbMain row with spaces, one string per row in table order;
    ''' for example, Rows("HINBAN", "T_LANK") gives "B-002 1" for the first row.
    ''' </summary>
    Private Shared Function Rows(ParamArray strCols() As String) As String()
        Return gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", strCols.Select(Function(c) CStr(r(c))))).ToArray
    End Function

    ''' <summary>Week of Monday 2026/11/23, best by amount: figures worked out from the seed rows.</summary>
    <Fact>
    Public Sub Gather_Week_RanksAndSumsMatchSeed()
        Assert.True(AppDriver.Gather("2026/11/23", 1, 2, 1, "999"))
        ' The assertions check this second identical run, so rows or sums left over from the first
        ' run would show up as doubled figures.
        Assert.True(AppDriver.Gather("2026/11/23", 1, 2, 1, "999"))   'a second run starts afresh
        ' The week runs from Monday 2026/11/23 to Sunday 2026/11/29, held as yyyymmdd integers.
        Assert.Equal({20261123, 20261129}, {gintS_Date, gintE_Date})
        ' T_LANK follows U_URKEI: 12600, 9000, 8000, 6000, 5000 give ranks 1 to 5. W_LANK puts
        ' B-001 (16200 in 1W_URKEI) before T-002 (16000) and T-001 (15000). U_LANK restarts per
        ' department: B-002 and B-001 are 1 and 2, and T-002, T-003 and T-001 are 1 to 3.
        Assert.Equal({"B-002 1 5 1", "B-001 2 1 2", "T-002 3 2 1", "T-003 4 4 2", "T-001 5 3 3"}, Rows("HINBAN", "T_LANK", "W_LANK", "U_LANK"))
        '仕入・返品・売上・値引
        Assert.Equal({"0 0 2 14000 12600 1400", "3 0 1 9000 9000 0", "0 2 1 8000 8000 0", "0 0 1 6000 6000 0", "0 0 1 5000 5000 0"},
                     Rows("S_KOSU", "SH_KOSU", "U_KOSU", "U_UKEI", "U_URKEI", "U_UNEBIK"))
        '店頭・倉庫在庫 (2026/11/29)
        Assert.Equal({"3 0 21000", "6 1 63000", "2 4 48000", "3 0 18000", "11 2 65000"}, Rows("Z0_KOSU", "Z1_KOSU", "Z_UKEI"))
        '-3W..当週, 土日, 累計
        Assert.Equal({"0 7000 0 12600 12600 2 3 19600 5", "9000 0 16200 9000 0 0 5 43200 15", "7200 0 16000 8000 8000 1 4 31200 8",
                      "0 12000 0 6000 0 0 3 18000 6", "10000 5000 15000 5000 0 0 9 45000 20"},
                     Rows("3W_URKEI", "2W_URKEI", "1W_URKEI", "0W_URKEI", "HW_URKEI", "HW_KOSU", "AU_KOSU", "AU_UKEI", "AS_KOSU"))
        ' DKIN over UKIN gives the cost rate the report shows: 3150 / 7000 = 45.00%. スウェット has
        ' DKIN 0.
        Assert.Equal({"チノパンツ 3150 7000 20261026", "デニムパンツ 4500 9000 20260907", "ウールニット 3600 8000 20261012",
                      "スウェット 0 6000 20261019", "オックスフォードシャツ 2500 5000 20261005"}, Rows("NAME", "DKIN", "UKIN", "SSDATE"))
        Dim total As DataRow = gdtbTotal.Rows(0)
        Assert.Equal(1, gdtbTotal.Rows.Count)
        ' The total row sums the five products: U_URKEI is 12600 + 9000 + 8000 + 6000 + 5000 =
        ' 40600, and Z_KOSU is 25 shop plus 7 warehouse = 32. U_UNEBIK appears here as -1400
        ' against the 1400 on the B-002 row.
        Assert.Equal({40600D, 6D, -1400D, 32D, 25D, 7D, 47200D, 54D, 370000D},
                     {"U_URKEI", "U_KOSU", "U_UNEBIK", "Z_KOSU", "Z0_KOSU", "Z1_KOSU", "1W_URKEI", "AS_KOSU", "AS_UKEI"}.Select(Function(c) CDec(total(c))))
        Assert.Equal(40600D, gdecTotal_Urkei)
    End Sub

    ''' <summary>Month of 2026/11, worst by quantity, cut at rank 1 in each department.</summary>
    <Fact>
    Public Sub Gather_WorstByQuantityMonth_CutAtRank()
        ' A rank cut of 1 leaves one product in each of three departments; Z-002 ranks first as
        ' worst with no sales.
        Assert.True(AppDriver.Gather("2026/11/23", 2, 3, 2, "1"))
        Assert.Equal({20261101, 20261130}, {gintS_Date, gintE_Date})
        Assert.Equal({"Z-002 1 0 6", "T-003 2 3 0", "B-002 3 3 0"}, Rows("HINBAN", "T_LANK", "U_KOSU", "S_KOSU"))
    End Sub

    <Fact>
    Public Sub Gather_NoData_ShowsMessage15()
        AppDriver.Messages.Clear()
        ' A date with no data makes Gather return False with exactly one message.
        Assert.False(AppDriver.Gather("2025/01/06", 1, 1, 1, "999"))
        Assert.Equal({"該当するデータがありません。"}, AppDriver.Messages)
    End Sub

    ''' <summary>Each check stops the output with its message; store and department selections reopen.</summary>
    <Fact>
    Public Sub Checks_StopWithTheirMessages()
        Dim strReopened As New List(Of String)
        ' Stands in for the user on each reopened selection form: it records the form's type,
        ' unchecks the first two items of every CheckedListBox after the first, and then closes
        ' the form with Tick(f, True).
        Dim answer As Action(Of Form) = Sub(f)
                                            strReopened.Add(f.GetType.Name)
                                            For Each lst As CheckedListBox In f.Controls.OfType(Of CheckedListBox).Skip(1)
                                                lst.SetItemChecked(0, False)
                                                lst.SetItemChecked(1, False)
                                            Next
                                            AppDriver.Tick(f, True)
                                        End Sub
        Dim Check As Func(Of Boolean) = Function() CBool(AppDriver.Invoke("fnc実行条件チェック"))
        AppDriver.Messages.Clear()
        ' The store selection is closed with Tick(f, False) before any check, and the first check
        ' then fails on stores.
        AppDriver.Run(AddressOf gFrmプリント範囲.Sub店舗自由選択, Sub(f) AppDriver.Tick(f, False))
        AppDriver.Answer = answer
        Try
            Assert.False(Check())
            ' Tick(f, True, 1) leads to the store-group message on the next check.
            AppDriver.Run(AddressOf gFrmプリント範囲.Sub店舗自由選択, Sub(f) AppDriver.Tick(f, True, 1))
            Assert.False(Check())
            AppDriver.Run(AddressOf gFrmプリント範囲.Sub部門自由選択, Sub(f) AppDriver.Tick(f, False))
            Assert.False(Check())
            ' A rank of "0" and an empty rank both fail with the same message.
            AppDriver.Run(Sub() gFrmプリント範囲.txtレポートFrom.Text = "0")
            Assert.False(Check())
            AppDriver.Run(Sub() gFrmプリント範囲.txtレポートFrom.Text = "")
            Assert.False(Check())
        Finally
            ' Resets the handler even when an assertion fails, so later tests do not get it.
            AppDriver.Answer = Nothing
        End Try
        ' Five checks fail, but only the store and department failures reopen a form, so
        ' strReopened has three entries.
        Assert.Equal({"店舗が選択されていません。", "店舗グループは一つだけです。", "部門が選択されていません。", "順位が入力されていません。", "順位が入力されていません。"}, AppDriver.Messages)
        Assert.Equal({"mFrm店舗選択", "mFrm店舗選択", "mFrm部門選択"}, strReopened)

        AppDriver.Run(Sub() gFrmプリント範囲.txtレポートFrom.Text = "999")
        ' With mblnERR_On set, the check fails and its message goes to the status text instead of
        ' AppDriver.Messages; clearing it with rank 999 lets the check pass.
        gFrmプリント範囲.mblnERR_On = True
        Assert.False(Check())
        Assert.Equal("入力内容に誤りがあります。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
        gFrmプリント範囲.mblnERR_On = False
        Assert.True(Check())
    End Sub

End Class
