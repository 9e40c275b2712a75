' Loads and saves a BmsCollection as an XML file. The default path joins the application path with
' the "System" app setting, and the other constructor takes a path directly. Each GetBms call
' re-reads the file and filters the result with BmsCollection's own lookup methods, so changes
' written to the file show up in the next lookup.
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Serialization
Imports Midarel.Entity

Namespace Manager

    Public Class BmsManager

#Region " フィールド "

        Private _path As String

#End Region

#Region " コンストラクタ "

        Public Sub New()
            _path = System.IO.Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("System"))
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

#End Region

#Region " パブリックメソッド "

        Public Function Read() As BmsCollection
            Return Me.Read(_path)
        End Function

        Public Function Read(ByVal path As String) As BmsCollection
            Dim serializer As New XmlFileSerializer(Of BmsCollection)()
            Dim result As BmsCollection = serializer.Deserialize(path)
            ' A Nothing result from the deserializer becomes an InvalidOperationException, so
            ' callers never receive Nothing.
            If (result Is Nothing) Then
                Throw New InvalidOperationException
            End If
            Return result
        End Function

        Public Sub Write(ByVal collection As BmsCollection)
            Me.Write(_path, collection)
        End Sub

        Public Sub Write(ByVal path As String, ByVal collection As BmsCollection)
            Dim serializer As New XmlFileSerializer(Of BmsCollection)()
            serializer.Serialize(path, collection)
        End Sub

        ''' <summary>
        ''' Reads the file again on every call, with no caching between lookups.
        ''' </summary>
        Public Function GetBmsEntity(ByVal systemType As SystemTypes) As BmsEntity
            Return Me.Read().GetEntity(systemType)
        End Function

        Public Function GetBmsEntity(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As BmsEntity
            Return Me.Read().GetEntity(systemType, serverType)
        End Function

        Public Function GetBmsCollection(ByVal systemType As SystemTypes) As BmsCollection
            Return Me.Read().GetCollection(systemType)
        End Function

#End Region

    End Class

End Namespace
