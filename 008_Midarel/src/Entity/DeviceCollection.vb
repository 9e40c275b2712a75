' Typed list of device entities with a lookup by system type.
Imports VALRIVIA.Framework.Collections
Imports System.Xml.Serialization

Namespace Entity

    Public Class DeviceCollection
        Inherits GenericCollection(Of DeviceEntity)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' 指定されたシステムサーバーの<see cref="Midarel.Entity.DeviceEntity">DeviceEntity</see>を取得します。
        ''' </summary>
        ''' <param name="systemType">システムを表す列挙型の値。</param>
        ''' <returns>行に一致する <see cref="Midarel.Entity.DeviceEntity">DeviceEntity</see> オブジェクト。</returns>
        ''' <remarks></remarks>
        Public Function GetEntity(ByVal systemType As SystemTypes) As DeviceEntity
            ' Scans in stored order and returns the first entry whose SystemType matches, ignoring
            ' ServerType. Nothing is returned when no entry matches, including on an empty
            ' collection.
            For Each value In Me
                If value.SystemType = systemType Then
                    Return value
                End If
            Next

            Return Nothing
        End Function

    End Class

End Namespace
