' Keeps JointSetting items and adds lookup, removal and numbering by No, plus removal by outdoor
' unit number and a per-item clone. GetNewUnitNo sorts a private copy using
' JointSetting.CompareTo, so the order of this collection is left unchanged.
Imports System.Linq
Imports VALRIVIA.Framework.Collections

Namespace Entity
''' <summary>
''' JointSetting を格納するコレクションです．
''' </summary>
''' <remarks></remarks>
Public Class JointSettingCollection
    Inherits GenericCollection(Of JointSetting)
    Implements ICloneable

#Region " 定数 "

    ''' <summary>
    ''' The number handed out when the collection is empty.
    ''' </summary>
    Private Const StartNo As Integer = 10000

#End Region

#Region " コンストラクタ "

    Public Sub New()
    End Sub

#End Region

#Region " メソッド "

    ''' <summary>
    ''' A linear scan that returns the first item with a matching No, or Nothing when none matches.
    ''' </summary>
    Public Function GetJointSetting(ByVal no As Integer) As JointSetting
        For Each item As JointSetting In Me
            If item.No = no Then Return item
        Next
        Return Nothing
    End Function

    Public Function GetNewUnitNo() As Integer
        Dim result As Integer = 0
        Dim buffer As New JointSettingCollection()
        buffer.AddRange(Me.ToArray())

        If buffer.Count = 0 Then
            result = StartNo
        Else
            buffer.Sort()
            ' After sorting, the last item has the largest No, so Nos 10000, 10003 and 10001 yield
            ' 10004. When items exist StartNo plays no part, so a lone No of 5 yields 6.
            result = buffer(buffer.Count - 1).No + 1
        End If

        Return result
    End Function

    Public Sub [RemoveNo](ByVal [no] As Integer)
        ' Only the first match is removed; Exit For stops the scan right after RemoveAt, before a
        ' shifted index could be read.
        For index As Integer = 0 To Me.Count - 1
            If Me.Item(index).No = [no] Then
                Me.RemoveAt(index)
                Exit For
            End If
        Next
    End Sub

    Public Sub RemoveByOutdoorNo(ByVal outdoorNo As Integer)
        Dim beforeOffset As Integer = 0
        ' The For bound is fixed at the starting Count and each removal shifts later items left,
        ' so beforeOffset is subtracted to stay on the same item. For outdoor numbers 1, 1, 2 with
        ' outdoorNo 1, steps 0, 1 and 2 all read position 0.
        For index As Integer = 0 To Me.Count - 1
            If Me.Item(index - beforeOffset).DrawOutdoorUnitNo = outdoorNo Then
                Me.RemoveAt(index - beforeOffset)
                beforeOffset += 1
            End If
        Next
    End Sub

    Public Shadows Function Clone() As JointSettingCollection
        Return DirectCast(Me.CloneableClone(), JointSettingCollection)
    End Function

#Region " ICloneable "
    Private Function CloneableClone() As Object Implements ICloneable.Clone
        Dim result As New JointSettingCollection
        Dim item As JointSetting
        For Each item In Me
            ' Each item is added as returned by its own JointSetting.Clone, not as the reference
            ' held here.
            result.Add(item.Clone)
        Next
        Return result
    End Function
#End Region

#End Region

End Class
End Namespace
