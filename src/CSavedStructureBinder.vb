''' <summary>
''' Lets a BinaryFormatter build only the types that the saved structure is made of: the structure,
''' the types of its fields, their array elements and generic arguments, and so on down. A file that
''' names any other type is refused with a SerializationException before anything of it is built.
''' </summary>
Public Class CSavedStructureBinder
    Inherits System.Runtime.Serialization.SerializationBinder

    ' Keyed by the full type name without assembly versions, as older saves may carry other ones.
    Private ReadOnly m_AllowedTypes As New Dictionary(Of String, Type)

    Public Sub New(ByVal savedType As Type)
        AddType(savedType)
    End Sub

    Private Shared Function NameWithoutVersion(ByVal typeName As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(typeName, ", (Version|Culture|PublicKeyToken)=[^,\]]*", "")
    End Function

    Private Sub AddType(ByVal t As Type)
        If t.FullName Is Nothing Then Return
        Dim name As String = NameWithoutVersion(t.FullName)
        If m_AllowedTypes.ContainsKey(name) Then Return
        m_AllowedTypes.Add(name, t)
        If t.IsArray Then AddType(t.GetElementType())
        For Each argument As Type In t.GetGenericArguments()
            AddType(argument)
        Next
        For Each field As Reflection.FieldInfo In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            AddType(field.FieldType)
        Next
    End Sub

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim allowed As Type = Nothing
        If Not m_AllowedTypes.TryGetValue(NameWithoutVersion(typeName), allowed) Then
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in file: " & typeName)
        End If
        Return allowed
    End Function

End Class
