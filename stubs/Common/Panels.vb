' Stand-in for the suite's shared screen parts: the header panel, the function-key panel with its
' constants, and the numeric entry box. Plain WinForms controls drawn from what the program sets.

''' <summary>Display modes of cntsubFP_Disp and the Frmプリント範囲_Out key codes.</summary>
Public Class CntFPClass
    Public Const mcDispFix As Integer = 1       'キー表示
    Public Const mcDispMsg As Integer = 5       'メッセージ表示
    Public Const mcUnfixing As Integer = 6      'プログレスバー表示
    Public Const mcFPincap As Integer = 1       'F1 終了
    Public Const mcFPxls書式印刷 As Integer = 5   'F5 表示
    Public Const mcFPlzh圧縮 As Integer = 6      'F6 即印字
    Public Const mcFPexpo資料な印刷 As Integer = 7 'F7 ＰＤＦ
    Public Const mcFPcsv書式印刷 As Integer = 8   'F8 ＣＳＶ
    Public Const mcFPshoki As Integer = 17      'Shift+F5 設定
End Class

Namespace cntHaedPanel86
    ''' <summary>Title at the left, the other names (version, store, terminal, staff, printer) beside it.</summary>
    Public Class cntHeadPanel86
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private mlblTitle As New Label With {.Location = New Point(8, 8), .AutoSize = True, .Font = New Font(SystemFonts.DefaultFont.FontFamily, 16, FontStyle.Bold)}
        Private mlblInfo As New Label With {.Location = New Point(10, 48), .AutoSize = True}

        Public Sub New()
            BackColor = Color.SteelBlue
            ForeColor = Color.White
            Size = New Size(800, 80)
            Controls.Add(mlblTitle)
            Controls.Add(mlblInfo)
        End Sub

        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(11)
        End Sub

        Public Sub mcntHP_Disp()
            mlblTitle.Text = mcntHP_NAME(0)
            mlblInfo.Text = String.Join("  ", mcntHP_NAME, 1, 11).Trim
        End Sub
    End Class
End Namespace

Namespace cntFkeyPanel86
    ''' <summary>Message line and progress bar above two rows of keys, F1..F12 and Shift+F1..F12.</summary>
    Public Class cntFkeyPanel86
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer
        Public Event cntFkey_Down(ByVal e As Integer)

        Private mbtnKey(24) As Button
        Private mlblMsg As New Label With {.Location = New Point(4, 2), .Size = New Size(560, 18), .ForeColor = Color.Blue}
        Private mPbar As New ProgressBar With {.Location = New Point(570, 2), .Size = New Size(220, 16)}

        Public Sub New()
            Size = New Size(796, 99)
            Controls.Add(mlblMsg)
            Controls.Add(mPbar)
            For i As Integer = 1 To 24
                Dim intKey As Integer = i
                Dim k As Integer = (i - 1) Mod 12
                mbtnKey(i) = New Button With {.Location = New Point(2 + k * 64 + (k \ 4) * 8, If(i <= 12, 22, 61)), .Size = New Size(62, 37), .TabStop = False, .Visible = False}
                AddHandler mbtnKey(i).Click, Sub() cntFkey_Down_Chk(intKey)
                Controls.Add(mbtnKey(i))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24)
            mcntFPstrMsg = ""
            ReDim mcntFPintPbar(1)
        End Sub

        ''' <summary>1 draws the keys, 5 the message, 6 the progress bar (0 maximum, 1 value).</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For i As Integer = 1 To 24
                        With mbtnKey(i)
                            .Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                            .Visible = Len(mcntFPstrB_NAME(i)) > 0
                            .Enabled = mcntFPintF_FUNC(i)
                            .BackColor = If(mcntFPcolBColor(i).IsEmpty, SystemColors.Control, mcntFPcolBColor(i))
                            .ForeColor = If(mcntFPcolFColor(i).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(i))
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mPbar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mPbar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mPbar.Maximum)
            End Select
            Refresh()
        End Sub

        ''' <summary>Raises cntFkey_Down for an enabled key; a disabled key does nothing.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub
    End Class
End Namespace

Namespace NnsTextBox
    ''' <summary>Entry box of the print-range screen; the screen checks what is typed.</summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
