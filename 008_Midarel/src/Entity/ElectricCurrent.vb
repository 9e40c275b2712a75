' Holds the protection device sizes and wire sizes for the outdoor and indoor sides of an
' electrical supply. Clone returns a new instance built by the base entity's ShallowClone.
' CopyFrom instead overwrites this instance's values in place from another instance.
Imports System.ComponentModel

Namespace Entity
    Public Class ElectricCurrent : Inherits VALRIVIA.Framework.AbstractEntity

        ''' <summary>
        ''' 室外側保護装置サイズ
        ''' </summary>
        <DefaultValue(0.0)> _
        Public Property OutdoorProtectionDeviceSize() As Double = 0
        ''' <summary>
        ''' 室外側配線サイズ
        '''  </summary>
        <DefaultValue("")> _
        Public Property OutdoorWireSize() As String = String.Empty
        ''' <summary>
        ''' 室内側保護装置サイズ
        ''' </summary>
        <DefaultValue(0.0)> _
        Public Property IndoorProtectionDeviceSize() As Double = 0
        ''' <summary>
        ''' 室内側配線サイズ
        ''' </summary>
        <DefaultValue("")> _
        Public Property IndoorWireSize() As String = String.Empty

        Public Shadows Function Clone() As ElectricCurrent
            Return DirectCast(MyBase.ShallowClone(), ElectricCurrent)
        End Function

        ''' <summary>
        ''' Writes the auto-property backing fields directly. The source's members are read without
        ''' a check, so source must not be Nothing.
        ''' </summary>
        Public Sub CopyFrom(ByVal source As ElectricCurrent)
            _outdoorProtectionDeviceSize = source.OutdoorProtectionDeviceSize
            _outdoorWireSize = source.OutdoorWireSize
            _indoorProtectionDeviceSize = source.IndoorProtectionDeviceSize
            _indoorWireSize = source._indoorWireSize
        End Sub

    End Class
End Namespace
