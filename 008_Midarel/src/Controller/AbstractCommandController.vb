' Base class for controllers that report process state, progress, script action execution and
' device status changes. Each event keeps its subscribers in a protected delegate field.
' Subclasses call the On… overloads, which build the event arguments and pass them to one
' dispatcher per event. When SynchronizingObject is set, each dispatcher marshals the handlers
' onto that object's thread instead of running them on the caller's thread. Action execution waits
' for its handlers to finish, while the other events are posted without waiting.
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Scripts

Namespace Controller
    Public MustInherit Class AbstractCommandController
        ''' <summary>
        ''' When set, every On… dispatcher routes handler calls through this object. When it is
        ''' Nothing, handlers run on the thread that raised the event.
        ''' </summary>
        Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke

        Private _messages As Dictionary(Of String, String)

        ''' <summary>
        ''' The delegate fields are Protected, so subclasses can test for subscribers or invoke the
        ''' handlers directly.
        ''' </summary>
        Protected _processStateChanged As ProcessStateChangedEventHandler

        Protected _progressChanged As ProgressChangedEventHandler

        Protected _actionExecution As ActionExecutionEventHandler

        Protected _statusChanged As StatusChangedEventHandler


        Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
                _synchronizingObject = value
            End Set
        End Property

        Public Property Messages() As Dictionary(Of String, String)
            Get
                Return _messages
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                _messages = value
            End Set
        End Property


        ''' <summary>
        ''' The accessors keep the combined delegate in _processStateChanged. A RaiseEvent statement
        ''' runs the handlers on the current thread with the sender it is given, whereas
        ''' OnProcessStateChange marshals and always passes Me.
        ''' </summary>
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

        Public Custom Event ProgressChanged As ProgressChangedEventHandler
            AddHandler(ByVal value As ProgressChangedEventHandler)
                _progressChanged = DirectCast([Delegate].Combine(_progressChanged, value), ProgressChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As ProgressChangedEventHandler)
                _progressChanged = DirectCast([Delegate].Remove(_progressChanged, value), ProgressChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
                If (_progressChanged IsNot Nothing) Then
                    _progressChanged.Invoke(sender, e)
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


        ''' <summary>
        ''' The simpler overloads fill in an empty message or the exception and end in the overload
        ''' that takes the event arguments.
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
        ''' Does nothing when there are no subscribers. BeginInvoke only queues the call, so this
        ''' returns before the handlers run and does not surface their exceptions here.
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

        ''' <summary>
        ''' The percentage is passed on unchecked, so any range checking is left to the handlers.
        ''' </summary>
        Protected Overloads Overridable Sub OnProgressChange(ByVal percentage As Integer)
            Call OnProgressChange(percentage, String.Empty)
        End Sub

        Protected Overloads Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
            Call OnProgressChange(New ProgressChangedEventArgs(percentage, message))
        End Sub

        Protected Overloads Overridable Sub OnProgressChange(ByVal e As ProgressChangedEventArgs)
            If (_progressChanged IsNot Nothing) Then
                If (_synchronizingObject IsNot Nothing) Then
                    _synchronizingObject.BeginInvoke(_progressChanged, New Object() {Me, e})
                Else
                    _progressChanged.Invoke(Me, e)
                End If
            End If
        End Sub

        Protected Overloads Overridable Sub OnActionExecution(ByVal device As INetDevice, ByVal action As ActionEntity)
            Call OnActionExecution(New ActionExecutionEventArgs(device, action))
        End Sub

        Protected Overloads Overridable Sub OnActionExecution(ByVal device As INetDevice, ByVal action As ActionEntity, ByVal exception As Exception)
            Call OnActionExecution(New ActionExecutionEventArgs(device, action, exception))
        End Sub

        ''' <summary>
        ''' Unlike the other dispatchers, this one uses the synchronous Invoke, so every handler has
        ''' finished before the method returns.
        ''' </summary>
        Protected Overloads Overridable Sub OnActionExecution(ByVal e As ActionExecutionEventArgs)
            If (_actionExecution IsNot Nothing) Then
                If (_synchronizingObject IsNot Nothing) Then
                    _synchronizingObject.Invoke(_actionExecution, New Object() {Me, e})
                Else
                    _actionExecution.Invoke(Me, e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Status events raised through this overload carry no exception.
        ''' </summary>
        Protected Overloads Overridable Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice)
            Call OnStatusChanged(New StatusChangedEventArgs(eventType, server, Nothing))
        End Sub

        Protected Overloads Overridable Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice, ByVal exception As Exception)
            Call OnStatusChanged(New StatusChangedEventArgs(eventType, server, exception))
        End Sub

        ''' <summary>
        ''' Posts asynchronously through the synchronizing object, like the process-state and
        ''' progress dispatchers.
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

    End Class
End Namespace
