Imports System.IO

''' <summary>The start, the screen definition and the processing type.</summary>
Public Class StartTests

    ''' <summary>
    ''' The screen-definition file that subXml_画面定義_Read reads, or writes when it is absent.
    ''' </summary>
    Private ReadOnly mstrFile As String = Path.Combine(Application.StartupPath, "INI", "SK5101_新ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml")

    Public Sub New()
        AppDriver.Start()
    End Sub

    <Fact>
    Public Sub Start_OpensPrintRangeScreenWithHeaderKeysAndEntries()
        With gFrmプリント範囲
            Assert.Equal("SK5101新アイテム別ベスト品番", .Text)
            Assert.Equal({"新アイテム別ベスト品番", "渋谷店", "Ver 1.0.0.0", "店舗番号:", "1", "端末番号:", "1", "担当者:", "00001"}, .CntHP.mcntHP_NAME.Take(9))
            ' Keys 9 and 12 are off; the other listed keys are on.
            Assert.Equal({True, True, True, True, True, True, False, False, True, True}, {1, 3, 5, 6, 7, 8, 9, 12, 13, 17}.Select(Function(i) .CntFP.mcntFPintF_FUNC(i)))
            Assert.Equal({"表示順１", "売上期間", "表示順２"}, { .gbox_rbn_1.Text, .gbox_rbn_2.Text, .gbox_rbn_3.Text})
            ' gintSTART_Date is a yyyymmdd integer; the format "0000/00/00" turns 20261123 into
            ' "2026/11/23".
            Assert.Equal("True True True " & Format(gintSTART_Date, "0000/00/00") & " 999", AppDriver.StartEntries)
            ' All four rows of gdtbTenpo are joined with 、.
            Assert.Equal("渋谷店、新宿店、横浜店、東京倉庫", .lbl店舗NmFrom.Text)
        End With
        Assert.Equal(3, gint期首)
        Assert.Equal(4, gdtbTenpo.Rows.Count)
    End Sub

    <Fact>
    Public Sub Definition_WrittenWithDefaultsWhenMissing_ReadBackWhenPresent()
        Dim frm As mFrmSK5101 = Nothing
        File.Delete(mstrFile)
        AppDriver.Run(Sub() frm = New mFrmSK5101)
        ' Zeroed before the read, so getting 10 back shows that the defaults came from the read.
        gudt項目Data(6).mintFlag = 0
        AppDriver.Run(Sub() AppDriver.CallOn(frm, "subXml_画面定義_Read"))
        Assert.True(File.Exists(mstrFile))
        Assert.Equal(10, gudt項目Data(6).mintFlag)

        ' The file is read and written as Shift_JIS so its other Japanese text survives the edit.
        File.WriteAllText(mstrFile, File.ReadAllText(mstrFile, Text.Encoding.GetEncoding("Shift_JIS")).Replace("順位:", "表示順位:"), Text.Encoding.GetEncoding("Shift_JIS"))
        AppDriver.Run(Sub() AppDriver.CallOn(frm, "subXml_画面定義_Read"))
        With gudt項目Data(14)
            Assert.Equal({"表示順位:", "1", "1", "999", "999"}, { .mstrName.Trim, CStr(.mintFlag), CStr(.mintTabStop), CStr(.mlngInitFrom), CStr(.mlngInitTo)})
        End With
        Assert.Equal({"売上期間", "日次", "週", "月次"}, {gudtラジオボックス項目Data(2).mstrGbxNm, gudtラジオボックス項目Data(2).mstrchkNm1, gudtラジオボックス項目Data(2).mstrchkNm2, gudtラジオボックス項目Data(2).mstrchkNm3})
        Assert.Equal({"総順", "構成比", "当週売金　　"}, {gudt帳票ヘッダー項目Data(1).mstrHeaderNm1, gudt帳票ヘッダー項目Data(2).mstrHeaderNm14, gudt帳票ヘッダー項目Data(4).mstrHeaderNm1})
        File.Delete(mstrFile)
        ' Deleting and reading again recreates the file with its defaults for the tests that
        ' follow.
        AppDriver.Run(Sub() AppDriver.CallOn(frm, "subXml_画面定義_Read"))
    End Sub

    <Fact>
    Public Sub Definition_Broken_ShowsMessage90AndCloses()
        Dim frm As mFrmSK5101 = Nothing
        ' Well-formed XML of the wrong structure is enough to fail the read, which shows one
        ' message and disposes the form.
        File.WriteAllText(mstrFile, "<XmlData><Xml店舗>x</Xml店舗></XmlData>")
        AppDriver.Messages.Clear()
        Try
            AppDriver.Run(Sub()
                              frm = New mFrmSK5101
                              AppDriver.CallOn(frm, "subXml_画面定義_Read")
                          End Sub)
        Finally
            ' Deleted in Finally so a later read writes the defaults again.
            File.Delete(mstrFile)
        End Try
        Assert.Equal({"XMLファイルのデータ構造が違います。"}, AppDriver.Messages)
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub CommandLine_SetsProcessingType()
        ' A command of "2" gives processing type 2; an empty command gives 0.
        AppDriver.SetField(AppDriver.Main, "mstrCommand", "2")
        AppDriver.Invoke("subXml_画面定義_Read")
        AppDriver.Invoke("subCommand_処理")
        Assert.Equal(2, gint処理タイプ)
        AppDriver.SetField(AppDriver.Main, "mstrCommand", "")
        AppDriver.Invoke("subXml_画面定義_Read")
        AppDriver.Invoke("subCommand_処理")
        Assert.Equal(0, gint処理タイプ)
    End Sub

End Class
