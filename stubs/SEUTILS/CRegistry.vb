' Replacement for the maker's SEUTILS library (absent): the program's settings in the user registry.
Imports Microsoft.Win32

Namespace SEUTILS

    ''' <summary>
    ''' Settings kept as text values under HKCU\Software\ELSALIN. Different forms read and write
    ''' the same setting under different names, so those names share one enum value (one value).
    ''' </summary>
    Public Class CRegistry

        Public Enum ERegistry As Integer
            ' Forced interface: the t_INTERFACE_PORT as a number, 0 = not forced.
            FORCED_INTERFACE = 0
            e_ForcedCommunication = 0
            eForcedInterfaces = 0
            ForceCIInterface = 0
            ForzaInterfaccia = 0
            TMTC_FORCE_INTERFACE = 0
            ' Port name to select in the interface list.
            PORTLIST_DEFAULT_ENTRY = 1
            e_WSL868COMPort = 1
            ComUsbPorta = 1
            iCom = 1
            ' Session counter, raised by each form; numbers the session log file.
            LAST_SESSION_COUNTER = 2
            CURRENT_READ_SESSION = 2
            CurrentSession = 2
            iSessionId = 2
        End Enum

        Private Const REG_KEY As String = "Software\ELSALIN"

        Private Shared Function ValueName(ByVal key As ERegistry) As String
            Select Case key
                Case ERegistry.FORCED_INTERFACE
                    Return "FORCED_INTERFACE"
                Case ERegistry.PORTLIST_DEFAULT_ENTRY
                    Return "PORTLIST_DEFAULT_ENTRY"
                Case ERegistry.LAST_SESSION_COUNTER
                    Return "LAST_SESSION_COUNTER"
                Case Else
                    Return "KEY_" & CInt(key).ToString
            End Select
        End Function

        ''' <summary>The stored text, or "" when the value was never set.</summary>
        Public Shared Function GetValue(ByVal key As ERegistry) As String
            Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_KEY)
                If k Is Nothing Then Return ""
                Dim v As Object = k.GetValue(ValueName(key))
                If v Is Nothing Then Return ""
                Return v.ToString
            End Using
        End Function

        Public Shared Sub SetValue(ByVal key As ERegistry, ByVal value As String)
            Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_KEY)
                k.SetValue(ValueName(key), If(value, ""), RegistryValueKind.String)
            End Using
        End Sub

    End Class

End Namespace
