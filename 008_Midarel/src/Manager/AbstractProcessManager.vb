' Base for process managers, where subclasses override Execute to act on a network device for an
' action with an argument list; here Execute does nothing. The Dispose pattern releases nothing
' and only records that it ran, so subclasses put their cleanup in an override of
' Dispose(Boolean).
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Scripts

Namespace Manager

    Public MustInherit Class AbstractProcessManager
        Implements IDisposable

#Region " IDisposable Support "
        Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            ' The flag is set on every call, but nothing depends on it here.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
        Public Sub Dispose() Implements IDisposable.Dispose
            ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


#End Region

#Region "パブリックメソッド"

        Public Overridable Sub Execute(ByVal server As INetDevice, ByVal action As ActionEntity, ByVal args As System.Collections.Generic.List(Of Object))
        End Sub

#End Region

    End Class

End Namespace
