Option Explicit On
Option Strict On

Namespace Utility
Public Class AppUtility

    ''' <summary>
    ''' アプリケーション用データを格納する共通のディレクトリの絶対パス を表す文字列を取得する。
    ''' </summary>
    ''' <returns>
    ''' アプリケーション用データを格納する共通のディレクトリの絶対パス を表す文字列。
    ''' 取得不能な場合は、null。
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllUsersAppDataPath() As String
        ' Delegates unchanged, so callers must handle Nothing when the path cannot be obtained.
        Return VALRIVIA.Framework.Util.AppUtils.GetAllUsersAppDataPath
    End Function
End Class
End Namespace
