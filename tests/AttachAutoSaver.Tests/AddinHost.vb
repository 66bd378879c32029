''' <summary>
''' The Outlook 2003 stand-in in the test's own process, with one add-in registered and started
''' and the add-ins that other runs left registered not loaded.
''' </summary>
Friend Module AddinHost
    ''' <summary>Starts Outlook with the add-in of the type given, under its ProgId.</summary>
    Public Function StartOutlookWith(ByVal addin As Type, ByVal progId As String) As OfficeHost.Host
        Dim host As New OfficeHost.Host("Outlook", "11.0")
        host.Install()
        ' A run that was stopped leaves the add-in's registry keys behind.
        host.Unregister(addin.Assembly.Location)
        host.Register(addin.Assembly.Location)
        host.Start(progId)
        Return host
    End Function

    ''' <summary>Quits Outlook and removes the add-in's registration.</summary>
    Public Sub QuitOutlook(ByVal host As OfficeHost.Host, ByVal addin As Type)
        host.Quit()
        host.Unregister(addin.Assembly.Location)
    End Sub
End Module
