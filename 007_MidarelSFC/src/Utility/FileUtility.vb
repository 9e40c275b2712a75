' Holds file helpers: resolving a path under the application folder from an app setting, choosing
' a numbered file name that does not exist yet, and testing whether an XML file can be
' deserialised into a given type.
Imports System.Windows.Forms
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Serialization

Namespace Utility
Public Class FileUtility

    Public Shared Function GetAppSettingPath(ByVal key As String) As String
        Return System.IO.Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting(key))
    End Function

    ''' <summary>
    ''' 南方ファイルのベースパスをもとに、ナンバリングした文字列を返す
    ''' </summary>
    ''' <param name="basePath"></param>
    ''' <param name="maxLength">最大3桁</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumberingPath(ByVal basePath As String, Optional ByVal maxLength As Integer = 3, Optional ByVal addSepalater As String = "_") As String
        Dim parent As String = System.IO.Path.GetDirectoryName(basePath)
        Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(basePath)
        Dim extension As String = System.IO.Path.GetExtension(basePath)

        Dim startNum As Integer = 1
        ' maxLength sets the zero padding and the ceiling, e.g. 3 gives format "000" and at most
        ' 999.
        Dim digitFormat As String = String.Empty.PadLeft(maxLength, "0"c)
        Dim MaxNum As Integer = Integer.Parse(String.Empty.PadLeft(maxLength, "9"c))

        Dim addFileName As String = String.Empty
        ' Tries numbers from 1 upwards and stops at the first free name, e.g. "dir\log.xml" gives
        ' "dir\log_001.xml", or "dir\log_002.xml" if the first exists.
        While MaxNum >= startNum
            addFileName = System.IO.Path.Combine(parent, fileName & addSepalater & startNum.ToString(digitFormat) & extension)
            If Not System.IO.File.Exists(addFileName) Then
                Exit While
            End If
            startNum = startNum + 1
        End While
        Return addFileName

    End Function

    ''' <summary>
    ''' 読み込めるか確認します
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckReadXml(Of T As Class)(filePath As String) As Boolean
        Dim serializer As New XmlFileSerializer(Of T)

        Dim value As T = Nothing
        ' Any deserialisation exception is traced and treated as unreadable, so the result is
        ' False rather than an error.
        Try
            value = CType(serializer.Deserialize(filePath), T)
        Catch ex As Exception
            Trace.Write(ex)
        End Try

        Return Not value Is Nothing
    End Function
End Class
End Namespace
