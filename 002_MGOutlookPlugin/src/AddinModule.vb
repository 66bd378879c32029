Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic

Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Security.AccessControl
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports System.Threading

''' <summary>
''' Hooks a COM add-in into Outlook. The designer code builds two temporary command bars: one for
''' message inspector windows with two send buttons, and one for the explorer with preferences,
''' login and help buttons. It also sets the registration details on the base module. At startup the
''' module passes the host application to a shared helper and creates a MAPI helper COM object,
''' logging to the debug file if that fails. At shutdown it cleans that object up and releases it,
''' while button clicks route to shared helpers and the base OnError event becomes a debug-file
''' entry marked handled.
''' </summary>
<GuidAttribute("135B0142-7C3C-4169-BE1A-4ED3BC179ABC"), ProgIdAttribute("MGOutlookPlugin.AddinModule"), RunInstaller(True)> _
Public Class AddinModule
    Inherits ObroVik.MSO.OBDELIXAddinModule

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer
        InitializeComponent()
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ObdelixOlInspectorCommandBar1 As ObroVik.MSO.OBDELIXOlInspectorCommandBar
    Friend WithEvents ObdelixOlExplorerCommandBar1 As ObroVik.MSO.OBDELIXOlExplorerCommandBar
    Friend WithEvents ObdelixExplorerButton1 As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents ObdelixExplorerButton3 As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents ObdelixExplorerButton2 As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents ObdelixInspectorButton2 As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents ObdelixInspectorButton1 As ObroVik.MSO.OBDELIXCommandBarButton

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddinModule))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ObdelixOlInspectorCommandBar1 = New ObroVik.MSO.OBDELIXOlInspectorCommandBar(Me.components)
        Me.ObdelixInspectorButton1 = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.ObdelixInspectorButton2 = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.ObdelixOlExplorerCommandBar1 = New ObroVik.MSO.OBDELIXOlExplorerCommandBar(Me.components)
        Me.ObdelixExplorerButton1 = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.ObdelixExplorerButton2 = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.ObdelixExplorerButton3 = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ObdelixOlInspectorCommandBar1
        '
        Me.ObdelixOlInspectorCommandBar1.CommandBarName = "SalesGenius"
        Me.ObdelixOlInspectorCommandBar1.CommandBarTag = "78beeaaa-c873-48a9-83a2-b94b9c483e86"
        Me.ObdelixOlInspectorCommandBar1.Controls.Add(Me.ObdelixInspectorButton1)
        Me.ObdelixOlInspectorCommandBar1.Controls.Add(Me.ObdelixInspectorButton2)
        Me.ObdelixOlInspectorCommandBar1.Position = ObroVik.MSO.OBDELIXMsoBarPosition.msoBarTop
        Me.ObdelixOlInspectorCommandBar1.Temporary = True
        Me.ObdelixOlInspectorCommandBar1.UpdateCounter = 17
        '
        'ObdelixInspectorButton1
        '
        Me.ObdelixInspectorButton1.BeginGroup = True
        Me.ObdelixInspectorButton1.Caption = "Send With SalesGenius"
        Me.ObdelixInspectorButton1.ControlTag = "f001fe64-759f-404c-8cca-bbd7555f82a2"
        Me.ObdelixInspectorButton1.DescriptionText = "Send With SalesGenius"
        Me.ObdelixInspectorButton1.Image = 4
        Me.ObdelixInspectorButton1.ImageList = Me.ImageList1
        Me.ObdelixInspectorButton1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObdelixInspectorButton1.Style = ObroVik.MSO.OBDELIXMsoButtonStyle.msoButtonIconandCaption
        Me.ObdelixInspectorButton1.Temporary = True
        Me.ObdelixInspectorButton1.TooltipText = "Send this e-mail via SalesGenius"
        Me.ObdelixInspectorButton1.UpdateCounter = 22
        '
        'ObdelixInspectorButton2
        '
        Me.ObdelixInspectorButton2.BeginGroup = True
        Me.ObdelixInspectorButton2.Caption = "Send A SalesGenius Test E-mail"
        Me.ObdelixInspectorButton2.ControlTag = "f16ef8ae-4d93-46ec-b79e-990096bd3ef3"
        Me.ObdelixInspectorButton2.Image = 0
        Me.ObdelixInspectorButton2.ImageList = Me.ImageList1
        Me.ObdelixInspectorButton2.ImageTransparentColor = System.Drawing.Color.White
        Me.ObdelixInspectorButton2.Temporary = True
        Me.ObdelixInspectorButton2.TooltipText = "Want to see what this e-mail will look like to your clients?  Send a test email t" & _
            "o yourself first."
        Me.ObdelixInspectorButton2.UpdateCounter = 18
        '
        'ObdelixOlExplorerCommandBar1
        '
        Me.ObdelixOlExplorerCommandBar1.CommandBarName = "SalesGenius2"
        Me.ObdelixOlExplorerCommandBar1.CommandBarTag = "d22a0c99-33c4-44ab-b964-83f5c70844ee"
        Me.ObdelixOlExplorerCommandBar1.Controls.Add(Me.ObdelixExplorerButton1)
        Me.ObdelixOlExplorerCommandBar1.Controls.Add(Me.ObdelixExplorerButton2)
        Me.ObdelixOlExplorerCommandBar1.Controls.Add(Me.ObdelixExplorerButton3)
        Me.ObdelixOlExplorerCommandBar1.Position = ObroVik.MSO.OBDELIXMsoBarPosition.msoBarTop
        Me.ObdelixOlExplorerCommandBar1.Temporary = True
        Me.ObdelixOlExplorerCommandBar1.UpdateCounter = 21
        '
        'ObdelixExplorerButton1
        '
        Me.ObdelixExplorerButton1.BeginGroup = True
        Me.ObdelixExplorerButton1.Caption = "SalesGenius Preferences"
        Me.ObdelixExplorerButton1.ControlTag = "2a7ec585-8636-4fce-8611-876e744d68a0"
        Me.ObdelixExplorerButton1.Image = 4
        Me.ObdelixExplorerButton1.ImageList = Me.ImageList1
        Me.ObdelixExplorerButton1.ImageTransparentColor = System.Drawing.Color.White
        Me.ObdelixExplorerButton1.Style = ObroVik.MSO.OBDELIXMsoButtonStyle.msoButtonIconandCaption
        Me.ObdelixExplorerButton1.Temporary = True
        Me.ObdelixExplorerButton1.TooltipText = "Open the SalesGenius plug-in preferences panel"
        Me.ObdelixExplorerButton1.UpdateCounter = 17
        '
        'ObdelixExplorerButton2
        '
        Me.ObdelixExplorerButton2.BeginGroup = True
        Me.ObdelixExplorerButton2.Caption = "Login to SalesGenius"
        Me.ObdelixExplorerButton2.ControlTag = "b951defd-1deb-4fad-97fb-30a0d10126c4"
        Me.ObdelixExplorerButton2.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObdelixExplorerButton2.Temporary = True
        Me.ObdelixExplorerButton2.TooltipText = "Login to the SalesGenius web site"
        Me.ObdelixExplorerButton2.UpdateCounter = 7
        '
        'ObdelixExplorerButton3
        '
        Me.ObdelixExplorerButton3.BeginGroup = True
        Me.ObdelixExplorerButton3.Caption = "SalesGenius Plug-in Help"
        Me.ObdelixExplorerButton3.ControlTag = "94d53c4c-3f4a-4a6a-968d-9671a0997df4"
        Me.ObdelixExplorerButton3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObdelixExplorerButton3.Temporary = True
        Me.ObdelixExplorerButton3.TooltipText = "Get help on the SalesGenius Outlook plug-in"
        Me.ObdelixExplorerButton3.UpdateCounter = 9
        '
        'AddinModule
        '
        Me.AddinName = "FENTEDOR Outlook Plugin"
        Me.Description = "SalesGenius Outlook Plugin"
        Me.DisplayAlerts = True
        Me.RegisterForAllUsers = True
        Me.ShimProgID = "MGOutlookPluginShim.Proxy"
        Me.SupportedApps = ObroVik.MSO.OBDELIXOfficeHostApp.ohaOutlook

    End Sub

    ''' <summary>
    ''' The container is created lazily, so the base module gets a non-null container even when this
    ''' runs before InitializeComponent has assigned one.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Return components
    End Function
#End Region

#Region " ObroVik automatic code "

    ' Required by ObroVik - do not modify
    ' the methods within this region

    <ComRegisterFunction()> Public Shared Sub AddinRegister(ByVal t As Type)
        ObroVik.MSO.OBDELIXAddinModule.OBDELIXRegister(t)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub AddinUnregister(ByVal t As Type)
        'delete the preferences files when unregistering just to be safe in case an upgraded version
        'of the plug-in is about to be installed.
        Dim objPrefs As New MGPreferences()
        objPrefs.DeletePrefsFiles()
        ' Preference files are removed before the base unregistration runs, so they are gone
        ' whatever that call does.
        ObroVik.MSO.OBDELIXAddinModule.OBDELIXUnregister(t)
    End Sub

    ''' <summary>
    ''' Defers entirely to the base class and adds no behaviour of its own.
    ''' </summary>
    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

#End Region


    Private Sub AddinModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinStartupComplete
        ' The host application is stored before the helper object is created, so it is set even
        ' when that creation fails.
        SetOutlookApp(Me.HostApplication)

        Try
            Dim objMapiUtils As Interop.SalesGeniusHelperDll.MAPIUtils
            ' The helper is created late-bound by its ProgID, so an unregistered DLL throws here
            ' and the catch logs it instead of aborting startup.
            objMapiUtils = CType(CreateObject("SalesGeniusHelperDll.SGMapiUtils"), Interop.SalesGeniusHelperDll.MAPIUtils)
            SetRedemptionObj(objMapiUtils)

        Catch ex As Exception
            Dim objPrefs As New MGPreferences()

            objPrefs.ReadPreferences()
            Dim strEmailAddress As String = objPrefs.MGLogin
            ' An empty stored login is replaced by a placeholder, so the log line still reads
            ' sensibly before the user has ever logged in.
            If (strEmailAddress = "") Then
                strEmailAddress = "[no user name yet]"
            End If
            WriteToDebugFile("SalesGenius Outlook Plug-in error for user '" & strEmailAddress & "': " & vbCrLf & vbCrLf & "    Could not register SalesGeniusHelperDll.dll because " & ex.Message, True, True)

        Finally
            '*** DO NOT CALL GC's HERE.  Any objPrefs.ReadPreferences() code MUST be called from a STA thread.  OBDELIX seems to call everything from an MTA thread ***
        End Try

        ' Runs after the try block, so it happens whether or not the helper was created; the
        ' catch's debug write comes before this call.
        InitDebugFile()
    End Sub

    Private Sub AddinModule_AddinBeginShutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinBeginShutdown
        Dim objRedemption As Interop.SalesGeniusHelperDll.MAPIUtils
        objRedemption = GetRedemptionObj()
        ' Covers the case where startup never stored a helper object.
        If (Not objRedemption Is Nothing) Then
            objRedemption.Cleanup()
            ' Cleanup must come before the release, because the COM object cannot be used once
            ' released; the returned value replaces the local reference.
            objRedemption = MyReleaseComObject(objRedemption)
        End If
    End Sub

    Private Sub ObdelixExplorerButton1_Click1(ByVal sender As Object) Handles ObdelixExplorerButton1.Click
        OpenMGPreferencesPanel()
    End Sub

    Private Sub ObdelixExplorerButton2_Click(ByVal sender As Object) Handles ObdelixExplorerButton2.Click
        Dim seed As Array = HTTPRequests.GetSeed()
        Dim strValue As String
        Dim strMD5Pwd As String
        Dim strLogin As String, strPwd As String
        Dim objPrefs As MGPreferences
        Dim strClientVersion, strUrl As String


        ' The seed array is indexed from 1: element (1,1) is compared with a status code and (1,2)
        ' is the seed string; on that status or an empty derived value, the account page opens
        ' without credentials.
        If (seed(1, 1) = "900") Then
            OpenBrowser(HTTPRequests.GetBaseUrl("account/index.php"), True)
            Return
        End If
        strValue = GetMGBlowfishValue(seed(1, 2))
        If (strValue = "") Then
            OpenBrowser(HTTPRequests.GetBaseUrl("account/index.php"), True)
            Return
        End If

        objPrefs = New MGPreferences()
        objPrefs.ReadPreferences()
        strLogin = objPrefs.MGLogin
        strPwd = objPrefs.MGPassword
        objPrefs = Nothing

        strClientVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(4)

        ' The password is hashed, the seed is prefixed, and the result is hashed again; for seed
        ' "abc" and password "p" this sends CreateMD5Password("abc" & CreateMD5Password("p")),
        ' never the stored password.
        strMD5Pwd = CreateMD5Password(seed(1, 2) & CreateMD5Password(strPwd))

        strUrl = HTTPRequests.GetBaseUrl("") & "?fn=loginRedirect" & "&curVersion=" & MyUrlEncode(strClientVersion) & "&userName=" & MyUrlEncode(strLogin) & "&userPasswordMD5=" & strMD5Pwd & "&seed=" & MyUrlEncode(seed(1, 2)) & "&value=" & MyUrlEncode(strValue)

        ' The logged URL stops after the user name, so the hash, seed and value never reach the
        ' debug file.
        WriteToDebugFile(HTTPRequests.GetBaseUrl("") & "?fn=loginRedirect" & "&curVersion=" & MyUrlEncode(strClientVersion) & "&userName=" & MyUrlEncode(strLogin), False, True)

        OpenBrowser(strUrl, True)

    End Sub

    Private Sub ObdelixExplorerButton3_Click(ByVal sender As Object) Handles ObdelixExplorerButton3.Click
        OpenOutlookHelpPage("Outlook.Plugin.Help")
    End Sub

    Private Sub ObdelixInspectorButton1_Click1(ByVal sender As Object) Handles ObdelixInspectorButton1.Click
        SendMGEmail(False)
    End Sub

    ''' <summary>
    ''' The True flag selects the test send that the caption describes, while the other inspector
    ''' button passes False for a normal send.
    ''' </summary>
    Private Sub ObdelixInspectorButton2_Click(ByVal sender As Object) Handles ObdelixInspectorButton2.Click
        SendMGEmail(True)
    End Sub

    Private Sub AddinModule_OnError(ByVal e As ObroVik.MSO.OBDELIXErrorEventArgs) Handles MyBase.OnError
        Dim strException As String, strExceptLink As String
        Dim strExceptMsg As String = e.OBDELIXError.Message
        strExceptLink = e.OBDELIXError.HelpLink
        Dim strSource As String = e.OBDELIXError.Source
        Dim strStackTrace As String = e.OBDELIXError.StackTrace
        ' TargetSite can be Nothing, and the null-conditional then yields Nothing instead of
        ' throwing, leaving the Target line empty.
        Dim strTargetSite As String = e.OBDELIXError.TargetSite?.Name()

        strException = "SalesGenius plug-in exception thrown:" & vbCrLf & _
                       "Message = " & strExceptMsg & vbCrLf & _
                       "Source = " & strSource & vbCrLf & _
                       "Target = " & strTargetSite & vbCrLf & _
                       "Help = " & strExceptLink & vbCrLf & _
                       "Stack = " & strStackTrace
        WriteToDebugFile(strException, True, True)
        ' Marks the error as dealt with only after it has been written to the debug file.
        e.Handled = True

    End Sub
End Class
