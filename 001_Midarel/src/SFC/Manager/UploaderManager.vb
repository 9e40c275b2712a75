' Reads and writes an UploaderCollection as XML at a given path through XmlFileSerializer, with no
' caching, so each call touches the file.
Imports VALRIVIA.Framework.Serialization
Imports Midarel.SFC.Entity

Namespace SFC.Manager
    Public Class UploaderManager

        Public Function Read(ByVal path As String) As UploaderCollection
            Dim serializer As New XmlFileSerializer(Of UploaderCollection)()
            Return serializer.Deserialize(path)
        End Function

        Public Sub Write(ByVal path As String, ByVal templateCollection As UploaderCollection)
            Dim serializer As New XmlFileSerializer(Of UploaderCollection)()
            serializer.Serialize(path, templateCollection)
        End Sub
    End Class
End Namespace
