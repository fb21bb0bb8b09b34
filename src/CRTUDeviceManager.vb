' Makes sure each archive folder used for JUST device data exists on disk, creating any that are
' missing.
Imports CSeCommons

Public Class CRTUDeviceManager

    ''' <summary>
    ''' Creates all the needed archive directories
    ''' </summary>
    ''' <returns>always False</returns>
    ''' <remarks></remarks>
    Public Function CheckArchiveFolders() as Boolean
        ' Each path is checked and created on its own, so folders already present are left as they
        ' are. The function has no Return, so it yields False in every case, and an exception from
        ' CreateDirectory goes up to the caller.
        If Not System.IO.Directory.Exists(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.JUST)) Then
            System.IO.Directory.CreateDirectory(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.JUST))
        End If
        If Not System.IO.Directory.Exists(ELSALIN_globals.m_strArchiveJustRead) Then
            System.IO.Directory.CreateDirectory(ELSALIN_globals.m_strArchiveJustRead)
        End If
        If Not System.IO.Directory.Exists(ELSALIN_globals.m_strArchiveJustInstall) Then
            System.IO.Directory.CreateDirectory(ELSALIN_globals.m_strArchiveJustInstall)
        End If
        If Not System.IO.Directory.Exists(ELSALIN_globals.m_strArchiveJustPatch) Then
            System.IO.Directory.CreateDirectory(ELSALIN_globals.m_strArchiveJustPatch)
        End If
        If Not System.IO.Directory.Exists(ELSALIN_globals.m_strArchiveJUST868KcLogs) Then
            System.IO.Directory.CreateDirectory(ELSALIN_globals.m_strArchiveJUST868KcLogs)
        End If
    End Function
End Class
