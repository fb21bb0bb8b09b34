' Replacement for the maker's CSeCommons library (absent): defaults of the registry settings the forms read.
Namespace CSeCommons

    Public Class CInitRegister

        ''' <summary>
        ''' Writes the default of every setting the forms read, when it is absent: session counters 0,
        ''' forced interface 0 (= none, not forced), default port "" (no preferred port).
        ''' </summary>
        Public Shared Sub InitRegisters()
            Dim counters() As SEUTILS.CRegistry.ERegistry = { _
                SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER, _
                SEUTILS.CRegistry.ERegistry.CURRENT_READ_SESSION, _
                SEUTILS.CRegistry.ERegistry.iSessionId, _
                SEUTILS.CRegistry.ERegistry.CurrentSession, _
                SEUTILS.CRegistry.ERegistry.e_ForcedCommunication, _
                SEUTILS.CRegistry.ERegistry.eForcedInterfaces, _
                SEUTILS.CRegistry.ERegistry.ForceCIInterface, _
                SEUTILS.CRegistry.ERegistry.ForzaInterfaccia, _
                SEUTILS.CRegistry.ERegistry.FORCED_INTERFACE, _
                SEUTILS.CRegistry.ERegistry.TMTC_FORCE_INTERFACE}
            Dim ports() As SEUTILS.CRegistry.ERegistry = { _
                SEUTILS.CRegistry.ERegistry.e_WSL868COMPort, _
                SEUTILS.CRegistry.ERegistry.ComUsbPorta, _
                SEUTILS.CRegistry.ERegistry.iCom, _
                SEUTILS.CRegistry.ERegistry.PORTLIST_DEFAULT_ENTRY}

            For Each key As SEUTILS.CRegistry.ERegistry In counters
                If String.IsNullOrEmpty(SEUTILS.CRegistry.GetValue(key)) Then
                    SEUTILS.CRegistry.SetValue(key, "0")
                End If
            Next
            For Each key As SEUTILS.CRegistry.ERegistry In ports
                If String.IsNullOrEmpty(SEUTILS.CRegistry.GetValue(key)) Then
                    SEUTILS.CRegistry.SetValue(key, "")
                End If
            Next
        End Sub

    End Class

End Namespace
