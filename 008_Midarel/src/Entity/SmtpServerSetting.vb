' Holds the settings for an SMTP server. It adds an authentication method and a
' connection-security mode to the mail-server settings it inherits. The constructor sets both of
' these to the same values named in their DefaultValue attributes. Clone builds a new instance
' field by field, and the ICloneable implementation hands back that same typed copy.
Imports valriviaFramework.Common
Imports valriviaFramework.Net

Namespace Entity
    Public Class SmtpServerSetting
        Inherits MailServerSettingEntity
        Implements ICloneable

        Private _Authentication As SmtpAuthenticationMethod
        <System.ComponentModel.DefaultValue(SmtpAuthenticationMethod.Auto)> _
        Public Property Authentication() As SmtpAuthenticationMethod
            Get
                Return Me._Authentication
            End Get
            Set(ByVal Value As SmtpAuthenticationMethod)
                Me._Authentication = Value
            End Set
        End Property

        Private _UseConnectionSecurity As MailServerConnectionSecurity
        <System.ComponentModel.DefaultValue(MailServerConnectionSecurity.None)> _
        Public Property UseConnectionSecurity() As MailServerConnectionSecurity
            Get
                Return Me._UseConnectionSecurity
            End Get
            Set(ByVal Value As MailServerConnectionSecurity)
                Me._UseConnectionSecurity = Value
            End Set
        End Property

        Public Function Clone() As SmtpServerSetting

            ' Only these five properties are carried into the copy, so any property added here or
            ' to the base class must also be listed here or the clone will silently lose it.
            Return New SmtpServerSetting With {.IPAddress = Me.IPAddress, .PortNumber = Me.PortNumber, .PortNumberCustomize = Me.PortNumberCustomize, .Authentication = Me.Authentication, .UseConnectionSecurity = Me.UseConnectionSecurity}

        End Function

        ''' <summary>
        ''' Kept private so that callers working through ICloneable still get an Object, while
        ''' direct callers get the strongly typed Clone.
        ''' </summary>
        Private Function ICloneableClone() As Object Implements System.ICloneable.Clone

            Return Me.Clone

        End Function

        Public Sub New()
            ' These values must stay in step with the DefaultValue attributes above, because
            ' serializers and designers treat a value equal to that attribute as "unchanged".
            Me.Authentication = SmtpAuthenticationMethod.Auto
            Me.UseConnectionSecurity = MailServerConnectionSecurity.None
        End Sub

    End Class

End Namespace
