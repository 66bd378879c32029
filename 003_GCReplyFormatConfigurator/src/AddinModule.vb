' Adds a context-menu popup to Outlook whose nine items open a reply, reply to all or forward of
' the first selected item in HTML, rich text or plain text. It also makes Outlook's own Reply,
' Reply All and Forward on that item use the format saved in the registry. Each command-bar update
' adds the popup and its items to the explorer's context menu, all wired to Compose_Click, which
' takes both the action and the format from the clicked caption. Each selection change points one
' shared OutlookItemEventsClass instance at the first selected item. Both paths end in modMain's
' SetBodyFormat.
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Partial Public Class AddinModule
    Inherits ObroVik.MSO.OBDELIXAddinModule

    ''' <summary>
    ''' Created on the first command-bar update and reused afterwards; each update binds it to the
    ''' context menu found at that time.
    ''' </summary>
    Dim cmdCommandBar As ObroVik.MSO.OBDELIXCommandBar = Nothing
    Dim itemEvents As OutlookItemEventsClass
    Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_PATH, True)
    ''' <summary>
    ''' The nine menu items use the button type; the popup type below is used for the top-level
    ''' entry that holds them.
    ''' </summary>
    Private btnSubButtonType As System.Type = (New ObroVik.MSO.OBDELIXCommandBarButton).GetType()
    Private btnButtonType As System.Type = (New ObroVik.MSO.OBDELIXCommandBarPopup).GetType()

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ReadOnly Property OutlookApp() As Outlook._Application
        Get
            Return Me.HostApplication
        End Get
    End Property

    ''' <summary>
    ''' Show opens the form without blocking, so Outlook stays usable and each click opens another
    ''' window.
    ''' </summary>
    Private Sub ConfigureComposeinHTML_Click(ByVal sender As System.Object) Handles ConfigureComposeinHTML.Click

        ' Inside this class the name ConfigureComposeInHTML is the button, so the form is named in full.
        Dim myFrmConfigureCompose As Global.GC___Reply_Format_Configurator.ConfigureComposeInHTML

        myFrmConfigureCompose = New Global.GC___Reply_Format_Configurator.ConfigureComposeInHTML

        myFrmConfigureCompose.Show()

    End Sub

    Private canConnect As Boolean

    ''' <summary>
    ''' Each context-menu item makes the reply, reply to all or forward of the first selected item
    ''' in the format its caption names (the captions are modMain's constants), and shows it.
    ''' </summary>
    Private Sub Compose_Click(ByVal sender As System.Object)
        Dim objItem As Object
        Dim objResponse As Object

        ' Only the first selected item is used; it is late-bound, so Reply, ReplyAll, Forward and
        ' BodyFormat are resolved at run time.
        objItem = OutlookApp.ActiveExplorer.Selection.Item(1)
        ' The first Select picks the action; a caption that matches none of the nine constants
        ' exits before any item is created.
        Select Case sender.Caption
            Case REPLY_IN_HTML, REPLY_IN_RICH_TEXT, REPLY_IN_PLAIN_TEXT
                objResponse = objItem.Reply()
            Case REPLY_ALL_IN_HTML, REPLY_ALL_IN_RICH_TEXT, REPLY_ALL_IN_PLAIN_TEXT
                objResponse = objItem.ReplyAll()
            Case FORWARD_IN_HTML, FORWARD_IN_RICH_TEXT, FORWARD_IN_PLAIN_TEXT
                objResponse = objItem.Forward()
            Case Else
                Exit Sub
        End Select
        ' Any caption that reaches this point is one of the nine, so Case Else covers only the
        ' three plain-text captions. For example, "Forward in Rich Text" calls Forward() and then
        ' applies REG_VALUE_RICH_TEXT, which gives olFormatRichText.
        Select Case sender.Caption
            Case REPLY_IN_HTML, REPLY_ALL_IN_HTML, FORWARD_IN_HTML
                SetBodyFormat(objResponse, REG_VALUE_HTML)
            Case REPLY_IN_RICH_TEXT, REPLY_ALL_IN_RICH_TEXT, FORWARD_IN_RICH_TEXT
                SetBodyFormat(objResponse, REG_VALUE_RICH_TEXT)
            Case Else
                SetBodyFormat(objResponse, REG_VALUE_PLAIN_TEXT)
        End Select
        ' The new item is only shown in its own window; it is not sent.
        objResponse.Display()
    End Sub

    ''' <summary>
    ''' The item events follow the first selected item, so its Reply, ReplyAll and Forward get the
    ''' saved format.
    ''' </summary>
    Private Sub obdelixOutlookEvents_ExplorerSelectionChange(ByVal sender As System.Object, ByVal explorer As System.Object) Handles obdelixOutlookEvents.ExplorerSelectionChange
        Dim objSel As Outlook.Selection

        ' Created on the first selection change and then reused for every later one.
        If itemEvents Is Nothing Then itemEvents = New OutlookItemEventsClass(Me)
        objSel = explorer.Selection
        ' An empty selection leaves the earlier connection unchanged.
        If objSel.Count > 0 Then
            itemEvents.ConnectTo(objSel.Item(1), True)
        End If
    End Sub

#Region "Commandbar events"

    ''' <summary>
    ''' Runs on every command-bar update. The nested Finally blocks release the COM objects taken
    ''' here, and the outer Catch swallows any error so that none escapes the handler.
    ''' </summary>
    Private Sub obdelixOutlookEvents_CommandBarsUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obdelixOutlookEvents.CommandBarsUpdate
        Try

            Dim objExplorer As Outlook.Explorer
            Dim objNamespace As Outlook.NameSpace
            Dim objSel As Outlook.Selection = Nothing

            objNamespace = Nothing
            objExplorer = Nothing

            Try
                objNamespace = OutlookApp.GetNamespace("MAPI")
                objExplorer = OutlookApp.ActiveExplorer

                ' If reading the selection throws, objSel stays Nothing.
                Try
                    objSel = objExplorer.Selection()
                Catch ex As Exception
                End Try

                Dim mainCommandBar As Office.CommandBar = Nothing

                If Not objSel Is Nothing And objSel.Count > 0 Then
                    ' The explorer's command bars are set only for the lookup and additions below
                    ' and are cleared afterwards.
                    Me.CommandBarsObj = objExplorer.CommandBars

                    Try

                        mainCommandBar = Me.FindCommandBarObj("Context Menu")
                        ' Items are added only when the context menu exists and already holds
                        ' controls.
                        If (Not mainCommandBar Is Nothing AndAlso mainCommandBar.Controls.Count > 0) Then
                            If (cmdCommandBar Is Nothing) Then cmdCommandBar = New ObroVik.MSO.OBDELIXCommandBar
                            cmdCommandBar.CommandBarObj = mainCommandBar
                            cmdCommandBar.UpdateCommandBarObj(Me)

                            Dim btnCommandbar As ObroVik.MSO.OBDELIXCommandBarControl

                            ' The popup is also wired to Compose_Click, but its caption matches no
                            ' constant, so a click on it exits at the first Select.
                            btnCommandbar = Me.AddControl(cmdCommandBar, btnButtonType, "Reply Format Configurator", "MY_UNIQUE_TAG 100", 3, True, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))

                            ' Each caption must stay equal to its modMain constant, because
                            ' Compose_Click compares the clicked caption with those constants.
                            AddControl(btnCommandbar, btnSubButtonType, "Reply in HTML", "MY_UNIQUE_TAG 102", 1, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Reply All in HTML", "MY_UNIQUE_TAG 103", 2, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Forward in HTML", "MY_UNIQUE_TAG 104", 3, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Reply in Rich Text", "MY_UNIQUE_TAG 108", 4, True, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Reply All in Rich Text", "MY_UNIQUE_TAG 109", 5, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Forward in Rich Text", "MY_UNIQUE_TAG 110", 6, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Reply in Plain Text", "MY_UNIQUE_TAG 105", 7, True, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Reply All in Plain Text", "MY_UNIQUE_TAG 106", 8, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))
                            AddControl(btnCommandbar, btnSubButtonType, "Forward in Plain Text", "MY_UNIQUE_TAG 107", 9, False, New ObroVik.MSO.OBDELIXClick_EventHandler(AddressOf Compose_Click))

                        End If

                    Finally
                        ' The release sits in Finally so the context menu's COM reference is
                        ' dropped even when adding controls fails.
                        If Not mainCommandBar Is Nothing Then
                            ObroVik.MSO.Globals.ReleaseComObject(mainCommandBar)
                        End If
                    End Try

                    Me.CommandBarsObj = Nothing

                End If

            Finally
                If Not objSel Is Nothing Then
                    ObroVik.MSO.Globals.ReleaseComObject(objSel)
                End If
            End Try

        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
