' Carries the device and script action an event concerns, plus the Cancel flag of CancelEventArgs,
' which starts from the constructor's cancel argument.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Scripts
Imports System.ComponentModel

Namespace Net.Scripts
    Public Class ActionCancelEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property Device As INetDevice
        Public ReadOnly Property Action As ActionEntity

        Public Sub New(ByVal device As INetDevice, ByVal action As ActionEntity, ByVal cancel As Boolean)
            MyBase.New(cancel)

            Me.Device = device
            Me.Action = action
        End Sub
    End Class
End Namespace
