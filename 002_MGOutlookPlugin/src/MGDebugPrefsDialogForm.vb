' Shows the stored debug server choice and account from MGPreferences in three radio buttons and a
' text box, and saves edits back when ButtonDebug2 is clicked. ButtonDebug1 closes without saving.
' Each handler builds its own MGPreferences and calls ReadPreferences before reading or changing
' it.
Imports MGUtilities
Partial Public Class MGDebugPrefsDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub MGDebugPrefsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'copy variables from MGPreferences to here

        Dim aMGPreferences As MGPreferences = New MGPreferences
        Call aMGPreferences.ReadPreferences()
        ' The app server flag wins over the staging flag. When neither is set, RadioButton2 is
        ' checked even if the dev flag is also false.
        If (aMGPreferences.MGDebugUseAppServer) Then
            RadioButton1.Checked = True
            RadioButton3.Checked = False
            RadioButton2.Checked = False
        ElseIf (aMGPreferences.MGDebugUseStagingServer) Then
            RadioButton1.Checked = False
            RadioButton3.Checked = True
            RadioButton2.Checked = False
        Else
            RadioButton1.Checked = False
            RadioButton3.Checked = False
            RadioButton2.Checked = True
        End If
        TextBox1.Text = aMGPreferences.MGDebugPhpServerAccount
        aMGPreferences = Nothing
    End Sub

    ''' <summary>
    ''' Closes without writing, so any edits are discarded.
    ''' </summary>
    Private Sub ButtonDebug1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDebug1.Click
        Me.Close()
    End Sub

    Private Sub ButtonDebug2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDebug2.Click
        'write variables from here into MGPreferences

        Dim aUseAppServer As Boolean = RadioButton1.Checked
        Dim aUseStagingServer As Boolean = RadioButton3.Checked
        Dim aUseDevServer As Boolean = RadioButton2.Checked
        ' Surrounding spaces are trimmed before the account is stored.
        Dim aPhpServerAccount As String = TextBox1.Text.Trim

        Dim aMGPreferences As MGPreferences = New MGPreferences
        ' The prior read means only the four fields set below are changed before WritePreferences
        ' runs.
        Call aMGPreferences.ReadPreferences()

        aMGPreferences.MGDebugUseAppServer = aUseAppServer
        aMGPreferences.MGDebugUseStagingServer = aUseStagingServer
        aMGPreferences.MGDebugUseDevServer = aUseDevServer
        aMGPreferences.MGDebugPhpServerAccount = aPhpServerAccount
        aMGPreferences.WritePreferences()
        aMGPreferences = Nothing

        'close this form
        Me.Close()
    End Sub
End Class
