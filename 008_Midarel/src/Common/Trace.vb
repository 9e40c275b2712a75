Imports System.Runtime.CompilerServices

Namespace Common
    ''' <summary>
    ''' Writes exceptions to the trace listeners of System.Diagnostics.Trace. Callable as
    ''' Trace.Write(ex) or, after Imports Midarel.Common.Trace, as ex.Write().
    ''' </summary>
    Public Module Trace

        ''' <summary>例外の内容をトレースに出力します。</summary>
        <Extension()> _
        Public Sub Write(ByVal ex As Exception)
            Write(ex, False)
        End Sub

        ''' <summary>
        ''' 例外の内容をトレースに出力します。flush が True の場合、出力後にリスナーをフラッシュします。
        ''' </summary>
        <Extension()> _
        Public Sub Write(ByVal ex As Exception, ByVal flush As Boolean)
            System.Diagnostics.Trace.WriteLine(String.Format("{0:yyyy/MM/dd HH:mm:ss} {1}", DateTime.Now, ex.ToString()))
            If flush Then
                System.Diagnostics.Trace.Flush()
            End If
        End Sub

    End Module
End Namespace
