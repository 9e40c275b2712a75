Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' コマンドに関するエンティティを提供します。
    ''' </summary>
    Public Class Command
        ''' <summary>
        ''' コマンドを実行するマシンの一覧を保持します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlArrayItem(GetType(DeviceEntity))> _
        Public ReadOnly Property DeviceCollection As New DeviceCollection

        ''' <summary>
        ''' <see cref="Midarel.Entity.Command">Command</see>クラスのインスタンスを初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' 指定されたシステムサーバーの<see cref="Midarel.Entity.DeviceEntity">DeviceEntity</see>を取得します。
        ''' </summary>
        ''' <param name="systemType">システムを表す列挙型の値。</param>
        ''' <param name="serverType">サーバーを表す列挙型の値。</param>
        ''' <returns>行に一致する <see cref="Midarel.Entity.DeviceEntity">DeviceEntity</see> オブジェクト。</returns>
        ''' <remarks></remarks>
        Public Function GetDevice(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As DeviceEntity
            ' The first device matching both SystemType and ServerType wins, and later duplicates
            ' are never returned.
            For Each value In Me.DeviceCollection
                If value.SystemType = systemType AndAlso value.ServerType = serverType Then
                    Return value
                End If
            Next

            ' No match, including an empty collection, gives Nothing, so callers must check the
            ' result.
            Return Nothing
        End Function

    End Class
End Namespace
