' Holds a list of BmsEntity items and looks them up by system type, by system and server type
' together, or filters them into a new collection. Items exposes the list itself, so callers add
' and remove entries directly. Every lookup scans the list in order.
Namespace Entity
    Public Class BmsCollection
        Private _items As List(Of BmsEntity)

        Public ReadOnly Property Items() As List(Of BmsEntity)
            Get
                Return _items
            End Get
        End Property

        Public Sub New()
            _items = New List(Of BmsEntity)
        End Sub

        ''' <summary>
        ''' 指定したシステムタイプに一致するBMS情報を返す。
        ''' </summary>
        ''' <param name="systemType">チェックするシステムタイプ</param>
        ''' <returns>BMS情報</returns>
        <Obsolete("GetEntity メソッドを使用してください。")> _
        Public Function GetBms(ByVal systemType As SystemTypes) As BmsEntity
            Return Me.GetEntity(systemType)
        End Function
        ''' <summary>
        ''' Returns the first item in list order with the given system type, or Nothing when none
        ''' matches.
        ''' </summary>
        Public Function GetEntity(ByVal systemType As SystemTypes) As BmsEntity
            For Each item As BmsEntity In Me.Items
                If (item.SystemType = systemType) Then
                    Return item
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Both the system type and the server type must match. The first match wins, and Nothing
        ''' is returned when there is none.
        ''' </summary>
        Public Function GetEntity(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As BmsEntity
            For Each item As BmsEntity In Me.Items
                If (item.SystemType = systemType AndAlso item.ServerType = serverType) Then
                    Return item
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' 指定したシステムタイプに一致するコレクションを返す。
        ''' </summary>
        Public Function GetCollection(ByVal systemType As SystemTypes) As BmsCollection
            ' The new collection holds the same entity objects in the same order, so changing an
            ' item through either collection changes it in both.
            Dim result As BmsCollection = New BmsCollection

            For Each item As BmsEntity In Me.Items
                If (item.SystemType = systemType) Then
                    result.Items.Add(item)
                End If
            Next

            Return result
        End Function

    End Class
End Namespace
