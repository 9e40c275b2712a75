Namespace Entity

  ''' <summary>
  ''' 截取区分对象。
  ''' </summary>
  ''' <remarks></remarks>
  Public Class TruncateEntity

#Region " Constructor "

    Public Sub New()
    End Sub

#End Region

#Region "Group"

    ''' <summary>
    ''' Group 0 is the default, so an unset entry matches GetEntity(0).
    ''' </summary>
    Private _group As Integer = 0
    ''' <summary>
    ''' 截取区分（Truncate Group）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Group() As Integer
      Get
        Return _group
      End Get
      Set(value As Integer)
        _group = value
      End Set
    End Property

#End Region

#Region "Name"

    ''' <summary>
    ''' Starts empty until set.
    ''' </summary>
    Private _name As String = String.Empty
    ''' <summary>
    ''' 截取区分名称（Truncate Name）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(value As String)
        _name = value
      End Set
    End Property

#End Region

  End Class

End Namespace
