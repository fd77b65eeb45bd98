Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts SK5101 once as a user does (mFrmSK5101 on its own STA thread, the settings under INI, the
''' stand-in database), ticks every store in the store selection it opens, and lets tests act on its
''' UI thread. Message boxes met on the way are closed and their texts kept in Messages; other dialogs
''' go to the answer a test gives (or are cancelled).
''' </summary>
Public Module AppDriver

    Public Main As mFrmSK5101
    ''' <summary>The radio choices, base date and rank as the screen first showed them.</summary>
    Public StartEntries As String
    Public Messages As New List(Of String)
    ''' <summary>What Run does with a dialog when the test gives no answer of its own; Nothing cancels it.</summary>
    Public Answer As Action(Of Form)

    Public Sub Start()
        If Main IsNot Nothing Then Exit Sub
        Dim th As New Thread(AddressOf ModSK5101_Main.Main)
        th.SetApartmentState(ApartmentState.STA)
        th.IsBackground = True
        th.Start()
        Dim dlg As Form = WaitForm(Function(f) TypeOf f Is Frmプリント範囲.mFrm店舗選択)
        Main = OpenForms().OfType(Of mFrmSK5101).First
        dlg.Invoke(Sub() Tick(dlg, True))
        WaitFor(Function() gFrmプリント範囲.Visible AndAlso Not gFrm_Open(GetType(Frmプリント範囲.mFrm店舗選択)))
        With gFrmプリント範囲
            StartEntries = String.Join(" ", .rbn1_1.Checked, .rbn2_1.Checked, .rbn3_2.Checked, .txt日付From.Text, .txtレポートFrom.Text)
        End With
        Run(AddressOf gFrmプリント範囲.Sub部門自由選択, Sub(f) Tick(f, True))
    End Sub

    ''' <summary>Enters the base date, the three radio choices and the rank, then gathers as the output keys do.</summary>
    Public Function Gather(ByVal strDate As String, ByVal intRbn1 As Integer, ByVal intRbn2 As Integer, ByVal intRbn3 As Integer, ByVal strRank As String) As Boolean
        Run(Sub()
                gFrmプリント範囲.txt日付From.Text = strDate
                gFrmプリント範囲.txtレポートFrom.Text = strRank
                For Each strName As String In {"rbn1_" & intRbn1, "rbn2_" & intRbn2, "rbn3_" & intRbn3}
                    CallByName(gFrmプリント範囲, strName, CallType.Get).Checked = True
                Next
            End Sub)
        Return CBool(Invoke("Fncデータ取得実行"))
    End Function

    Private Function gFrm_Open(ByVal t As Type) As Boolean
        Return OpenForms().Any(Function(f) t.IsInstanceOfType(f) AndAlso f.Visible)
    End Function

    Public Function OpenForms() As List(Of Form)
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).ToList
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    Public Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim t As DateTime = Now.AddSeconds(30)
        Do Until cond()
            If Now > t Then Throw New TimeoutException
            Thread.Sleep(50)
        Loop
    End Sub

    Public Function WaitForm(ByVal cond As Func(Of Form, Boolean)) As Form
        Dim frm As Form = Nothing
        WaitFor(Function()
                    frm = OpenForms().FirstOrDefault(Function(f) f.Visible AndAlso cond(f))
                    Return frm IsNot Nothing
                End Function)
        Return frm
    End Function

    ''' <summary>Ticks (or clears) every entry of a selection dialog's lists and closes it with OK.</summary>
    Public Sub Tick(ByVal dlg As Form, ByVal blnCheck As Boolean, Optional ByVal intList As Integer = 0)
        Dim lst As CheckedListBox = dlg.Controls.OfType(Of CheckedListBox).ElementAt(intList)
        For i As Integer = 0 To lst.Items.Count - 1
            lst.SetItemChecked(i, blnCheck)
        Next
        dlg.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Runs act on the UI thread; message boxes are closed and kept, other dialogs go to answer.</summary>
    Public Sub Run(ByVal act As Action, Optional ByVal answer As Action(Of Form) = Nothing)
        Dim frm As Form = gFrmプリント範囲
        Dim ar As IAsyncResult = frm.BeginInvoke(act)
        answer = If(answer, AppDriver.Answer)
        Dim done As New HashSet(Of Form)
        Do Until ar.IsCompleted
            For Each f As Form In OpenForms()
                If f Is frm Or f Is Main Or Not f.Visible Or done.Contains(f) Then Continue For
                done.Add(f)
                Dim text As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                If text IsNot Nothing Then
                    Messages.Add(CStr(text.GetValue(f)))
                    f.BeginInvoke(New Action(AddressOf f.Close))
                ElseIf answer IsNot Nothing Then
                    f.BeginInvoke(Sub() answer(f))
                Else
                    f.BeginInvoke(Sub() f.DialogResult = DialogResult.Cancel)
                End If
            Next
            Thread.Sleep(50)
        Loop
        frm.EndInvoke(ar)
    End Sub

    ''' <summary>Calls one of mFrmSK5101's own (private) procedures on the UI thread.</summary>
    Public Function Invoke(ByVal strName As String, ParamArray args() As Object) As Object
        Dim result As Object = Nothing
        Run(Sub() result = CallOn(Main, strName, args))
        Return result
    End Function

    ''' <summary>Calls a (private) procedure of an object on the calling thread.</summary>
    Public Function CallOn(ByVal objTarget As Object, ByVal strName As String, ParamArray args() As Object) As Object
        Return objTarget.GetType.GetMethod(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(objTarget, args)
    End Function

    Public Sub SetField(ByVal objTarget As Object, ByVal strName As String, ByVal value As Object)
        objTarget.GetType.GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(objTarget, value)
    End Sub

End Module
