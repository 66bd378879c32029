''' <summary>
''' Edits the plugin's stored account and sending preferences. Load reads them through MGPreferences
''' into the controls; OK copies the controls onto a freshly read MGPreferences and decides from a
''' login check whether to write them. Cancel closes without writing. Both login checks call
''' Common.MGTestLogin and compare element (1, 2) of the returned array with fixed status strings.
''' Holding Alt, or Alt with Control, while the form loads makes it taller to show extra options.
''' </summary>
Public Class MGPreferencesDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Tests the typed credentials without saving anything; any status other than the two known
    ''' strings is reported as a connection problem.
    ''' </summary>
    Private Sub TestLoginButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestLoginButton.Click
        Common.WaitCursor()

        Dim mgLogin As String = FieldMGLogin.Text
        Dim mgPassword As String = FieldMGPassword.Text
        Dim mgInfoArr As Array = Common.MGTestLogin(mgLogin, mgPassword)

        Common.DefaultCursor()

        If mgInfoArr(1, 2) = "Login successful" Then

            Common.MGMessageBox("Login to SalesGenius was successful.", "OK", "Info", "SalesGenius")

        Else

            If mgInfoArr(1, 2) = "Invalid login account or password" Then

                Common.MGMessageBox("Cannot login to SalesGenius using that e-mail and password.  Change your account information and try again.", "OK", "Info", "SalesGenius")

            Else

                Common.MGMessageBox("Could not contact the SalesGenius website.  Please check your internet connection and try again.", "OK", "Info", "SalesGenius")

            End If

        End If

        Common.DefaultCursor()
    End Sub

    Private Sub OKButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton2.Click
        Common.WaitCursor()

        Dim mgPreference As New MGPreferences
        ' Reading first loads the saved values, including MGHaveEverLoggedIn, so fields this form
        ' does not set start from what was stored.
        mgPreference.ReadPreferences()

        Dim mgShouldWritePreferences As Boolean = False
        Dim mgShouldCloseForm As Boolean = False
        Dim mgLogin As String = FieldMGLogin.Text
        Dim mgPassword As String = FieldMGPassword.Text
        'write these back out to registry
        mgPreference.MGLogin = mgLogin
        mgPreference.MGPassword = mgPassword
        ' The pair of radio buttons is kept as one Boolean; Load restores it by checking one
        ' button and clearing the other.
        If SendViaMGServer.Checked() Then
            mgPreference.MGSendViaMGSMTP = True
        Else
            mgPreference.MGSendViaMGSMTP = False
        End If
        ' The checkbox value is saved even when it is hidden, which is the case unless Alt and
        ' Control were held at load.
        mgPreference.MGLeaveInDrafts = LeaveInDraftsCheckBox.Checked

        'If we can, login to MG
        Dim mgInfoArr As Array = Common.MGTestLogin(mgPreference.MGLogin, mgPreference.MGPassword)

        Common.DefaultCursor()

        ' There are three outcomes. On success, MGHaveEverLoggedIn is set, the preferences are
        ' written and the form closes. On invalid credentials nothing is written and the form
        ' stays open for correction. Any other status still writes and closes, but leaves
        ' MGHaveEverLoggedIn unchanged.
        If mgInfoArr(1, 2) = "Login successful" Then
            'write our MG preferences
            mgPreference.MGHaveEverLoggedIn = True
            mgShouldWritePreferences = True
            mgShouldCloseForm = True
        Else

            If mgInfoArr(1, 2) = "Invalid login account or password" Then

                Common.MGMessageBox("You have entered an invalid SalesGenius e-mail or password.  Please check your account information and try again.", "OK", "Info", "SalesGenius")

            Else
                Common.MGMessageBox("Could not contact the SalesGenius website.  Please check your internet connection and try again.", "OK", "Info", "SalesGenius")
                mgShouldWritePreferences = True
                mgShouldCloseForm = True
            End If

        End If

        If mgShouldWritePreferences Then mgPreference.WritePreferences()
        mgPreference = Nothing

        ' Closing comes after the write, so a closed form always means its values were saved.
        If mgShouldCloseForm Then Me.Close()

        Common.DefaultCursor()
    End Sub

    Private Sub CancelButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton2.Click
        'do NOT write current preferences to registry
        Me.Close()
    End Sub

    Private Sub MGPreferencesDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Common.WaitCursor()

        'read in our current settings
        Dim mgPreference As New MGPreferences
        mgPreference.ReadPreferences()

        FieldMGLogin.Text = mgPreference.MGLogin
        FieldMGPassword.Text = mgPreference.MGPassword
        If (mgPreference.MGSendViaMGSMTP) Then
            SendViaMGServer.Checked = True
            SendViaOutlookServer.Checked = False
        Else
            SendViaMGServer.Checked = False
            SendViaOutlookServer.Checked = True
        End If
        LeaveInDraftsCheckBox.Checked = mgPreference.MGLeaveInDrafts

        ' Before a first successful login the label gets two link spans. Links.Add(0, 4) covers
        ' "help" at characters 0 to 3, and Links.Add(7, 11) covers the 11 characters of "try it
        ' free" starting at index 7.
        If mgPreference.MGHaveEverLoggedIn Then
            LinkLabel1.Text = "help & expert tips"
            LinkLabel1.LinkBehavior = LinkBehavior.AlwaysUnderline
        Else
            LinkLabel1.Text = "help | try it free"
            LinkLabel1.LinkBehavior = LinkBehavior.AlwaysUnderline
            LinkLabel1.Links.Add(0, 4)
            LinkLabel1.Links.Add(7, 11)
        End If

        mgPreference = Nothing
        'get the version number from the manifest
        Dim mgVersion As String = Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(4)
        FieldMGVersionInfo.Text = "version " + mgVersion

        'display the advanced buttons if ALT key is held down at form load
        If Control.ModifierKeys = Keys.Alt Or Control.ModifierKeys = (Keys.Alt Or Keys.Control) Then
            'show large preferences dialog with advanced server and debug options
            Me.Size = New Size(335, 514)
            If Control.ModifierKeys = (Keys.Alt Or Keys.Control) Then
                ServerPrefsButton.Visible = True
                LeaveInDraftsCheckBox.Visible = True
            Else
                ServerPrefsButton.Visible = False
                LeaveInDraftsCheckBox.Visible = False
            End If
        Else
            'show regular preferences dialog
            Me.Size = New Size(335, 426)
        End If

        ' Clears any selection so the loaded login text is not shown highlighted.
        FieldMGLogin.SelectionStart = 0
        FieldMGLogin.SelectionLength = 0

        Common.DefaultCursor()

    End Sub

    ''' <summary>
    ''' A form shown with ShowDialog is not disposed when it closes, so it is disposed explicitly
    ''' here.
    ''' </summary>
    Private Sub ServerPrefsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerPrefsButton.Click
        Dim myForm As New MGDebugPrefsDialog
        myForm.ShowDialog()
        myForm.Dispose()
        myForm = Nothing
    End Sub

    Private Sub SendDebugButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendDebugButton.Click
        Common.WaitCursor()
        SendDebugFile()
        Common.DefaultCursor()
    End Sub

    ''' <summary>
    ''' Sends using the credentials currently typed in the fields, which may differ from the saved
    ''' ones.
    ''' </summary>
    Private Sub SendDebugFile()

        Dim mgLogin As String = FieldMGLogin.Text
        Dim mgPassword As String = FieldMGPassword.Text
        Dim mgResult As Boolean

        Common.WaitCursor()

        'call function to do the actual work
        mgResult = Common.SendDebugFileToMG(mgLogin, mgPassword)

        Common.DefaultCursor()

        'let user know success or failure
        If mgResult Then
            Common.MGMessageBox("Your debug file was successfully sent to SalesGenius.", "OK", "Info", "SalesGenius")
        Else
            Common.MGMessageBox("There was a problem sending your debug file to SalesGenius.", "OK", "Info", "SalesGenius")
        End If

    End Sub

    ''' <summary>
    ''' A start position below 1 means a link beginning at index 0, the "help" span, and opens the
    ''' help page. The span at index 7 opens the trial page in a browser.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If e.Link.Start < 1 Then
            Common.OpenOutlookHelpPage("Outlook.Plugin.Help")
        Else
            Common.OpenBrowser("http://www.vendor.example/trial.html?mgFrom=outlook", True)
        End If
    End Sub
End Class
