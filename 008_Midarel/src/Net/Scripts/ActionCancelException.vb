' Script exception type that carries an action by handing it to the ScriptException constructor.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Net.Scripts

Namespace Net.Scripts
    Public Class ActionCancelException
        Inherits ScriptException

        Public Sub New(ByVal action As ActionEntity)
            MyBase.New(action)
        End Sub
    End Class
End Namespace
