Namespace Entity
    ''' <summary>
    ''' 室外接続設定情報（冷媒配管API）. Defaults for the indoor units connected to an outdoor unit,
    ''' copied in place by OutdoorSetting.CopyFrom. No caller reads a member yet.
    ''' </summary>
    Public Class IndoorConnectingDefaults
        Implements ICloneable

        Public Sub CopyFrom(ByVal source As IndoorConnectingDefaults)
        End Sub

        Public Function Clone() As IndoorConnectingDefaults
            Return DirectCast(Me.CloneableClone(), IndoorConnectingDefaults)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New IndoorConnectingDefaults()
            result.CopyFrom(Me)
            Return result
        End Function

    End Class
End Namespace
