' Holds a device collection and two small flag entities that are written as XML attributes, each
' supporting copying and value comparison. ControlForeignDeviceCollection finds items by binary
' search, so it must be kept sorted in the order of the element type's default comparer. Its Clone
' builds a new list from each item's own Clone. ControlObjectStatusEntity and
' ControlObjectLimitEntity each carry two Boolean flags, and their Equals, GetHashCode and Clone
' work from those two flags only.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Collections.Generic
Imports VALRIVIA.Framework

Namespace Entity

  Public Class ControlForeignDeviceCollection
    Inherits List(Of ControlForeignDeviceEntity)
    Implements ICloneable


    ''' <summary>
    ''' Returns the stored item that compares equal to target, or Nothing when there is none;
    ''' because BinarySearch is used, a list not sorted by the default comparer can miss an item
    ''' that is present.
    ''' </summary>
    Public Overloads Function GetEntity(ByVal target As ControlForeignDeviceEntity) As ControlForeignDeviceEntity

      Dim retInt As Integer = BinarySearch(target)

      ' BinarySearch returns the bitwise complement of the insertion point when nothing matches,
      ' which is always negative, so zero or more means a hit.
      If retInt > -1 Then
        GetEntity = Item(retInt)
      Else
        GetEntity = Nothing
      End If

    End Function

    Public Overloads Function Clone() As ControlForeignDeviceCollection
      Return DirectCast(Me.CloneableClone, ControlForeignDeviceCollection)
    End Function

    ''' <summary>
    ''' The new collection holds each item's Clone result in source order rather than the same item
    ''' references.
    ''' </summary>
    Protected Function CloneableClone() As Object Implements ICloneable.Clone
      Dim retValue As New ControlForeignDeviceCollection()

      Dim currentItem As ControlForeignDeviceEntity
      For Each currentItem In Me
        retValue.Add(currentItem.Clone)
      Next

      Return retValue
    End Function
  End Class

  Public Class ControlObjectStatusEntity
    Implements ICloneable, IEquatable(Of ControlObjectStatusEntity)

    Private _INALARM As Boolean = False
    Private _FAULT As Boolean = False

    ''' <summary>
    ''' With DefaultValue(False), XmlSerializer leaves the attribute out while the flag is False, so
    ''' only set flags appear in the XML.
    ''' </summary>
    <XmlAttribute(), DefaultValue(False)> _
    Public Property INALARM() As Boolean
      Get
        Return _INALARM
      End Get
      Set(ByVal value As Boolean)
        _INALARM = value
      End Set
    End Property

    <XmlAttribute(), DefaultValue(False)> _
    Public Property FAULT() As Boolean
      Get
        Return _FAULT
      End Get
      Set(ByVal value As Boolean)
        _FAULT = value
      End Set
    End Property

    Public Overloads Function Clone() As ControlObjectStatusEntity
      Return DirectCast(Me.CloneableClone, ControlObjectStatusEntity)
    End Function

    Protected Function CloneableClone() As Object Implements ICloneable.Clone
      Return New ControlObjectStatusEntity With { _
      .INALARM = Me.INALARM, _
      .FAULT = Me.FAULT}
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' TryCast yields Nothing for Nothing or any other type, and the typed overload turns that
      ' into False.
      Return Me.Equals(TryCast(obj, ControlObjectStatusEntity))
    End Function

    Public Overloads Function Equals(ByVal other As ControlObjectStatusEntity) As Boolean Implements IEquatable(Of ControlObjectStatusEntity).Equals
      If other Is Nothing Then
        Return False
      End If
      Return (Me.INALARM.Equals(other.INALARM) AndAlso Me.FAULT.Equals(other.FAULT))
    End Function

    Public Overrides Function GetHashCode() As Integer
      ' Boolean hashes are 1 for True and 0 for False, so both flags set gives 1 Xor 1 = 0, the
      ' same hash as both clear; equal objects still share a hash.
      Return Me.INALARM.GetHashCode Xor Me.FAULT.GetHashCode
    End Function

  End Class

  Public Class ControlObjectLimitEntity
    Implements ICloneable, IEquatable(Of ControlObjectLimitEntity)

    Private _lowLimitEnable As Boolean = False
    Private _highLimitEnable As Boolean = False

    ''' <summary>
    ''' Written as attribute "low" rather than the property name, paired with "high" below.
    ''' </summary>
    <XmlAttribute("low"), DefaultValue(False)> _
    Public Property lowLimitEnable() As Boolean
      Get
        Return _lowLimitEnable
      End Get
      Set(ByVal value As Boolean)
        _lowLimitEnable = value
      End Set
    End Property

    <XmlAttribute("high"), DefaultValue(False)> _
    Public Property highLimitEnable() As Boolean
      Get
        Return _highLimitEnable
      End Get
      Set(ByVal value As Boolean)
        _highLimitEnable = value
      End Set
    End Property

    Public Overloads Function Clone() As ControlObjectLimitEntity
      Return DirectCast(Me.CloneableClone, ControlObjectLimitEntity)
    End Function

    Protected Function CloneableClone() As Object Implements ICloneable.Clone
      Return New ControlObjectLimitEntity With { _
             .lowLimitEnable = Me.lowLimitEnable, _
             .highLimitEnable = Me.highLimitEnable}
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      Return Me.Equals(TryCast(obj, ControlObjectLimitEntity))
    End Function

    Public Overloads Function Equals(ByVal other As ControlObjectLimitEntity) As Boolean Implements IEquatable(Of ControlObjectLimitEntity).Equals
      If other Is Nothing Then
        Return False
      End If

      Return (Me.lowLimitEnable.Equals(other.lowLimitEnable) AndAlso Me.highLimitEnable.Equals(other.highLimitEnable))
    End Function

    Public Overrides Function GetHashCode() As Integer
      Return Me.lowLimitEnable.GetHashCode Xor Me.highLimitEnable.GetHashCode
    End Function
  End Class

End Namespace
