' Loads version entries from an XML file, taken from the Version application setting or from a
' given path, sorts them, and answers lookups by system type and version text. Load must run
' before GetVersion, which calls the loaded collection directly.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Serialization
Imports Midarel.Entity
Imports System.IO

Namespace Manager
    ''' <summary>
    ''' バージョン情報を管理する機能を表します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VersionManager
        Private _path As String
        Private _collection As VersionCollection

        Public Sub New()
            _path = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Version"))
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        ''' <summary>
        ''' バージョン情報をロードします
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Load()
            Dim serializer As New XmlFileSerializer(Of VersionCollection)
            _collection = serializer.Deserialize(_path)

            If (_collection IsNot Nothing) Then
                ' Sorting follows the entries' own comparison and runs only when the file
                ' deserialized to a collection.
                _collection.Items.Sort()
            End If
        End Sub

        Public Function GetVersion(ByVal systemType As SystemTypes, _
                ByVal systemVersion As String) As VersionEntity
            Return _collection.GetEntity(systemType, systemVersion)
        End Function
    End Class
End Namespace
