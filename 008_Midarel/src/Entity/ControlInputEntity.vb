' Describes one control input condition. Its key is the input type, server, interface index,
' channel and link numbers, and it also carries an alarm level. Each value is written as an XML
' attribute. Where the DefaultValue matches the initializer (-1 or 0), XmlSerializer leaves that
' attribute out. CompareTo orders entities by the five key fields only. Equals also checks Level,
' and GetHashCode mixes all six. So two entities that differ only in Level compare as 0 yet are
' not equal.
Option Strict On

Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' 室内機警報設定エンティティ
    ''' </summary>
    Public Class ControlInputEntity
        Implements ICloneable, IComparable, IComparable(Of ControlInputEntity), IEquatable(Of ControlInputEntity)

#Region " Constructor "

        Public Sub New()
        End Sub

#End Region

#Region " Properties "

        ''' <summary>入力種別</summary>
        <XmlAttribute("Type")> _
        Public Property InputType() As ControlInputTypes = ControlInputTypes.Interface

        ''' <summary>サーバー№</summary>
        <XmlAttribute()> _
        <DefaultValue(-1)> _
        Public Property ServerNo() As Integer = -1

        ''' <summary>インターフェースINDEX№</summary>
        <XmlAttribute()> _
        <DefaultValue(-1)> _
        Public Property InterfaceIndexNo() As Integer = -1

        ''' <summary>チャンネル№</summary>
        <XmlAttribute()> _
        <DefaultValue(-1)> _
        Public Property ChannelNo() As Integer = -1

        ''' <summary>リンク№</summary>
        <XmlAttribute()> _
        <DefaultValue(0)> _
        Public Property LinkNo() As Integer = 0

        ''' <summary>警報レベル</summary>
        <XmlAttribute()> _
        <DefaultValue(0)> _
        Public Property Level() As Integer = 0

#End Region

#Region " Clone "

        ''' <summary>
        ''' コントロール入力設定 エンティティオブジェクトを複製します
        ''' </summary>
        ''' <returns>複製されたインスタンス</returns>
        Public Function Clone() As ControlInputEntity
            Return DirectCast(Me.CloneableClone, ControlInputEntity)
        End Function

        ''' <summary>
        ''' 複製の作成
        ''' </summary>
        Protected Function CloneableClone() As Object
            ' The copy is made value by value; every property is an Integer or an enum, so the new
            ' instance shares nothing with this one.
            Dim entity As New ControlInputEntity()

            'プライマリキー
            entity.InputType = Me.InputType
            entity.ServerNo = Me.ServerNo
            entity.InterfaceIndexNo = Me.InterfaceIndexNo
            entity.ChannelNo = Me.ChannelNo
            entity.LinkNo = Me.LinkNo

            '属性
            entity.Level = Me.Level

            Return entity
        End Function

        ''' <summary>
        ''' 複製の作成
        ''' </summary>
        Private Function Clone1() As Object Implements System.ICloneable.Clone
            Return Me.CloneableClone()
        End Function

#End Region

#Region " IComparable "

        ''' <summary>
        ''' TryCast turns a null argument or a non-ControlInputEntity into Nothing. Both cases then
        ''' reach the typed overload and raise an ArgumentNullException.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim other As ControlInputEntity = TryCast(obj, ControlInputEntity)
            Return Me.CompareTo(other)
        End Function

        Public Function CompareTo(ByVal other As ControlInputEntity) As Integer Implements IComparable(Of ControlInputEntity).CompareTo

            If (other Is Nothing) Then
                Throw New ArgumentNullException("other")
            End If

            ' Fields are compared in key order, and the first one that differs decides the result.
            ' For example, with equal InputType, ServerNo 1 against 2 returns a negative value at
            ' the ServerNo step, and the later fields are never read.
            Dim result As Integer = Me.InputType.CompareTo(other.InputType)
            If result <> 0 Then
                Return result
            End If

            result = Me.ServerNo.CompareTo(other.ServerNo)
            If result <> 0 Then
                Return result
            End If

            result = Me.InterfaceIndexNo.CompareTo(other.InterfaceIndexNo)
            If result <> 0 Then
                Return result
            End If

            result = Me.ChannelNo.CompareTo(other.ChannelNo)
            If result <> 0 Then
                Return result
            End If

            ' LinkNo is the last key. Level takes no part in ordering.
            result = Me.LinkNo.CompareTo(other.LinkNo)
            If result <> 0 Then
                Return result
            End If

            ' Reaching here means all five key fields are equal, so result is 0.
            Return result

        End Function

#End Region

#Region " IEquatable "

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' A null argument or one of another type becomes Nothing, which the typed overload
            ' treats as not equal.
            Return Me.Equals(TryCast(obj, ControlInputEntity))
        End Function

        Public Overloads Function Equals(ByVal other As ControlInputEntity) As Boolean _
        Implements IEquatable(Of ControlInputEntity).Equals
            If other Is Nothing Then
                Return False
            End If
            ' The key fields are checked first. Level is compared only when all of them match.
            Dim result As Boolean = (Me.InputType.Equals(other.InputType) _
                AndAlso Me.ServerNo.Equals(other.ServerNo) _
                AndAlso Me.InterfaceIndexNo.Equals(other.InterfaceIndexNo) _
                AndAlso Me.ChannelNo.Equals(other.ChannelNo) _
                AndAlso Me.LinkNo.Equals(other.LinkNo))
            If result = True Then
                result = (Me.Level.Equals(other.Level))
            End If
            Return result
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' The hash combines all six fields with Xor, so equal entities always hash alike.
            ' Int32.GetHashCode returns the value itself, so equal values cancel. For example,
            ' ServerNo 3 and ChannelNo 3 add nothing to the hash.
            Return Me.InputType.GetHashCode _
                Xor Me.ServerNo.GetHashCode _
                Xor Me.InterfaceIndexNo.GetHashCode _
                Xor Me.ChannelNo.GetHashCode _
                Xor Me.LinkNo.GetHashCode _
                Xor Me.Level.GetHashCode
        End Function

#End Region

    End Class

End Namespace
