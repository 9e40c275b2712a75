' Estimates the time left for a job from its progress and the time elapsed so far. A Stopwatch
' measures elapsed time, and a Timer raises Updated at each interval; setting Value or WholeValue
' also raises Updated at once. Start runs both, Stop halts both, and Reset clears only the
' stopwatch. Updated goes through SynchronizingObject when one is set and is otherwise raised on
' the calling thread.
Imports System.Timers
Imports System.ComponentModel
Imports System.Diagnostics

Namespace Measurement
    Public Class RemainingWatch

        Private _synchronizingObject As ISynchronizeInvoke

        Public Property SynchronizingObject As ISynchronizeInvoke
            Set(ByVal value As ISynchronizeInvoke)
                _synchronizingObject = value
            End Set
            Get
                Return _synchronizingObject
            End Get
        End Property

        Private _value As Decimal

        '执行的数量
        Public Property Value As Decimal
            Set(ByVal value As Decimal)
                _value = value

                OnUpdated(EventArgs.Empty)
            End Set
            Get
                Return _value
            End Get
        End Property

        Private _wholeValue As Decimal

        '总量
        Public Property WholeValue As Decimal
            Set(ByVal value As Decimal)
                _wholeValue = value

                OnUpdated(EventArgs.Empty)
            End Set
            Get
                Return _wholeValue
            End Get
        End Property

        '预计剩余毫秒
        Public ReadOnly Property EstimatedMilliseconds As Long
            Get
                ' -1 means no estimate yet and avoids dividing by zero before any progress is
                ' reported.
                If _value = 0 Then
                    Return -1
                Else
                    ' Linear extrapolation of time per unit times units left: 2000 ms for 25 of
                    ' 100 gives 2000 / 25 * 75 = 6000 ms.
                    Return _stopwatch.ElapsedMilliseconds / _value * (_wholeValue - _value)
                End If
            End Get
        End Property

        Protected Sub Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
            Dim wasSet As Boolean
            ' System.Timers.Timer can fire Elapsed again on another pool thread while a tick is
            ' still running, so this flag makes an overlapping tick skip.
            SyncLock _tickLock
                wasSet = _isStoped
                _isStoped = True
            End SyncLock

            If Not wasSet Then
                Try
                    OnUpdated(e)

                Finally
                    ' Cleared in Finally so that one failing handler does not block every later
                    ' tick.
                    _isStoped = False
                End Try
            End If
        End Sub

        Public Event Updated As EventHandler

        Private ReadOnly _stopwatch As New Stopwatch
        Private ReadOnly _timer As Timer
        ''' <summary>
        ''' True only while a timer tick is running OnUpdated; Stop does not change it.
        ''' </summary>
        Private _isStoped As Boolean = False
        Private ReadOnly _tickLock As New Object

        '间隔触发事件
        Public Sub New(ByVal interval As Double)
            _stopwatch = New Stopwatch

            _timer = New Timer(interval)
            AddHandler _timer.Elapsed, AddressOf Elapsed
        End Sub

        Public Sub Start()
            ' The guards make repeated Start calls harmless, and a stopped stopwatch resumes
            ' adding to its earlier elapsed time.
            If _timer.Enabled = False Then
                _timer.Start()
            End If

            If _stopwatch.IsRunning = False Then
                _stopwatch.Start()
            End If
        End Sub

        Public Sub [Stop]()
            _timer.Stop()
            _stopwatch.Stop()
        End Sub

        Public Sub Reset()
            ' Stopwatch.Reset also stops the stopwatch, so Start must be called again to resume
            ' measuring; the timer keeps firing.
            _stopwatch.Reset()
        End Sub

        Protected Sub OnUpdated(ByVal e As EventArgs)
            If UpdatedEvent IsNot Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    ' Invoke blocks until the handler has run on the synchronizing object's
                    ' thread, such as a form's UI thread.
                    _synchronizingObject.Invoke(UpdatedEvent, New Object() {Me, e})
                Else
                    UpdatedEvent(Me, e)
                End If
            End If
        End Sub

    End Class
End Namespace
