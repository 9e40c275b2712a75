Namespace Attribute
    ''' <summary>
    ''' Marks a non-public Sub(args As Object()) of an AbstractInvoker subclass as the handler of a
    ''' script step. AbstractInvoker.Invoke calls the method whose Identifier matches.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False, Inherited:=False)> _
    Public NotInheritable Class InvokeAttribute
        Inherits System.Attribute

        Private ReadOnly _identifier As String

        ''' <summary>呼び出し識別子を取得します。</summary>
        Public ReadOnly Property Identifier() As String
            Get
                Return _identifier
            End Get
        End Property

        Public Sub New(ByVal identifier As String)
            _identifier = identifier
        End Sub

    End Class
End Namespace
