' Holds the POP mail server login settings (user ID, password, authentication method and
' connection security) on top of the address and port fields inherited from
' MailServerSettingEntity. Clone builds a new instance and copies both sets of values, and the
' ICloneable implementation returns that same copy.
Namespace Entity
    Public Class PopServerSetting
        Inherits MailServerSettingEntity
        Implements ICloneable

        ''' <summary>
        ''' Starts both strings empty, matching their "" DefaultValue so XmlSerializer omits them
        ''' until they are set, and starts both enums at None.
        ''' </summary>
        Public Sub New()
            Me._UserID = ""
            Me._Password = ""
            Me._Authentication = PopAuthenticationMethod.None
            Me._UseConnectionSecurity = MailServerConnectionSecurity.None
        End Sub

        Private _UserID As String
        Private _Password As String
        Private _Authentication As PopAuthenticationMethod
        Private _UseConnectionSecurity As MailServerConnectionSecurity

        <System.ComponentModel.DefaultValue("")> _
        Public Property UserID() As String
            Get
                Return Me._UserID
            End Get
            Set(ByVal value As String)
                Me._UserID = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue("")> _
        Public Property Password() As String
            Get
                Return Me._Password
            End Get
            Set(ByVal value As String)
                Me._Password = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0)> _
        Public Property Authentication() As PopAuthenticationMethod
            Get
                Return Me._Authentication
            End Get
            Set(ByVal value As PopAuthenticationMethod)
                Me._Authentication = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0)> _
        Public Property UseConnectionSecurity() As MailServerConnectionSecurity
            Get
                Return Me._UseConnectionSecurity
            End Get
            Set(ByVal value As MailServerConnectionSecurity)
                Me._UseConnectionSecurity = value
            End Set
        End Property

        ''' <summary>
        ''' Inherited values are copied only for IPAddress, PortNumber and PortNumberCustomize,
        ''' together with the four properties declared here.
        ''' </summary>
        Public Function Clone() As PopServerSetting
            Dim ret As New PopServerSetting
            ret.IPAddress = Me.IPAddress
            ret.PortNumber = Me.PortNumber
            ret.PortNumberCustomize = Me.PortNumberCustomize
            ret.UserID = Me.UserID
            ret.Password = Me.Password
            ret.Authentication = Me.Authentication
            ret.UseConnectionSecurity = Me.UseConnectionSecurity
            Return ret
        End Function

        ''' <summary>
        ''' Private, so the typed Clone is the public entry; casting to ICloneable reaches the same
        ''' copy.
        ''' </summary>
        Private Function CopyableClone() As Object Implements System.ICloneable.Clone
            Return Me.Clone
        End Function

    End Class
End Namespace
