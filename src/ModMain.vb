Imports CSeCommons

''' <summary>
''' Program entry point: sets the global modes from the command line, makes sure the archive
''' folders exist and runs the main menu.
''' </summary>
Module ModMain

    <STAThread()> _
    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()

        '' /debug and /superuser are the only command-line switches
        ELSALIN_globals.g_MODE_DEBUG = args.Contains("/debug", StringComparer.OrdinalIgnoreCase)
        ELSALIN_globals.g_MODE_SUPERUSER = args.Contains("/superuser", StringComparer.OrdinalIgnoreCase)

        '' Check all archive folders
        Dim oCRTUDeviceManager As New CRTUDeviceManager
        oCRTUDeviceManager.CheckArchiveFolders()

        Application.Run(New frmMainMenu)
    End Sub

End Module
