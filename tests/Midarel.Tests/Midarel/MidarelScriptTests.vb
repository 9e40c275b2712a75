Imports Midarel.Attribute
Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.Net.Scripts
Imports VALRIVIA.Framework.Net.Scripts
Imports VALRIVIA.Framework.Serialization

''' <summary>
''' The script file (devices, scripts, truncate groups) and the invoker base that runs its steps
''' by identifier.
''' </summary>
Public Class MidarelScriptTests

    ''' <summary>
    ''' Records each step the invoker dispatches to it, so the tests can see which attributed
    ''' methods the base class found and in what order.
    ''' </summary>
    Private Class StepInvoker
        Inherits AbstractInvoker

        ''' <summary>
        ''' Filled in dispatch order; the dispatch test compares the whole list, so a step called
        ''' twice or out of order fails it.
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)

        <Invoke("backup_manufacture")>
        Private Sub BackupManufacture(ByVal args As Object())
            ' The first argument is the action's Request, which is how "backup:get *.rp_" turns up
            ' in the expected list.
            Calls.Add("backup:" & CStr(args(0)))
        End Sub

        ''' <summary>
        ''' A Protected method with the attribute is dispatched as well as the Private one above.
        ''' </summary>
        <Invoke("check_exists")>
        Protected Sub CheckExists(ByVal args As Object())
            Calls.Add("check")
        End Sub

        ''' <summary>Public methods are not registered, even with the attribute.</summary>
        <Invoke("public_step")>
        Public Sub PublicStep(ByVal args As Object())
            Calls.Add("public")
        End Sub

        ''' <summary>
        ''' Raises ActionExecuting through OnActionExecuting with cancel starting False; any handler
        ''' may set Cancel, and the result is True only when none did.
        ''' </summary>
        Public Function AskToRun(ByVal action As ActionEntity) As Boolean
            Dim cancel As Boolean = False
            OnActionExecuting(New ServerEntity("ts"), action, cancel)
            Return Not cancel
        End Function
    End Class

    <Fact>
    Public Sub ScriptFileGivesTheDeviceItsScriptsAndTruncateGroups()
        Dim command As Command = New XmlFileSerializer(Of Command)().Deserialize(MidarelTestData.DataPath("Command.xml"))

        Dim device As DeviceEntity = command.GetDevice(SystemTypes.TouchScreen, ServerTypes.WebServer)
        Assert.Equal("backup_manufacture", device.ScriptCollection(0).ActionCollection(0).Identifier)
        Assert.Equal("alarm", device.TruncateCollection.GetEntity(2).Name)
        ' Group 4 is not in the file, so the lookup gives Nothing rather than throwing.
        Assert.Null(device.TruncateCollection.GetEntity(4))
        Assert.Empty(command.GetDevice(SystemTypes.TouchScreen, ServerTypes.Gateway).ScriptCollection)
        ' A system and server pair with no device in the file gives Nothing.
        Assert.Null(command.GetDevice(SystemTypes.Compliant, ServerTypes.WebServer))
        Assert.Equal(SystemTypes.TouchScreen, command.DeviceCollection.GetEntity(SystemTypes.TouchScreen).SystemType)
    End Sub

    <Fact>
    Public Sub InvokerDispatchesEachScriptStepToTheMethodWithItsIdentifier()
        Dim command As Command = New XmlFileSerializer(Of Command)().Deserialize(MidarelTestData.DataPath("Command.xml"))
        Dim invoker As New StepInvoker()

        For Each action As ActionEntity In command.GetDevice(SystemTypes.TouchScreen, ServerTypes.WebServer).ScriptCollection(0).ActionCollection
            ' Every step gets its Request as the single argument, matching how the attributed
            ' methods read args(0).
            invoker.Invoke(action.Identifier, New Object() {action.Request})
        Next
        ' Neither the public step nor an unknown identifier throws; both are left out of the
        ' dispatch, as the list below shows.
        invoker.Invoke("public_step", New Object() {Nothing})
        invoker.Invoke("unknown", New Object() {Nothing})

        Assert.Equal({"backup:get *.rp_", "check"}, invoker.Calls)
    End Sub

    <Fact>
    Public Sub ActionExecutingHandlersCanCancelTheStep()
        Dim invoker As New StepInvoker()
        Dim action As New ActionEntity() With {.Identifier = "check_exists"}
        Assert.True(invoker.AskToRun(action))

        ' The handler cancels only the step with identifier check_exists, so the later "other"
        ' step still runs.
        AddHandler invoker.ActionExecuting, Sub(sender As Object, e As ActionCancelEventArgs) e.Cancel = (e.Action.Identifier = "check_exists")
        Assert.False(invoker.AskToRun(action))
        Assert.True(invoker.AskToRun(New ActionEntity() With {.Identifier = "other"}))
    End Sub

End Class
