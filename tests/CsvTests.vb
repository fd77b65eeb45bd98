Imports System.IO

''' <summary>F8 ＣＳＶ writes the conditions, headings, total row and one row per product.</summary>
Public Class CsvTests

    ''' <summary>
    ''' The CSV is read back as Shift_JIS, so the full-width headings and store names in the
    ''' expected lines compare character for character.
    ''' </summary>
    Private ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    Public Sub New()
        AppDriver.Start()
    End Sub

    <Fact>
    Public Sub Csv_WritesConditionsTotalAndRows()
        Dim strFile As String = Path.Combine(Path.GetTempPath, "SK5101_test.csv")
        Assert.True(AppDriver.Gather("2026/11/23", 1, 2, 1, "999"))
        ' The path is set after Gather and before the three writes, which are then checked against
        ' this file.
        gobjCommDB.mstrCSV_Write_File_Name = strFile
        ' Head, total and items are invoked in file order: eleven condition lines ending in an
        ' empty one, the heading, the total row, then a blank line and the heading again before
        ' the product rows.
        Assert.True(CBool(AppDriver.Invoke("fncCSV_Write_Head")))
        Assert.True(CBool(AppDriver.Invoke("fncCSV_Write_Total")))
        Assert.True(CBool(AppDriver.Invoke("fncCSV_Write_Item")))
        Dim strLines() As String = File.ReadAllLines(strFile, SJIS)
        Dim strHead As String = "ＤＩＶ　    ,ブランド　　,シーズン　　,前週順位　　,期間順位　　,"
        Assert.Equal({"新アイテム別ベスト品番(SK5101)", "店舗コード:,渋谷店、新宿店、横浜店、東京倉庫,", "アイテム:,トップス、ボトムス、雑貨,",
                      "シーズン:,0,,～,9999,,", "表示順１,ベスト,", "表示順２,売上額,", "順位:,999,", "売上期間,週,", "基準年月日:,2026/11/23,",
                      "最初仕入日:,0000/00/00,～,9999/99/99,", ""}, strLines.Take(11))
        Assert.StartsWith(strHead, strLines(11))
        ' Counting commas rather than fields: 43 commas means every heading cell, the last
        ' included, ends with a comma.
        Assert.Equal(43, strLines(11).Split(","c).Length - 1)
        Assert.Equal(",トータル,,,,,,,,,,,,,,,4,4,7,6,3,24,29.17,25,7,32,37.33,26200,24000,47200,40600,100.00,23700,164000,51000,,,58.37,3,11000,54,370000,16.34,", strLines(12))
        Assert.Equal({"", strLines(11)}, {strLines(13), strLines(14)})
        ' Fifteen lines up to the repeated heading plus five product rows, one per product ranked
        ' by the same gather in GatherTests.
        Assert.Equal(20, strLines.Length)
        ' Index 18 is the fourth product row, T-003, which is ranked 4 overall and 4 in the
        ' previous week.
        Assert.Equal(",,,4,4,トップス,ブランドＡ,T-003,スウェット,,36,20261019,6000,,,,0,2,0,1,0,3,21.00,3,0,3,21.00,0,12000,0,6000,14.78,6000,18000,0,,,,0,0,6,36000,25.00,", strLines(18))
    End Sub

    <Fact>
    Public Sub Csv_FileThatCannotBeWritten_ShowsMessage20()
        Assert.True(AppDriver.Gather("2026/11/23", 1, 2, 1, "999"))
        ' The folder does not exist, so the head write fails, returns False and leaves exactly one
        ' message.
        gobjCommDB.mstrCSV_Write_File_Name = Path.Combine(Path.GetTempPath, "no such folder", "x.csv")
        AppDriver.Messages.Clear()
        Assert.False(CBool(AppDriver.Invoke("fncCSV_Write_Head")))
        Assert.Equal({"ファイルの書き出しに失敗しました。"}, AppDriver.Messages)
    End Sub

    <Fact>
    Public Sub Csv_DialogCancelled_ShowsMessage21()
        ' No answer handler is set for the dialog this opens, and the message goes to the key
        ' panel's status text rather than to AppDriver.Messages.
        AppDriver.Invoke("subＣＳＶ書出処理")
        Assert.Equal("書き出しを中止しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
    End Sub

End Class
