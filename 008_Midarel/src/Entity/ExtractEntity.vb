Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework
Namespace Entity
  ''' <summary>
  ''' Typed collection of ExtractEntity items built on GenericCollection; it adds no members of its
  ''' own.
  ''' </summary>
  Public Class ExtractCollection
    Inherits GenericCollection(Of ExtractEntity)
  End Class


  ''' <summary>
  ''' A named extract condition. OperatorType starts as And until it is assigned.
  ''' </summary>
  Public Class ExtractEntity
    Inherits AbstractEntity

    ''' <summary>
    ''' Starts empty rather than Nothing, so Name can be read and compared before it is first
    ''' assigned.
    ''' </summary>
    Private _name As String = String.Empty
    Private _operatorType As OperatorType = OperatorType.And

    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property


    ''' <summary>
    ''' The property is named like its enum type, but OperatorType.And in the field initializer
    ''' above still resolves to the enum member.
    ''' </summary>
    Public Property OperatorType() As OperatorType
      Get
        Return _operatorType
      End Get
      Set(ByVal value As OperatorType)
        _operatorType = value
      End Set
    End Property


  End Class
End Namespace
