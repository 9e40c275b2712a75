Imports VALRIVIA.Framework.Util
Imports Midarel.IT.Utility

Namespace Utility
  ''' <summary>
  ''' アプリ関連のユーティリティクラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class AppUtility

    ''' <summary>
    ''' All Users のアプリケーションデータフォルダを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllUsersAppDataPath() As String
      ' Delegates unchanged to the common library.
      Return Common.Util.AppUtils.GetAllUsersAppDataPath()
    End Function

  End Class

End Namespace
