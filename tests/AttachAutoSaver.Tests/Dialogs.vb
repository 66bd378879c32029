Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs that a test's action opens on the test's own thread: each message
''' box is read and answered, each other modal form is handed once to the test.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Private ReadOnly onForm As Action(Of Form)
    Private ReadOnly seen As New List(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal onForm As Action(Of Form) = Nothing)
        Me.onForm = onForm
        timer.Start()
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                If Not seen.Contains(f) Then Messages.Add(CStr(text.GetValue(f)))
                seen.Add(f)
                f.DialogResult = Answer
            ElseIf f.Modal AndAlso onForm IsNot Nothing AndAlso Not seen.Contains(f) Then
                seen.Add(f)
                ' Run outside this tick, so that the timer goes on answering the message boxes
                ' that the test's own steps open.
                Dim form As Form = f
                f.BeginInvoke(New Action(Sub() onForm(form)))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
