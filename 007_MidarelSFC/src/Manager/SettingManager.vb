' Reads and writes a Settings object as XML at a path the caller supplies.
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util
Imports System.Reflection

Namespace Manager
    Public Class SettingManager
        Public Function Read(path As String) As Midarel.Entity.Settings
            Dim serializer As New XmlFileSerializer(Of Midarel.Entity.Settings)()
            Dim settings As Midarel.Entity.Settings = Nothing
            Try
                settings = serializer.Deserialize(path)
            Catch ex As System.Exception
            End Try
            Return settings
        End Function

        Public Sub Write(path As String, settings As Midarel.Entity.Settings)
            Dim ass As Assembly = Assembly.GetExecutingAssembly
            ' Changes the caller's object: ProductName is set from the application product name
            ' and the executing assembly version before saving.
            settings.ProductName = String.Format("{0} {1}", My.Application.Info.ProductName, ass.GetName.Version.ToString)
            Dim serializer As New XmlFileSerializer(Of Midarel.Entity.Settings)()
            serializer.Serialize(path, settings)
        End Sub
    End Class
End Namespace
