' Replacement for the maker's ObriNix library (absent): its communication object, the CSeCommons one under
' the brand's namespace.
Namespace ObriNix

    Public Class CInterfaces
        Inherits CSeCommons.CInterfaces

        Public Sub New(boSuperUser As Boolean, boDebug As Boolean, strBrand As String, boUseFactoryRestorePassword As Boolean)
            MyBase.New(boSuperUser, boDebug, strBrand, boUseFactoryRestorePassword)
        End Sub

    End Class

End Namespace
