<System.Runtime.InteropServices.Guid("C0A2D434-9E4A-4A42-AB23-5A417A8CB6F8"), System.Runtime.InteropServices.ProgId("GCReplyConfiguration.AddinModule")> _
Partial Public Class AddinModule

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the component designer
    'It can be modified using the component designer.
    'Do not modify it using the code editor.
    Friend WithEvents ComposeInHTML As ObroVik.MSO.OBDELIXOlExplorerCommandBar
    Friend WithEvents ConfigureComposeinHTML As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents obdelixOutlookEvents As ObroVik.MSO.OBDELIXOutlookAppEvents
    Friend WithEvents imglstReplyConfigurator As System.Windows.Forms.ImageList
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddinModule))
        Me.ComposeInHTML = New ObroVik.MSO.OBDELIXOlExplorerCommandBar(Me.components)
        Me.ConfigureComposeinHTML = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.imglstReplyConfigurator = New System.Windows.Forms.ImageList(Me.components)
        Me.obdelixOutlookEvents = New ObroVik.MSO.OBDELIXOutlookAppEvents(Me.components)
        '
        'ComposeInHTML
        '
        Me.ComposeInHTML.CommandBarName = "Tools"
        Me.ComposeInHTML.CommandBarTag = "d474a11d-803f-4cba-ad82-b32f8be7949a"
        Me.ComposeInHTML.Controls.Add(Me.ConfigureComposeinHTML)
        Me.ComposeInHTML.Temporary = True
        Me.ComposeInHTML.UpdateCounter = 7
        '
        'ConfigureComposeinHTML
        '
        Me.ConfigureComposeinHTML.Before = 16
        Me.ConfigureComposeinHTML.BeginGroup = True
        Me.ConfigureComposeinHTML.Caption = "Reply Format Configurator"
        Me.ConfigureComposeinHTML.ControlTag = "86848ee5-3636-4640-89e8-867548244b09"
        Me.ConfigureComposeinHTML.Image = 0
        Me.ConfigureComposeinHTML.ImageList = Me.imglstReplyConfigurator
        Me.ConfigureComposeinHTML.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ConfigureComposeinHTML.Style = ObroVik.MSO.OBDELIXMsoButtonStyle.obdelixMsoButtonIconAndCaption
        Me.ConfigureComposeinHTML.Temporary = True
        Me.ConfigureComposeinHTML.UpdateCounter = 13
        '
        'imglstReplyConfigurator
        '
        Me.imglstReplyConfigurator.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstReplyConfigurator.ImageStream = CType(resources.GetObject("imglstReplyConfigurator.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstReplyConfigurator.TransparentColor = System.Drawing.Color.Transparent
        '
        'addinModule
        '
        Me.AddinName = "GCReplyConfiguration"
        Me.SupportedApps = ObroVik.MSO.OBDELIXOfficeHostApp.ohaOutlook

    End Sub

    'NOTE: The following procedure is required by the ObroVik Add-in Module
    'It can be modified using the ObroVik Add-in Module.
    'Do not modify it using the code editor.
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        GetContainer = components
    End Function

    'NOTE: The following procedure is required by the ObroVik Add-in Module
    'It can be modified using the ObroVik Add-in Module.
    'Do not modify it using the code editor.
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        OBDELIXRegister(t)
    End Sub

    'NOTE: The following procedure is required by the ObroVik Add-in Module
    'It can be modified using the ObroVik Add-in Module.
    'Do not modify it using the code editor.
    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        OBDELIXUnregister(t)
    End Sub

    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

End Class
