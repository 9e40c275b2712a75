' Base class that finds its subclasses' non-public methods marked with InvokeAttribute and lets
' callers run them by identifier through Invoke. It also raises process-state, status,
' action-executing and action-executed events. When SynchronizingObject is set, these are
' marshalled onto that object's thread. ActionExecuting lets handlers cancel a script action: its
' dispatcher waits for the handlers so the caller sees their Cancel decision, and the ByRef
' overload copies that decision back. Load is an empty hook for subclasses to override.
Imports System.Reflection
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Scripts

Namespace Controller
    Public MustInherit Class AbstractInvoker
        Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke
        Private _processStateChanged As ProcessStateChangedEventHandler
        Private _statusChanged As StatusChangedEventHandler
        Private _actionExecuting As EventHandler(Of Midarel.Net.Scripts.ActionCancelEventArgs)
        Private _actionExecution As ActionExecutionEventHandler
        ''' <summary>
        ''' Maps each InvokeAttribute identifier to a delegate bound to this instance. It is filled
        ''' once by the constructor and only read afterwards.
        ''' </summary>
        Private _invokeMethods As Dictionary(Of String, Action(Of Object()))

        Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
                _synchronizingObject = value
            End Set
        End Property

        Public Custom Event ProcessStateChanged As ProcessStateChangedEventHandler
            AddHandler(ByVal value As ProcessStateChangedEventHandler)
                _processStateChanged = DirectCast([Delegate].Combine(_processStateChanged, value), ProcessStateChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As ProcessStateChangedEventHandler)
                _processStateChanged = DirectCast([Delegate].Remove(_processStateChanged, value), ProcessStateChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ProcessStateChangedEventArgs)
                If (_processStateChanged IsNot Nothing) Then
                    _processStateChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Custom Event StatusChanged As StatusChangedEventHandler
            AddHandler(ByVal value As StatusChangedEventHandler)
                _statusChanged = DirectCast([Delegate].Combine(_statusChanged, value), StatusChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As StatusChangedEventHandler)
                _statusChanged = DirectCast([Delegate].Remove(_statusChanged, value), StatusChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As StatusChangedEventArgs)
                If (_statusChanged IsNot Nothing) Then
                    _statusChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Custom Event ActionExecuting As EventHandler(Of Midarel.Net.Scripts.ActionCancelEventArgs)
            AddHandler(ByVal value As EventHandler(Of Midarel.Net.Scripts.ActionCancelEventArgs))
                _actionExecuting = DirectCast([Delegate].Combine(_actionExecuting, value), EventHandler(Of Midarel.Net.Scripts.ActionCancelEventArgs))
            End AddHandler
            RemoveHandler(ByVal value As EventHandler(Of Midarel.Net.Scripts.ActionCancelEventArgs))
                _actionExecuting = DirectCast([Delegate].Remove(_actionExecuting, value), EventHandler(Of Midarel.Net.Scripts.ActionCancelEventArgs))
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As Midarel.Net.Scripts.ActionCancelEventArgs)
                If (_actionExecuting IsNot Nothing) Then
                    _actionExecuting.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Custom Event ActionExecution As ActionExecutionEventHandler
            AddHandler(ByVal value As ActionExecutionEventHandler)
                _actionExecution = DirectCast([Delegate].Combine(_actionExecution, value), ActionExecutionEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As ActionExecutionEventHandler)
                _actionExecution = DirectCast([Delegate].Remove(_actionExecution, value), ActionExecutionEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ActionExecutionEventArgs)
                If (_actionExecution IsNot Nothing) Then
                    _actionExecution.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        ''' <summary>
        ''' Reflects over the runtime type's non-public instance methods, so the handlers a subclass
        ''' declares are found from the base constructor. Only the first InvokeAttribute on a method
        ''' is used. When two methods share an identifier, the first one GetMethods returns wins and
        ''' the other is ignored silently. Each marked method must fit Action(Of Object()), that is
        ''' a Sub taking one Object array, or CreateDelegate throws and construction fails.
        ''' </summary>
        Public Sub New()
            _invokeMethods = New Dictionary(Of String, Action(Of Object()))

            Dim methods As MethodInfo() = Me.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic)
            For i As Integer = 0 To methods.Length - 1
                Dim method As MethodInfo = methods(i)
                Dim invokeAttributes As Midarel.Attribute.InvokeAttribute() = DirectCast(method.GetCustomAttributes(GetType(Midarel.Attribute.InvokeAttribute), False), Midarel.Attribute.InvokeAttribute())

                If (invokeAttributes.Length <> 0) Then
                    Dim invokeAttribute As Midarel.Attribute.InvokeAttribute = invokeAttributes(0)

                    If (Not _invokeMethods.ContainsKey(invokeAttribute.Identifier)) Then
                        _invokeMethods.Add(invokeAttribute.Identifier, DirectCast([Delegate].CreateDelegate(GetType(Action(Of Object())), Me, method), Action(Of Object())))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' An empty extension point for subclasses.
        ''' </summary>
        Public Overridable Sub Load()
        End Sub

        ''' <summary>
        ''' An identifier with no registered method is ignored without error. args reaches the
        ''' handler as its single array parameter.
        ''' </summary>
        Public Sub Invoke(ByVal identifier As String, ByVal args As Object())
            If (_invokeMethods.ContainsKey(identifier)) Then
                _invokeMethods(identifier).Invoke(args)
            End If
        End Sub

        ''' <summary>
        ''' These overloads only build ProcessStateChangedEventArgs and pass them to the dispatcher
        ''' below.
        ''' </summary>
        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState)
            Call OnProcessStateChange(state, String.Empty)
        End Sub

        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String)
            Call OnProcessStateChange(New ProcessStateChangedEventArgs(state, message))
        End Sub

        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal ex As Exception)
            Call OnProcessStateChange(New ProcessStateChangedEventArgs(state, ex))
        End Sub

        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String, ByVal ex As Exception)
            Call OnProcessStateChange(New ProcessStateChangedEventArgs(state, message, ex))
        End Sub

        ''' <summary>
        ''' Does nothing without subscribers. BeginInvoke queues the handlers on the synchronizing
        ''' object's thread and returns without waiting.
        ''' </summary>
        Protected Overloads Overridable Sub OnProcessStateChange(ByVal e As ProcessStateChangedEventArgs)
            If (_processStateChanged IsNot Nothing) Then
                If (_synchronizingObject IsNot Nothing) Then
                    _synchronizingObject.BeginInvoke(_processStateChanged, New Object() {Me, e})
                Else
                    _processStateChanged.Invoke(Me, e)
                End If
            End If
        End Sub

        Protected Overloads Overridable Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice)
            Call OnStatusChanged(New StatusChangedEventArgs(eventType, server, Nothing))
        End Sub

        Protected Overloads Overridable Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice, ByVal exception As Exception)
            Call OnStatusChanged(New StatusChangedEventArgs(eventType, server, exception))
        End Sub

        ''' <summary>
        ''' Posts status changes asynchronously, the same way as process-state changes.
        ''' </summary>
        Protected Overloads Overridable Sub OnStatusChanged(ByVal e As StatusChangedEventArgs)
            If (_statusChanged IsNot Nothing) Then
                If (_synchronizingObject IsNot Nothing) Then
                    _synchronizingObject.BeginInvoke(_statusChanged, New Object() {Me, e})
                Else
                    _statusChanged.Invoke(Me, e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Passes in the caller's current cancel value as the starting state, so a handler can both
        ''' read it and change it.
        ''' </summary>
        Protected Overloads Overridable Sub OnActionExecuting(ByVal device As INetDevice, ByVal action As ActionEntity, ByRef cancel As Boolean)
            Dim e As New Midarel.Net.Scripts.ActionCancelEventArgs(device, action, cancel)
            Call OnActionExecuting(e)
            ' Hands the handlers' decision back to the caller.
            cancel = e.Cancel
        End Sub

        ''' <summary>
        ''' The indefinite wait after BeginInvoke blocks the calling thread until the handlers have
        ''' run on the synchronizing object's thread. That way any Cancel they set is visible once
        ''' this returns.
        ''' </summary>
        Protected Overloads Overridable Sub OnActionExecuting(ByVal e As Midarel.Net.Scripts.ActionCancelEventArgs)
            If (_actionExecuting IsNot Nothing) Then
                If (_synchronizingObject IsNot Nothing) Then
                    _synchronizingObject.BeginInvoke(_actionExecuting, New Object() {Me, e}).AsyncWaitHandle.WaitOne(-1, False)
                Else
                    _actionExecuting.Invoke(Me, e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' This method is not overridable. It uses the synchronous Invoke, so the handlers have
        ''' finished before the caller goes on.
        ''' </summary>
        Protected Sub OnActionExecution(ByVal device As INetDevice, ByVal action As ActionEntity, ByVal exception As Exception)
            If (_actionExecution IsNot Nothing) Then
                If (_synchronizingObject IsNot Nothing) Then
                    _synchronizingObject.Invoke(_actionExecution, New Object() {Me, New ActionExecutionEventArgs(device, action, exception)})
                Else
                    _actionExecution.Invoke(Me, New ActionExecutionEventArgs(device, action, exception))
                End If
            End If
        End Sub

    End Class
End Namespace
