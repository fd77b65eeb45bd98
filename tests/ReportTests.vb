Imports System.IO
Imports DataDynamics.ActiveReports.Document

''' <summary>F5 表示 (preview), F6 即印字 (printer), F7 ＰＤＦ, each pressed on the print-range screen.</summary>
Public Class ReportTests

    Public Sub New()
        AppDriver.Start()
        ' Every test starts from the week, best-by-amount gather.
        Assert.True(AppDriver.Gather("2026/11/23", 1, 2, 1, "999"))
    End Sub

    ''' <summary>Presses a key; answer clicks the button of that text on the dialogs that open.</summary>
    Private Shared Sub Press(ByVal intKey As Integer, Optional ByVal strButton As String = "")
        ' Each dialog that opens is answered by clicking the first button with the given text,
        ' searched through nested containers; First throws if there is no such button.
        AppDriver.Run(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(intKey),
                      Sub(f) AllControls(f).OfType(Of Button).First(Function(b) b.Text = strButton).PerformClick())
    End Sub

    Private Shared Function AllControls(ByVal ctl As Control) As IEnumerable(Of Control)
        ' Depth-first: each child is followed by all of its descendants, so buttons inside panels
        ' or group boxes are found.
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Shared Function Texts(ByVal pg As Page, ByVal strName As String) As String()
        ' A field repeated in the detail section gives one entry per row, in the page's item
        ' order.
        Return pg.Items.Where(Function(i) i.Name = strName).Select(Function(i) i.Text).ToArray
    End Function

    <Fact>
    Public Sub F5_PreviewShowsRankedProductsAndConditions()
        Dim pg As Page = Nothing
        AppDriver.Run(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(5),
                      Sub(f)
                          ' Polls every 100 ms until the viewer holds a document with at least one
                          ' page, then stops the timer, keeps the first page and closes the
                          ' preview.
                          Dim tmr As New Timer With {.Interval = 100, .Enabled = True}
                          AddHandler tmr.Tick, Sub()
                                                   Dim doc As Document = f.Controls.OfType(Of DataDynamics.ActiveReports.Viewer.Viewer).First.Document
                                                   If doc Is Nothing OrElse doc.Pages.Count = 0 Then Exit Sub
                                                   tmr.Stop()
                                                   pg = doc.Pages(0)
                                                   f.Close()
                                               End Sub
                      End Sub)
        Assert.Equal({"新アイテム別ベスト品番"}, Texts(pg, "txtHead"))
        Assert.Equal({"1", "2", "3", "4", "5"}, Texts(pg, "lblT_LANK"))
        Assert.Equal({"B-002", "B-001", "T-002", "T-003", "T-001"}, Texts(pg, "lblHINBAN"))
        Assert.Equal({"チノパンツ", "デニムパンツ", "ウールニット", "スウェット", "オックスフォードシャツ"}, Texts(pg, "lblNAME"))
        Assert.Equal({"ボトムス", "ボトムス", "トップス", "トップス", "トップス"}, Texts(pg, "lblBUMON"))
        ' 4500 / 9000 gives 50.00%; スウェット's DKIN of 0 shows as an empty cell.
        Assert.Equal({"45.00%", "50.00%", "45.00%", "", "50.00%"}, Texts(pg, "lblDKEIR"))   'スウェット has no 下代
        Assert.Equal({"店舗コード:", "自由選択", "基準年月日:", "2026/11/23"}, {"lbl1", "lbl1From", "lbl5", "lbl5From"}.Select(Function(n) Texts(pg, n).Single.Trim))
        Assert.Equal({"表示順１  ベスト", "売上期間  週", "表示順２  売上額"}, {"lbl12", "lbl11", "lbl13"}.Select(Function(n) Texts(pg, n).Single))
    End Sub

    <Fact>
    Public Sub F6_PrintsEachPageIntoThePrintersSpoolFolder()
        Dim strSpool As String = Path.Combine(Application.StartupPath, "spool", "default")
        ' The spool folder may not exist before the first print, so the count then starts at 0.
        Dim intBefore As Integer = If(Directory.Exists(strSpool), Directory.GetFiles(strSpool, "*.png").Length, 0)
        Press(6, "OK")
        ' The report has one page, so one print adds one image.
        Assert.Equal(intBefore + 1, Directory.GetFiles(strSpool, "*.png").Length)
        Assert.Equal("印刷しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
    End Sub

    <Fact>
    Public Sub F7_ExportsAPdfWithAPagePerReportPage()
        Dim strPdf As String = Path.Combine(Application.StartupPath, "PDF", "新アイテム別ベスト品番_SK5101.PDF")
        ' The old file is deleted first, so the read below sees only this export; File.Delete does
        ' not throw when the file is absent.
        File.Delete(strPdf)
        Press(7, "Save")
        Dim strText As String = File.ReadAllText(strPdf, Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", strText)
        ' The \b keeps "/Type /Pages" out of the count, leaving one match per page.
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(strText, "/Type\s*/Page\b").Count)
        Assert.Equal("ＰＤＦファイルを選択しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
    End Sub

End Class
