<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal dialogs that the code under test shows, as a user would: while it lives, a
''' WinForms timer on the test's thread finds each open dialog, notes what it showed and closes it
''' with its own buttons (or the given answer).
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Friend ReadOnly Shown As New List(Of Dictionary(Of String, String))
    Private ReadOnly answer As Action(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 100}

    Friend Sub New(Optional ByVal answer As Action(Of Form) = Nothing)
        Me.answer = answer
        timer.Start()
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If Not open.Modal Then Continue For
            Dim seen As New Dictionary(Of String, String) From {{"Form", open.GetType().Name}, {"Caption", open.Text}}
            For Each child As Control In open.Controls
                seen(child.Name) = child.Text
            Next
            ' Mono's message box draws its text itself and keeps it in this field.
            Dim message = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If message IsNot Nothing Then seen("Message") = CStr(message.GetValue(open))
            Shown.Add(seen)
            If answer IsNot Nothing Then
                answer(open)
            ElseIf open.AcceptButton IsNot Nothing Then
                open.AcceptButton.PerformClick()
            Else
                open.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

Friend Module Loading
    ''' <summary>Creates the control and loads it as a host does, closing the demo screen.</summary>
    Friend Function LoadedControl() As RCK02
        Dim control As New RCK02
        Using New DialogAnswerer()
            control.Load_RCKProperty()
        End Using
        Return control
    End Function
End Module
