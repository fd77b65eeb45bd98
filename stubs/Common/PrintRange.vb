' Stand-in for the suite's print-range screen (the program's real main window) and its
' free-selection dialogs. The screen lays itself out from the definitions the program hands it,
' checks its own entries, and raises its events for the program to act on.
Namespace Frmプリント範囲

    ''' <summary>One entry of the screen definition (slot 0 is the title).</summary>
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag, mintKey, mintPosX, mintPosY, mintIndex, mintTabStop, mintHome, mintOrder, mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom, mstrInitTo As String
        Public mlngInitFrom, mlngInitTo As Long
        Public mintNnsMaxByte, mintCopyFlag As Integer
        Public mstrMemo1, mstrMemo2 As String
    End Structure

    ''' <summary>A check-box or radio group: its box and up to six choices (7 and 8 have names only).</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    Public Class mFrmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudtCommandData() As udtCommandData
        Public mstr画面定義_File As String
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        ''' <summary>True while an entry fails its check (not a number, not a date, From above To).</summary>
        Public mblnERR_On As Boolean
        Public glngIni担当者 As Long
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB

        Public WithEvents CntHP As New cntHaedPanel86.cntHeadPanel86
        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86
        Public txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom,
               txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From As New NnsTextBox.NnsTextBox
        Public txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo,
               txt委託To, txtレポートTo, txtレジTo, txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To As New NnsTextBox.NnsTextBox
        Public lbl店舗, lbl年月, lbl日付, lbl大分類, lbl分類, lbl部門, lbl仕入先, lblメーカー, lbl商品, lbl得意先, lbl担当者, lblクラス,
               lbl委託, lblレポート, lblレジ, lbl品番, lblカラー, lblサイズ, lbl季節, lbl年月日, lbl年月日２, lbl年月日３, lbl年月日４ As New Label
        Public gbox_rbn_1, gbox_rbn_2, gbox_rbn_3, gbox_chk_1, gbox_chk_2 As New GroupBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6,
               rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6 As New RadioButton

        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択
        Public gFrm仕入選択 As New mFrm仕入選択
        Public gFrmメーカー選択 As New mFrmメーカー選択
        Public gFrm季節選択 As New mFrm季節選択

        Private mtxtFrom(), mtxtTo(), mlbl(), mlblNmFrom(23), mlblNmTo(23) As Control
        Private mbtnFree(23) As Button
        Private mblnFrom(23), mblnTo(23), mblnFree(23) As Boolean
        ''' <summary>Masters of the entries that show names, and the free-selection dialogs (Got 101..105).</summary>
        Private ReadOnly mstrMaster() As String = {"", "tenpo", "", "", "", "", "bumon", "siire", "maker", "", "", "", "", "", "", "", "", "", "", "kiset", "", "", "", ""}

        Public ReadOnly Property lbl店舗NmFrom As Label
            Get
                Return mlblNmFrom(1)
            End Get
        End Property
        Public ReadOnly Property lbl部門NmFrom As Label
            Get
                Return mlblNmFrom(6)
            End Get
        End Property
        Public ReadOnly Property lbl季節NmFrom As Label
            Get
                Return mlblNmFrom(19)
            End Get
        End Property
        Public ReadOnly Property lbl季節NmTo As Label
            Get
                Return mlblNmTo(19)
            End Get
        End Property

        Public Sub New()
            mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom,
                        txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
            mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo,
                      txt委託To, txtレポートTo, txtレジTo, txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
            mlbl = {Nothing, lbl店舗, lbl年月, lbl日付, lbl大分類, lbl分類, lbl部門, lbl仕入先, lblメーカー, lbl商品, lbl得意先, lbl担当者, lblクラス,
                    lbl委託, lblレポート, lblレジ, lbl品番, lblカラー, lblサイズ, lbl季節, lbl年月日, lbl年月日２, lbl年月日３, lbl年月日４}
            For i As Integer = 1 To 23
                Dim intItem As Integer = i
                mlblNmFrom(i) = New Label With {.AutoSize = True, .Visible = False}
                mlblNmTo(i) = New Label With {.AutoSize = True, .Visible = False}
                mbtnFree(i) = New Button With {.Text = "自由選択", .Size = New Size(90, 24), .Visible = False}
                AddHandler mbtnFree(i).Enter, Sub() RaiseEvent Frmプリント範囲_Got(100 + Array.IndexOf(New Integer() {1, 6, 7, 8, 19}, intItem) + 1)
                AddHandler mbtnFree(i).Click, Sub() sub自由選択(intItem)
                For Each txt As Control In {mtxtFrom(i), mtxtTo(i)}
                    txt.Visible = False
                    AddHandler txt.Enter, Sub() RaiseEvent Frmプリント範囲_Got(intItem)
                    AddHandler txt.Leave, Sub() subEntry_Leave(intItem)
                    AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intItem)
                    AddHandler txt.KeyDown, Sub(s As Object, e As KeyEventArgs)
                                                If e.KeyCode = Keys.Enter Then
                                                    RaiseEvent Frmプリント範囲_TxtIn(intItem)
                                                    SelectNextControl(CType(s, Control), True, True, True, True)
                                                End If
                                            End Sub
                Next
                mlbl(i).Visible = False
                Controls.AddRange(New Control() {mlbl(i), mtxtFrom(i), mtxtTo(i), mlblNmFrom(i), mlblNmTo(i), mbtnFree(i)})
            Next
            CntHP.Location = New Point(0, 0)
            CntHP.Width = 1000
            CntFP.Location = New Point(0, 586)
            Controls.AddRange(New Control() {CntHP, CntFP, gbox_rbn_1, gbox_rbn_2, gbox_rbn_3, gbox_chk_1, gbox_chk_2})
            ClientSize = New Size(1000, 686)
            ControlBox = False
            KeyPreview = True
            StartPosition = FormStartPosition.CenterScreen
        End Sub

        ''' <summary>Lays out every entry whose flag is not 0, and the radio and check groups.</summary>
        Private Sub mFrmプリント範囲_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            If gobjCommDB IsNot Nothing Then glngIni担当者 = CLng(Val(gobjCommDB.Xml初期設定.Xml担当者))
            For i As Integer = 1 To 23
                With gudt項目Data(i)
                    mblnFree(i) = (.mintFlag = 10 Or .mintFlag = 11) And mstrMaster(i) <> ""
                    mblnFrom(i) = .mintFlag <> 0 And Not mblnFree(i)
                    mblnTo(i) = mblnFrom(i) And .mintToTxtFlag = 1
                    Dim x As Integer = .mintPosX + 130
                    mlbl(i).Text = .mstrName.Trim
                    mlbl(i).Location = New Point(.mintPosX, .mintPosY + 4)
                    mlbl(i).AutoSize = True
                    mlbl(i).Visible = .mintFlag <> 0
                    mtxtFrom(i).Visible = mblnFrom(i)
                    mtxtTo(i).Visible = mblnTo(i)
                    mbtnFree(i).Visible = mblnFree(i)
                    mbtnFree(i).Location = New Point(x, .mintPosY)
                    mtxtFrom(i).Location = New Point(x, .mintPosY)
                    mtxtFrom(i).Size = New Size(Math.Max(50, If(.mintNoteFlag = 2, 10, .mintNnsMaxByte) * 9 + 10), 24)
                    mtxtTo(i).Size = mtxtFrom(i).Size
                    mtxtFrom(i).TabIndex = .mintIndex * 2
                    mtxtTo(i).TabIndex = .mintIndex * 2 + 1
                    mbtnFree(i).TabIndex = .mintIndex * 2
                    mtxtFrom(i).TabStop = .mintTabStop = 1
                    mtxtTo(i).TabStop = .mintTabStop = 1
                    x = If(mblnFree(i), mbtnFree(i).Right, mtxtFrom(i).Right) + 8
                    mlblNmFrom(i).Location = New Point(x, .mintPosY + 4)
                    mlblNmFrom(i).Visible = .mintFlag <> 0 And mstrMaster(i) <> ""
                    If mblnTo(i) Then
                        If mstrMaster(i) <> "" Then x += 150
                        Controls.Add(New Label With {.Text = "～", .AutoSize = True, .Location = New Point(x, gudt項目Data(i).mintPosY + 4)})
                        mtxtTo(i).Location = New Point(x + 24, .mintPosY)
                        mlblNmTo(i).Location = New Point(mtxtTo(i).Right + 8, .mintPosY + 4)
                        mlblNmTo(i).Visible = mstrMaster(i) <> ""
                    End If
                End With
            Next
            subBox_Set(gbox_rbn_1, gudtラジオボックス項目Data(1), {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6}, Sub(j) RaiseEvent Frmプリント範囲_Rbn1Chg(j))
            subBox_Set(gbox_rbn_2, gudtラジオボックス項目Data(2), {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6}, Sub(j) RaiseEvent Frmプリント範囲_Rbn2Chg(j))
            subBox_Set(gbox_rbn_3, gudtラジオボックス項目Data(3), {rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6}, Sub(j) RaiseEvent Frmプリント範囲_Rbn3Chg(j))
            subBox_Set(gbox_chk_1, gudtチェックボックス項目Data(1), {New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox}, Sub(j) RaiseEvent Frmプリント範囲_Chk1Chg(j))
            subBox_Set(gbox_chk_2, gudtチェックボックス項目Data(2), {New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox}, Sub(j) RaiseEvent Frmプリント範囲_Chk2chg(j))
            subInit()
        End Sub

        Private Sub subBox_Set(ByVal gbox As GroupBox, ByVal udt As udtボックス項目Data, ByVal btn() As ButtonBase, ByVal evt As Action(Of Integer))
            gbox.Visible = udt.mintFlag = 1
            gbox.Text = udt.mstrGbxNm.Trim
            gbox.Location = New Point(udt.mintLocationX, udt.mintLocationY)
            gbox.Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight)
            For j As Integer = 1 To 6
                Dim intJ As Integer = j
                btn(j - 1).Visible = CBool(CallByName(udt, "mblnchkNm" & j & "Flag", CallType.Get))
                btn(j - 1).Text = CStr(CallByName(udt, "mstrchkNm" & j, CallType.Get))
                btn(j - 1).Location = New Point(CInt(CallByName(udt, "mintchkNm" & j & "_X", CallType.Get)), CInt(CallByName(udt, "mintchkNm" & j & "_Y", CallType.Get)))
                btn(j - 1).AutoSize = True
                CallByName(btn(j - 1), "Checked", CallType.Let, CallByName(udt, "mblnchkNm" & j & "_Chk", CallType.Get))
                Dim ctl As ButtonBase = btn(j - 1)
                If TypeOf ctl Is RadioButton Then
                    AddHandler DirectCast(ctl, RadioButton).CheckedChanged, Sub() If DirectCast(ctl, RadioButton).Checked Then evt(intJ)
                Else
                    AddHandler DirectCast(ctl, CheckBox).CheckedChanged, Sub() evt(intJ)
                End If
                gbox.Controls.Add(btn(j - 1))
            Next
        End Sub

        ''' <summary>Initial values; a single date starts at today's date, a date range is shown as 0000/00/00.</summary>
        Private Sub subInit()
            For i As Integer = 1 To 23
                With gudt項目Data(i)
                    If i = 16 Then
                        mtxtFrom(i).Text = .mstrInitFrom.Trim
                        mtxtTo(i).Text = .mstrInitTo
                    ElseIf .mintNoteFlag = 2 And .mintToTxtFlag = 0 Then
                        mtxtFrom(i).Text = Format(If(gobjCommDB Is Nothing, CInt(Format(Today, "yyyyMMdd")), gobjCommDB.mintSYSDATE), "0000/00/00")
                    ElseIf .mintNoteFlag = 2 Then
                        mtxtFrom(i).Text = Format(.mlngInitFrom, "0000/00/00")
                        mtxtTo(i).Text = Format(.mlngInitTo, "0000/00/00")
                    Else
                        mtxtFrom(i).Text = CStr(.mlngInitFrom)
                        mtxtTo(i).Text = CStr(.mlngInitTo)
                    End If
                    mtxtFrom(i).BackColor = SystemColors.Window
                    mtxtTo(i).BackColor = SystemColors.Window
                    If Not mblnFree(i) Then subName_Set(i)
                End With
            Next
            mblnERR_On = False
        End Sub

        ''' <summary>The master names of the codes entered (entries that show names).</summary>
        Private Sub subName_Set(ByVal i As Integer)
            If mstrMaster(i) = "" Or mcnnMate Is Nothing Then Exit Sub
            For Each pair As Control() In {New Control() {mtxtFrom(i), mlblNmFrom(i)}, New Control() {mtxtTo(i), mlblNmTo(i)}}
                pair(1).Text = If(IsNumeric(pair(0).Text), clsMaster.mclsMaster.fnc名称_Get(mcnnMate, mstrMaster(i),
                                  CInt(clsCommDB.mclsCommDB.mobjStart.Xml初期設定.Xml会社), CLng(pair(0).Text)), "")
            Next
        End Sub

        ''' <summary>Checks every shown entry after one is left; mblnERR_On tells whether any is in error.</summary>
        Private Sub subEntry_Leave(ByVal intItem As Integer)
            mblnERR_On = False
            For i As Integer = 1 To 23
                If mblnFrom(i) Then
                    Dim blnFrom As Boolean = fncEntry_Check(i, mtxtFrom(i))
                    Dim blnTo As Boolean = Not mblnTo(i) OrElse fncEntry_Check(i, mtxtTo(i))
                    If blnFrom And blnTo And mblnTo(i) And i <> 16 Then
                        blnTo = CLng(mtxtFrom(i).Text.Replace("/", "")) <= CLng(mtxtTo(i).Text.Replace("/", ""))
                        blnFrom = blnTo
                    ElseIf blnFrom And blnTo And mblnTo(i) Then
                        blnTo = String.CompareOrdinal(mtxtFrom(i).Text.Trim, mtxtTo(i).Text.Trim) <= 0
                        blnFrom = blnTo
                    End If
                    mtxtFrom(i).BackColor = If(blnFrom, SystemColors.Window, Color.Pink)
                    mtxtTo(i).BackColor = If(blnTo, SystemColors.Window, Color.Pink)
                    If Not (blnFrom And blnTo) Then mblnERR_On = True
                End If
            Next
            If mblnChk_Cancel = False Then subName_Set(intItem)
            RaiseEvent Frmプリント範囲_Lost(intItem)
        End Sub

        ''' <summary>A number (a date: yyyymmdd, 0 or 99999999, shown with slashes); the product code is text.</summary>
        Private Function fncEntry_Check(ByVal i As Integer, ByVal txt As Control) As Boolean
            Dim strValue As String = txt.Text.Replace("/", "").Trim
            If i = 16 Then Return True
            If strValue = "" OrElse Not strValue.All(AddressOf Char.IsDigit) Then Return False
            If gudt項目Data(i).mintNoteFlag = 2 Then
                Dim lngDate As Long = CLng(strValue)
                If lngDate <> 0 And lngDate <> 99999999 And Not IsDate(Format(lngDate, "0000/00/00")) Then Return False
                txt.Text = Format(lngDate, "0000/00/00")
            End If
            Return True
        End Function

        ''' <summary>Applies Fkey(1..24) to the key panel.</summary>
        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(CntFPClass.mcDispFix)
        End Sub

        Private Sub mFrmプリント範囲_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        ''' <summary>F1..F12, with Shift 13..24, go to the key panel, which raises cntFkey_Down for an enabled key.</summary>
        Private Sub mFrmプリント範囲_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                e.Handled = True
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            End If
        End Sub

        ''' <summary>F3 中止 restores the entries, Shift+F1 担当者 takes a staff number, other keys go to the program.</summary>
        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            Select Case e
                Case 3
                    mblnChk_Cancel = True
                    subInit()
                    RaiseEvent Frmプリント範囲_Disp_New_Go()
                Case 13
                    Dim strInput As String = InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000"))
                    If strInput <> "" AndAlso strInput.All(AddressOf Char.IsDigit) Then
                        glngIni担当者 = CLng(strInput)
                        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                        CntHP.mcntHP_Disp()
                    End If
                Case Else
                    RaiseEvent Frmプリント範囲_Out(e)
            End Select
        End Sub

        Private Sub sub自由選択(ByVal intItem As Integer)
            Dim frm As mFrm自由選択 = CType(CallByName(Me, "gFrm" & {"店舗", "部門", "仕入", "メーカー", "季節"}(Array.IndexOf(New Integer() {1, 6, 7, 8, 19}, intItem)) & "選択", CallType.Get), mFrm自由選択)
            frm.mcnnMate = mcnnMate
            frm.ShowDialog(Me)
            mlblNmFrom(intItem).Text = frm.mstr選択名称
        End Sub

        Public Sub Sub店舗自由選択()
            sub自由選択(1)
        End Sub

        Public Sub Sub部門自由選択()
            sub自由選択(6)
        End Sub

        Public Sub Subメーカー自由選択()
            sub自由選択(8)
        End Sub

        Public Sub Sub季節自由選択()
            sub自由選択(19)
        End Sub
    End Class

    ''' <summary>Free selection of a master's codes with check boxes.</summary>
    Public MustInherit Class mFrm自由選択
        Inherits Form

        Public mcnnMate As OracleConnection
        Public mstr選択名称 As String = ""
        Protected mlst As New CheckedListBox With {.CheckOnClick = True, .Location = New Point(10, 10), .Size = New Size(260, 300)}
        Protected mintCd() As Integer = {}
        Private ReadOnly mstrTable As String

        Protected Sub New(ByVal strTable As String, ByVal strTitle As String)
            mstrTable = strTable
            Text = strTitle
            ClientSize = New Size(560, 360)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            Dim btnOK As New Button With {.Text = "OK", .Location = New Point(380, 320), .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(465, 320), .DialogResult = DialogResult.Cancel}
            Dim btnAll As New Button With {.Text = "全選択", .Location = New Point(10, 320)}
            Dim btnNone As New Button With {.Text = "全解除", .Location = New Point(95, 320)}
            AddHandler btnAll.Click, Sub() subCheck_All(True)
            AddHandler btnNone.Click, Sub() subCheck_All(False)
            Controls.AddRange(New Control() {mlst, btnOK, btnCancel, btnAll, btnNone})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Private Sub subCheck_All(ByVal blnCheck As Boolean)
            For i As Integer = 0 To mlst.Items.Count - 1
                mlst.SetItemChecked(i, blnCheck)
            Next
        End Sub

        Protected Function fncList(ByVal strSQL As String) As DataTable
            Return clsCommDB.mclsCommDB.fncQuery(mcnnMate, strSQL, "k", CInt(clsCommDB.mclsCommDB.mobjStart.Xml初期設定.Xml会社))
        End Function

        ''' <summary>The list is read from the master the first time.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If mlst.Items.Count = 0 Then
                Dim dtb As DataTable = fncList("SELECT * FROM " & mstrTable & " WHERE kaisya = :k ORDER BY cd")
                ReDim mintCd(dtb.Rows.Count - 1)
                For i As Integer = 0 To dtb.Rows.Count - 1
                    mintCd(i) = CInt(dtb.Rows(i)("cd"))
                    mlst.Items.Add(Format(mintCd(i), "00000") & " " & CStr(dtb.Rows(i)("name")))
                Next
                subList_Load(dtb)
            End If
            MyBase.OnLoad(e)
        End Sub

        Protected Overridable Sub subList_Load(ByVal dtb As DataTable)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If DialogResult = DialogResult.OK Then
                Dim blnSel(mintCd.Length - 1) As Boolean
                Dim strNames As New List(Of String)
                For i As Integer = 0 To mintCd.Length - 1
                    blnSel(i) = mlst.GetItemChecked(i)
                    If blnSel(i) Then strNames.Add(CStr(mlst.Items(i)).Substring(6))
                Next
                mstr選択名称 = String.Join("、", strNames)
                subSET(blnSel)
            End If
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>Fills the count and mudt..._SET(i) (selected flag, code) that the program reads.</summary>
        Protected MustOverride Sub subSET(ByVal blnSel() As Boolean)
    End Class

    Public Structure udtTENPO_SET
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure udtGROUP_SET
        Public blnGSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure udtBUMON_SET
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure udtSEL_SET
        Public blnSEL As Boolean
        Public intCd As Integer
    End Structure

    ''' <summary>Stores, and store groups: ticking a group ticks its stores.</summary>
    Public Class mFrm店舗選択
        Inherits mFrm自由選択
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET = {}
        Public mudtGROUP_SET() As udtGROUP_SET = {}
        Private mlstGroup As New CheckedListBox With {.CheckOnClick = True, .Location = New Point(290, 10), .Size = New Size(260, 300)}
        Private mintGroupCd() As Integer = {}
        Private mintTenpoGroup() As Integer = {}

        Public Sub New()
            MyBase.New("tenpo", "店舗選択")
            Controls.Add(mlstGroup)
            AddHandler mlstGroup.ItemCheck, Sub(s As Object, e As ItemCheckEventArgs)
                                                For i As Integer = 0 To mintTenpoGroup.Length - 1
                                                    If mintTenpoGroup(i) = mintGroupCd(e.Index) Then mlst.SetItemChecked(i, e.NewValue = CheckState.Checked)
                                                Next
                                            End Sub
        End Sub

        Protected Overrides Sub subList_Load(ByVal dtb As DataTable)
            mintTenpoGroup = (From row As DataRow In dtb.Rows Select CInt(row("grp"))).ToArray
            Dim dtbGroup As DataTable = fncList("SELECT cd, name FROM tengrp WHERE kaisya = :k ORDER BY cd")
            mintGroupCd = (From row As DataRow In dtbGroup.Rows Select CInt(row("cd"))).ToArray
            For Each row As DataRow In dtbGroup.Rows
                mlstGroup.Items.Add(Format(row("cd"), "00000") & " " & CStr(row("name")))
            Next
        End Sub

        Protected Overrides Sub subSET(ByVal blnSel() As Boolean)
            mintTenpo_Max = blnSel.Length
            ReDim mudtTENPO_SET(blnSel.Length - 1)
            For i As Integer = 0 To blnSel.Length - 1
                mudtTENPO_SET(i).blnTSEL = blnSel(i)
                mudtTENPO_SET(i).intCd = mintCd(i)
            Next
            ReDim mudtGROUP_SET(mintGroupCd.Length - 1)
            For i As Integer = 0 To mintGroupCd.Length - 1
                mudtGROUP_SET(i).blnGSEL = mlstGroup.GetItemChecked(i)
                mudtGROUP_SET(i).intCd = mintGroupCd(i)
            Next
        End Sub
    End Class

    Public Class mFrm部門選択
        Inherits mFrm自由選択
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As udtBUMON_SET = {}

        Public Sub New()
            MyBase.New("bumon", "部門選択")
        End Sub

        Protected Overrides Sub subSET(ByVal blnSel() As Boolean)
            mintBumon_Max = blnSel.Length
            ReDim mudtBUMON_SET(blnSel.Length - 1)
            For i As Integer = 0 To blnSel.Length - 1
                mudtBUMON_SET(i).blnBSEL = blnSel(i)
                mudtBUMON_SET(i).intCd = mintCd(i)
            Next
        End Sub
    End Class

    ''' <summary>Suppliers, makers and seasons keep their choices alike (blnSEL, intCd).</summary>
    Public MustInherit Class mFrm選択
        Inherits mFrm自由選択
        Protected mudtSET() As udtSEL_SET = {}

        Protected Sub New(ByVal strTable As String, ByVal strTitle As String)
            MyBase.New(strTable, strTitle)
        End Sub

        Protected Overrides Sub subSET(ByVal blnSel() As Boolean)
            ReDim mudtSET(blnSel.Length - 1)
            For i As Integer = 0 To blnSel.Length - 1
                mudtSET(i).blnSEL = blnSel(i)
                mudtSET(i).intCd = mintCd(i)
            Next
        End Sub
    End Class

    Public Class mFrm仕入選択
        Inherits mFrm選択
        Public Sub New()
            MyBase.New("siire", "仕入先選択")
        End Sub
        Public ReadOnly Property mintSiire_Max As Integer
            Get
                Return mudtSET.Length
            End Get
        End Property
        Public ReadOnly Property mudtSiire_SET As udtSEL_SET()
            Get
                Return mudtSET
            End Get
        End Property
    End Class

    Public Class mFrmメーカー選択
        Inherits mFrm選択
        Public Sub New()
            MyBase.New("maker", "メーカー選択")
        End Sub
        Public ReadOnly Property mintmaker_Max As Integer
            Get
                Return mudtSET.Length
            End Get
        End Property
        Public ReadOnly Property mudtmaker_SET As udtSEL_SET()
            Get
                Return mudtSET
            End Get
        End Property
    End Class

    Public Class mFrm季節選択
        Inherits mFrm選択
        Public Sub New()
            MyBase.New("kiset", "季節選択")
        End Sub
        Public ReadOnly Property mintKisetu_Max As Integer
            Get
                Return mudtSET.Length
            End Get
        End Property
        Public ReadOnly Property mudtKISETU_SET As udtSEL_SET()
            Get
                Return mudtSET
            End Get
        End Property
    End Class

End Namespace
