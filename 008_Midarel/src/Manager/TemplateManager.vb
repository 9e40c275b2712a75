' Loads template collections from XML by default path, by system type or by explicit path, and
' saves them back as XML. The first two overloads only work out a path, either from the Template
' application setting or from the template path that BmsManager holds for the system type. They
' pass it to the path overload, which returns Nothing instead of throwing when the file does not
' exist.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports VALRIVIA.Framework.Serialization
Imports System.IO

Namespace Manager
    ''' <summary>
    ''' テンプレート管理を制御する機能を表します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TemplateManager

        Public Sub New()

        End Sub

        ''' <summary>
        ''' テンプレートをロードします。
        ''' </summary>
        ''' <returns>テンプレートコレクション</returns>
        ''' <remarks></remarks>
        Public Function Load() As TemplateCollection
            Dim templatePath As String = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Template"))

            Return Load(templatePath)
        End Function


        ''' <summary>
        ''' 標準レポートモードからロードするテンプレートの場合、テンプレート管理ファイルを参照する。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Load(ByVal systemType As SystemTypes) As TemplateCollection
            Dim smanager As New BmsManager
            Dim templatePath As String = smanager.GetBmsEntity(systemType).TemplateFilePath
            ' Path.Combine returns templatePath unchanged when it is rooted, so an absolute path
            ' in the entity overrides the application folder.
            Dim fullPath As String = Path.Combine(AppUtils.GetAppPath, templatePath)

            Return Load(fullPath)
        End Function

        ''' <summary>
        ''' テンプレートをロードします。
        ''' </summary>
        ''' <param name="path">テンプレートファイルのパス</param>
        ''' <returns>テンプレートコレクション</returns>
        ''' <remarks></remarks>
        Public Function Load(ByVal path As String) As TemplateCollection
            Dim result As TemplateCollection = Nothing

            ' A missing file leaves result as Nothing, so callers must check the returned
            ' collection.
            If (IO.File.Exists(path)) Then
                Dim serializer As New XmlFileSerializer(Of TemplateCollection)
                result = serializer.Deserialize(path)
            End If

            Return result
        End Function

        ''' <summary>
        ''' テンプレートをセーブします。
        ''' </summary>
        ''' <param name="path">テンプレートファイルのパス</param>
        ''' <param name="collection">テンプレートコレクション</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal path As String, ByVal collection As TemplateCollection)
            Dim serializer As New XmlFileSerializer(Of TemplateCollection)

            serializer.Serialize(path, collection)
        End Sub
    End Class
End Namespace
