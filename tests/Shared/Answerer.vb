Option Strict Off

''' <summary>
''' Answers what a job opens: a WinForms timer on the job's own thread closes every message box
''' (Mono's MessageBoxForm, keeping its text) and acts once on each awaited form, posting the action so
''' that nested dialogs keep being answered. Where Others is set, each other form is handed to it once.
''' </summary>
Public Class Answerer
    Private ReadOnly mTimer As New Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly mActions As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The forms acted on or handed to Others, in order.</summary>
    Public ReadOnly Shown As New List(Of Type)
    Public Others As Action(Of Form)

    Public Sub OnForm(Of T As Form)(act As Action(Of T))
        mActions(GetType(T)) = Sub(f) act(DirectCast(f, T))
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse mSeen.Contains(f) Then Continue For
            Dim act As Action(Of Form) = Nothing
            If f.GetType().FullName = "System.Windows.Forms.MessageBox+MessageBoxForm" Then
                mSeen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = DialogResult.OK
            ElseIf mActions.TryGetValue(f.GetType(), act) OrElse Others IsNot Nothing Then
                mSeen.Add(f)
                Shown.Add(f.GetType())
                If act Is Nothing Then
                    Others(f)
                Else
                    mActions.Remove(f.GetType())
                    f.BeginInvoke(New MethodInvoker(Sub() act(f)))
                End If
            End If
        Next
    End Sub

    ''' <summary>Runs a job on a thread of its own with an answerer; returns the message boxes' texts.</summary>
    Public Shared Function Run(setup As Action(Of Answerer), job As Action) As List(Of String)
        Dim err As Exception = Nothing
        Dim a As Answerer = Nothing
        Dim t As New Threading.Thread(Sub()
                                          a = New Answerer
                                          AddHandler a.mTimer.Tick, AddressOf a.OnTick
                                          a.mTimer.Start()
                                          Try
                                              setup(a)
                                              job()
                                          Catch ex As Exception
                                              err = ex
                                          Finally
                                              a.mTimer.Stop()
                                          End Try
                                      End Sub)
        t.IsBackground = True
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromSeconds(90)) Then Throw New TimeoutException("job did not end; messages: " & String.Join(" | ", a.Messages))
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
        Return a.Messages
    End Function

    ''' <summary>Runs a job that awaits no form.</summary>
    Public Shared Function Run(job As Action) As List(Of String)
        Return Run(Sub(a)
                   End Sub, job)
    End Function
End Class
