Imports System.IO

''' <summary>Shift+F5 設定 behind the supervisor password; the staff number kept on exit.</summary>
Public Class SettingsTests

    Public Sub New()
        AppDriver.Start()
    End Sub

    ''' <summary>Shift+F5 with a password; returns whether the settings screen stayed open until F1.</summary>
    Private Shared Function Settings(ByVal strPassWord As String) As Boolean
        Dim blnOpen As Boolean
        ' The key opens a password dialog and then, on a correct password, the settings form. The
        ' handler fills in and confirms the dialog, or, for the settings form, waits until no
        ' other form is visible before recording its visibility and pressing F1 on its key panel.
        AppDriver.Run(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(CntFPClass.mcFPshoki),
                      Sub(f)
                          If TypeOf f Is FrmSK5101_設定 Then
                              Dim tmr As New Timer With {.Interval = 200, .Enabled = True}
                              AddHandler tmr.Tick, Sub()
                                                       If AppDriver.OpenForms.Any(Function(o) o.Visible And Not TypeOf o Is FrmSK5101_設定 And Not TypeOf o Is mFrmSK5101 And o IsNot gFrmプリント範囲) Then Exit Sub
                                                       tmr.Stop()
                                                       blnOpen = f.Visible
                                                       f.Controls.OfType(Of cntFkeyPanel86.cntFkeyPanel86).First.cntFkey_Down_Chk(1)
                                                   End Sub
                          Else
                              f.Controls.OfType(Of TextBox).First.Text = strPassWord
                              f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                          End If
                      End Sub)
        ' Stays False when the settings form never appears, as it does with a wrong password.
        Return blnOpen
    End Function

    <Fact>
    Public Sub Settings_OpenOnlyWithTheSupervisorPassword()
        AppDriver.Messages.Clear()
        Assert.False(Settings("9999"))
        Assert.Equal({"パスワードが違います。処理を終了します。"}, AppDriver.Messages)
        AppDriver.Messages.Clear()
        Assert.True(Settings("1234"))
        Assert.Empty(AppDriver.Messages)
    End Sub

    ''' <summary>Each start runs in an AppDomain of its own, as a process of its own would.</summary>
    <Fact>
    Public Sub StaffNumber_WrittenOnExit_ShownAtTheNextStart()
        Dim strIni As String = Path.Combine(Application.StartupPath, "INI", "初期設定.xml")
        ' The file is saved beforehand and restored in Finally, because ending the program writes
        ' the staff number into it.
        Dim bytIni() As Byte = File.ReadAllBytes(strIni)
        Try
            For Each strStaff As String In {"42", ""}
                ' Each domain shares this one's setup but has its own globals. The first pass
                ' stores 42 and ends; the second only reads the header.
                Dim dom As AppDomain = AppDomain.CreateDomain("start", Nothing, AppDomain.CurrentDomain.SetupInformation)
                dom.SetData("staff", strStaff)
                dom.DoCallBack(AddressOf StartAndEnd)
                ' The header keeps the staff number in five digits, as "00001" appears at start.
                If strStaff = "" Then Assert.Equal("00042", CStr(dom.GetData("header")))
                AppDomain.Unload(dom)
            Next
        Finally
            File.WriteAllBytes(strIni, bytIni)
        End Try
    End Sub

    ''' <summary>Starts the program, keeps the staff number in the header, takes a new one as Shift+F1 does, ends with F1.</summary>
    Private Shared Sub StartAndEnd()
        AppDriver.Start()
        ' The header is read before any change, so it shows what the previous start saved.
        AppDomain.CurrentDomain.SetData("header", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
        Dim strStaff As String = CStr(AppDomain.CurrentDomain.GetData("staff"))
        ' An empty value leaves the staff number as loaded.
        If strStaff <> "" Then gFrmプリント範囲.glngIni担当者 = CLng(strStaff)
        AppDriver.Run(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(CntFPClass.mcFPincap))
        ' Waits until gobjCommDB is Nothing, so ending is complete before the domain is unloaded.
        AppDriver.WaitFor(Function() gobjCommDB Is Nothing)
    End Sub

End Class
