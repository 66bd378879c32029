Imports System.ComponentModel
Imports System.Configuration.Install
Imports SeriousBit.Licensing
Namespace RegistrationForm
<RunInstaller(True)> Public Class InstallerClass
    Inherits Installer

    Private components As System.ComponentModel.Container = Nothing

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub _
        InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    'Windows Installer calls the OnBeforeInstall method before executing
    'any of the installation procedures. Here the registration form is
    'shown; if the user cancels it, the Rollback method is called.
    Protected Overrides Sub OnBeforeInstall(ByVal savedState As _
    System.Collections.IDictionary)

        ' The base call comes first so the installer's BeforeInstall handlers still run.
        MyBase.OnBeforeInstall(savedState)

        'licensing key
        Dim publicKey As String = "PUBLIC-KEY-PLACEHOLDER"

        'product name registered with the licensing service
        Dim ProductName As String = "Jordan Sample"

        ' The key given to the constructor is replaced by the PublicKey assignment below before
        ' the form uses the manager.
        Dim manager As SeriousBit.Licensing.SerialsManager = New SeriousBit.Licensing.SerialsManager(ProductName,  _
         publicKey)

        'key used to validate serial numbers
        manager.PublicKey = "VALIDATION-KEY-PLACEHOLDER"

        Dim frmKeyKeeper As frmRegistrationForm = New frmRegistrationForm(manager)
        frmKeyKeeper.BringToFront()
        frmKeyKeeper.TopMost = True
        ' ShowDialog blocks the installation until the registration form closes.
        frmKeyKeeper.ShowDialog()

        Try
            ' The form reports its result through the hidden label. Only the exact text "Cancel"
            ' rolls back, and any other text lets installation continue.
            Dim strVar As String = frmKeyKeeper.lblMsgHidn.Text
            If strVar.Equals("Cancel") Then
                Rollback(savedState)
            End If

        Catch ex As System.Configuration.Install.InstallException


            Rollback(savedState)
        Catch ex As Exception


            Rollback(savedState)
        End Try
    End Sub


End Class
End Namespace
