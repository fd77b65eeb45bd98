''' <summary>
''' Sets up a settings screen with a header title and three function keys (close, cancel, run), then
''' asks for the super password before the screen can be used. Key presses are passed to the footer
''' control, which raises cntFkey_Down back into this form.
''' </summary>
Public Class FrmSK5101_設定

    ''' <summary>
    ''' Holds the enabled state of keys 1 to 24, copied from the footer after setup; index 0 is not
    ''' filled by the copy loop.
    ''' </summary>
    Dim Fkey(24) As Boolean

    Const F終了 As Integer = 1
    Const F中止 As Integer = 3
    Const F実行 As Integer = 12

    Private Sub FrmSK5101_設定_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        'フォームヘッダー（データグリッドコントロール）
        CntHP.mcntHP_Init()
        'フォームフッター（Ｆキーコントロール）
        CntFP.mcntFP_Init()
        CntHP.mcntHP_NAME(0) = "新ｱｲﾃﾑ別ﾍﾞｽﾄ品番 設定"
        CntHP.mcntHP_Disp()

        'Fキー設定
        CntFP.mcntFPintF_FUNC(0) = True

        'F終了
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black

        'F中止
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        'F実行
        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        ' The copy runs after the three keys are enabled, so Fkey(1), Fkey(3) and Fkey(12) are
        ' True.
        For intCnt As Integer = 1 To 24
            Fkey(intCnt) = CntFP.mcntFPintF_FUNC(intCnt)
        Next intCnt

        ' Display runs only after every caption and color is assigned, so the footer shows the
        ' values set above.
        CntFP.cntsubFP_Disp(CntFPClass.mcDispFix)

        ' The check runs last, after header and keys are drawn, so a wrong password closes a form
        ' that is already visible.
        Call sub処理開始()

    End Sub

    Private Sub FrmSK5101_設定_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 to F12 become keys 1 to 12, which match F終了, F中止 and F実行.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            Call CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If

    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        ' Only F終了 does anything; the F中止 and F実行 cases match their keys but contain no
        ' statements.
        Select Case e
            Case F終了
                '終了
                Me.Close()
            Case F中止
            Case F実行
        End Select

    End Sub

    '********************************************************************************
    '処理名   ：スーパーパスワードをもとめてその後処理をする
    '機能     ：パスワードが違う場合はフォームを閉じる
    '********************************************************************************
    Private Sub sub処理開始()

        gobjPassWord.ShowDialog()
        ' Any number other than the configured super password shows the message and closes this
        ' form.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
        End If

    End Sub

End Class
