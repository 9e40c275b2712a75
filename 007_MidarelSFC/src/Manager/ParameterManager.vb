' Loads and saves the project entity as XML in a file named by the ProjectEntity app setting
' inside the application folder, and wraps it in a Parameter on read. Write saves to the same path
' that Read loads from, so values carry over between sessions.
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util

Namespace Manager
    Public Class ParameterManager
        Public Function Read() As Entity.Parameter
            Return New Entity.Parameter() With {.ProjectEntity = ReadProjectEntity()}
        End Function

        Public Sub Write(parameter As Entity.Parameter)
            WriteProjectEntity(parameter.ProjectEntity)
        End Sub

        Private Function ReadProjectEntity() As Entity.ProjectEntity
            Dim fileName As String = AppUtils.GetAppSetting("ProjectEntity")
            'build the file path
            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), fileName)
            Dim serializer As New XmlFileSerializer(Of Midarel.SFC.Entity.ProjectEntity)()
            ' Deserialize runs only when the file exists; a missing file or a Nothing result leads
            ' to a new entity.
            Dim entity = If(IO.File.Exists(filePath), serializer.Deserialize(filePath), Nothing)
            If entity Is Nothing Then
                entity = New Midarel.SFC.Entity.ProjectEntity()
                Dim frequency As String = AppUtils.GetAppSetting("Frequency")
                If Not String.IsNullOrEmpty(frequency) Then
                    ' The Frequency app setting is applied only to new entities; a value that
                    ' cannot be parsed sets Frequency to 0, and an empty setting leaves the
                    ' constructor's value.
                    Int32.TryParse(frequency, entity.Frequency)
                End If
            End If
            Return entity
        End Function

        Private Sub WriteProjectEntity(entity As Entity.ProjectEntity)
            Dim fileName As String = AppUtils.GetAppSetting("ProjectEntity")
            'build the file path
            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), fileName)
            Dim serializer As New XmlFileSerializer(Of Midarel.SFC.Entity.ProjectEntity)()
            serializer.Serialize(filePath, entity)
        End Sub
    End Class
End Namespace
