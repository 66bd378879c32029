' Dialog whose button asks the caller object to cancel its process.
Imports Microsoft.Office
Imports System.Windows.Forms
Public Class MGProgressDialog
    Dim caller As Object

    Public Sub SetCaller(ByVal p)
        Me.caller = p
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Late-bound call, so SetCaller must run before any click.
        Me.caller.CancelProcess()
    End Sub

End Class
