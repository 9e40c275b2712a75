' Loads and saves the model correspondence table, a SystemModelNameEntity, as an XML file through
' XmlFileSerializer. The path is fixed at construction, either taken from the app directory joined
' with the CorrespondenceModel app setting or passed in directly. The parameterless Read and Write
' use that path, while their overloads accept any path. Read refuses a file that deserializes to
' Nothing.
Imports System.Collections.ObjectModel

Imports Midarel.SFC.Entity
Imports VALRIVIA.Framework.Serialization

Namespace Manager

    ''' <summary>
    '''     対応モデルコレクション管理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CorrespondenceModelManager

        ''' <summary></summary>
        Private _path As String

        ''' <summary>
        '''     初期化
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Resolves the default file relative to the application path; per Path.Combine, a
            ' rooted setting value would replace the app path entirely.
            _path = IO.Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath, VALRIVIA.Framework.Util.AppUtils.GetAppSetting("CorrespondenceModel"))
        End Sub

        ''' <summary>
        '''     初期化
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        ''' <summary>
        '''     対応モデル読込
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Read() As Midarel.SFC.Entity.SystemModelNameEntity
            ' Delegates to the path overload with the path chosen in the constructor.
            Return Read(_path)
        End Function

        ''' <summary>
        '''     対応モデル読込
        ''' </summary>
        ''' <param name="path">出力パス</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Read(ByVal path As String) As Midarel.SFC.Entity.SystemModelNameEntity
            Dim result As Midarel.SFC.Entity.SystemModelNameEntity = Nothing
            Dim xmlFIleSerializer As New XmlFileSerializer(Of Midarel.SFC.Entity.SystemModelNameEntity)
            result = xmlFIleSerializer.Deserialize(path)

            ' A Nothing result becomes InvalidOperationException, so callers such as
            ' SystemModelDefaultManager never get an empty table back from Read.
            If result Is Nothing Then
                Throw New InvalidOperationException()
            End If

            Return result
        End Function

        ''' <summary>
        '''     対応モデル書込み
        ''' </summary>
        ''' <param name="collection"></param>
        ''' <remarks></remarks>
        Public Sub Write(ByVal collection As Midarel.SFC.Entity.SystemModelNameEntity)
            Write(_path, collection)
        End Sub

        ''' <summary>
        '''     対応モデル書込み
        ''' </summary>
        ''' <param name="path"></param>
        ''' <param name="collection"></param>
        ''' <remarks></remarks>
        Public Sub Write(ByVal path As String, ByVal collection As Midarel.SFC.Entity.SystemModelNameEntity)
            Dim xml As New XmlFileSerializer(Of Midarel.SFC.Entity.SystemModelNameEntity)
            ' The collection is written as given, with no check here; the parameterless-path
            ' overload passes the constructor path.
            xml.Serialize(path, collection)
        End Sub

    End Class

End Namespace
