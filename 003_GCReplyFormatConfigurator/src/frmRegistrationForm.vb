' Collects a name and key, checks the key with the serials manager given to the constructor, and
' closes with DialogResult.OK when the key is valid. The hidden label lblMsgHidn carries the
' outcome to the closing handler: "Ok" lets the form close without asking, while any other value
' makes the user confirm quitting.
Imports SeriousBit.Licensing
Public Class frmRegistrationForm


    ''' <summary>
    ''' Only the parameterised constructor sets this validator.
    ''' </summary>
    Private ReadOnly manager As SerialsManager
    Public Sub New(ByVal manager As SerialsManager)
        InitializeComponent()
        Me.manager = manager
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Opens at normal size, on top, with the cursor in the name box.
    ''' </summary>
    Private Sub frmRegistrationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = Windows.Forms.FormWindowState.Normal
        Me.BringToFront()
        Me.TopMost = True
        Me.Show()
        Me.Activate()
        Me.txtName.Focus()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs on every close, including the ones from btnCancel and a successful registration.
    ''' </summary>
    Private Sub frmRegistrationForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If Me.lblMsgHidn.Text = "Ok" Then
        Else
            Dim result As DialogResult = MessageBox.Show("Are you sure do you want to Quit?", "Quit?", _
             MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If (result = DialogResult.Yes) Then
                Me.lblMsgHidn.Text = "Cancel"
            Else
                ' Answering No keeps the form open.
                e.Cancel = True
            End If
        End If
    End Sub


    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click

        Try
            ' Both fields must be non-empty, but only the key is validated.
            If Me.txtName.Text <> "" And txtKey.Text <> "" Then
                If (manager.IsValid(txtKey.Text)) Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    ' Set before Close so the closing handler skips the quit prompt.
                    Me.lblMsgHidn.Text = "Ok"
                    MsgBox("Thank you for purchasing GC - Reply Format Configurator.", MsgBoxStyle.Information, "Registration Successful")
                    Me.Close()
                Else
                    MessageBox.Show("Key is invalid, please try again", "Registration")
                End If
            Else
                MessageBox.Show("Enter the Mandatory Fields.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' Any exception is shown, and the form stays open.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub


End Class
