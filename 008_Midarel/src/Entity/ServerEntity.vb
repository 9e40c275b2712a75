' Describes a networked server with its addresses, prohibited time slots, backup and download
' schedules, directories, last-run details, notice intervals and version details. ProhibitedTime
' is a five-slot array of times, paired by index with a comma list of "before-after" minute
' margins. Those windows decide whether a time is blocked (IsProhibitedTime), and
' SetDefaultSchedule uses them to push every backup and download schedule entry past them.
' IsRunnable and IsNotifiable choose the daily, weekly or monthly rule from each Scheduling value.
' SetRomInformation reads version lines from a text message, and a string-keyed dictionary holds
' extra runtime parameters.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Net
Imports System.Threading


Namespace Entity
	Public Class ServerEntity
		Inherits AbstractEntity
		Implements INetDevice

		' Fields
		Private _name As String
		Private _address As String
		Private _netmask As String
		Private _gateway As String
		''' <summary>
		''' Slot roles: DailyReport reads slot 1 and UpdateTime joins slots 2 onward. The window
		''' checks consider every non-empty slot, including slot 0.
		''' </summary>
		Private _prohibitedTime As String()
		Private _monthlyReport As String
		Private _autoBackup As Boolean
		Private _backupScheduling As Scheduling
		''' <summary>
		''' Entries 0, 1 and 2 serve the Daily, Weekly and Monthly kinds, which are the positions
		''' IsRunnable and SetDefaultSchedule read. The download schedule is laid out the same way.
		''' </summary>
		Private _backupSchedule As ScheduleEntity()
		Private _autoDownload As Boolean
		Private _downloadScheduling As Scheduling
		Private _downloadSchedule As ScheduleEntity()
		Private _specifiedDirectory As Boolean
		Private _backupDirectory As String
		Private _downloadDirectory As String
		Private _restoreDirectory As String
		Private _outputDirectory As String
		Private _latestBackupTime As Date
		Private _latestBackupSize As Long
		Private _latestDownloadTime As Date
		Private _latestDownloadSize As Long
		Private _operation As Integer
		Private _truncateGroup As Integer
		Private _systemType As SystemTypes
		Private _serverType As ServerTypes
		Private _guid As String
		Private _noticeDays As Integer
		Private _noticeWeek As Integer
		Private _noticeMonth As Integer
		Private _version As String
		Private _release As Date
		Private _isAuto As Boolean
		Private _isRunning As Boolean
		Private _state As Object
		''' <summary>
		''' Free-form values stored by key through GetParameter and SetParameter. The dictionary is
		''' not exposed as a property.
		''' </summary>
		Private _parameter As Dictionary(Of String, Object)
		Private _manualEvent As ManualResetEvent

		' Properties
		Public Property Name As String Implements INetDevice.Name
			Get
				Return Me._name
			End Get
			Set
				Me._name = value
			End Set
		End Property

		Public Property Address As String Implements INetDevice.Address
			Get
				Return Me._address
			End Get
			Set
				Me._address = value
			End Set
		End Property

		Public Property Netmask As String
			Get
				Return Me._netmask
			End Get
			Set
				Me._netmask = value
			End Set
		End Property

		Public Property Gateway As String
			Get
				Return Me._gateway
			End Get
			Set
				Me._gateway = value
			End Set
		End Property

		Public ReadOnly Property DailyReport As String
			Get
				' Throws if ProhibitedTime has been replaced by an array with fewer than two
				' slots.
				Return Me._prohibitedTime(1)
			End Get
		End Property

		Public Property MonthlyReport As String
			Get
				Return Me._monthlyReport
			End Get
			Set
				Me._monthlyReport = value
			End Set
		End Property

		''' <summary>
		''' Skips null or empty slots. For example, slots {"00:00", "", "03:00", "", "05:00"} give
		''' "03:00,05:00", and all-empty slots give the empty string.
		''' </summary>
		Public ReadOnly Property UpdateTime As String
			Get
				Dim times As New List(Of String)

				For num As Integer = 2 To Me._prohibitedTime.Length - 1
					If Not String.IsNullOrEmpty(Me._prohibitedTime(num)) Then
						times.Add(Me._prohibitedTime(num))
					End If
				Next num

				Return String.Join(",", times.ToArray())
			End Get
		End Property

		Public Property ProhibitedTime As String()
			Get
				Return Me._prohibitedTime
			End Get
			Set
				' Stores the caller's array itself, so later edits to that array show up in
				' DailyReport, UpdateTime and both window checks.
				Me._prohibitedTime = value
			End Set
		End Property

		Public Property AutoBackup As Boolean
			Get
				Return Me._autoBackup
			End Get
			Set
				Me._autoBackup = value
			End Set
		End Property

		Public Property BackupScheduling As Scheduling
			Get
				Return Me._backupScheduling
			End Get
			Set
				Me._backupScheduling = value
			End Set
		End Property

		Public Property BackupSchedule As ScheduleEntity()
			Get
				Return Me._backupSchedule
			End Get
			Set
				Me._backupSchedule = value
			End Set
		End Property

		Public Property AutoDownload As Boolean
			Get
				Return Me._autoDownload
			End Get
			Set
				Me._autoDownload = value
			End Set
		End Property

		Public Property DownloadScheduling As Scheduling
			Get
				Return Me._downloadScheduling
			End Get
			Set
				Me._downloadScheduling = value
			End Set
		End Property

		Public Property DownloadSchedule As ScheduleEntity()
			Get
				Return Me._downloadSchedule
			End Get
			Set
				Me._downloadSchedule = value
			End Set
		End Property

		Public Property SpecifiedDirectory As Boolean
			Get
				Return Me._specifiedDirectory
			End Get
			Set
				Me._specifiedDirectory = value
			End Set
		End Property

		Public Property BackupDirectory As String
			Get
				Return Me._backupDirectory
			End Get
			Set
				Me._backupDirectory = value
			End Set
		End Property

		Public Property DownloadDirectory As String
			Get
				Return Me._downloadDirectory
			End Get
			Set
				Me._downloadDirectory = value
			End Set
		End Property

		Public Property RestoreDirectory As String
			Get
				Return Me._restoreDirectory
			End Get
			Set
				Me._restoreDirectory = value
			End Set
		End Property

		Public Property OutputDirectory As String
			Get
				Return Me._outputDirectory
			End Get
			Set
				Me._outputDirectory = value
			End Set
		End Property

		Public Property LatestBackupTime As Date
			Get
				Return Me._latestBackupTime
			End Get
			Set
				Me._latestBackupTime = value
			End Set
		End Property

		Public Property LatestBackupSize As Long
			Get
				Return Me._latestBackupSize
			End Get
			Set
				Me._latestBackupSize = value
			End Set
		End Property

		Public Property LatestDownloadTime As Date
			Get
				Return Me._latestDownloadTime
			End Get
			Set
				Me._latestDownloadTime = value
			End Set
		End Property

		Public Property LatestDownloadSize As Long
			Get
				Return Me._latestDownloadSize
			End Get
			Set
				Me._latestDownloadSize = value
			End Set
		End Property

		''' <summary>
		''' Operation, TruncateGroup and the other XmlIgnore members below are runtime-only. After
		''' loading they hold their constructor or type defaults.
		''' </summary>
		<XmlIgnore()>
		Public Property Operation As Integer
			Get
				Return Me._operation
			End Get
			Set
				Me._operation = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property TruncateGroup As Integer
			Get
				Return Me._truncateGroup
			End Get
			Set
				Me._truncateGroup = value
			End Set
		End Property

		Public Property SystemType As SystemTypes
			Get
				Return Me._systemType
			End Get
			Set
				Me._systemType = value
			End Set
		End Property

		<DefaultValue(GetType(ServerTypes), "None")>
		Public Property ServerType As ServerTypes
			Get
				Return Me._serverType
			End Get
			Set
				Me._serverType = value
			End Set
		End Property

		Public Property Guid As String
			Get
				Return Me._guid
			End Get
			Set
				Me._guid = value
			End Set
		End Property

		Public Property NoticeDays As Integer
			Get
				Return Me._noticeDays
			End Get
			Set
				Me._noticeDays = value
			End Set
		End Property

		Public Property NoticeWeek As Integer
			Get
				Return Me._noticeWeek
			End Get
			Set
				Me._noticeWeek = value
			End Set
		End Property

		Public Property NoticeMonth As Integer
			Get
				Return Me._noticeMonth
			End Get
			Set
				Me._noticeMonth = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property Version As String
			Get
				Return Me._version
			End Get
			Set
				Me._version = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property Release As Date
			Get
				Return Me._release
			End Get
			Set
				Me._release = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property UIVersion As String

		<XmlIgnore()>
		Public Property UIRelease As Date

		<XmlIgnore()>
		Public Property WebVersion As String

		<XmlIgnore()>
		Public Property WebRelease As Date

		<XmlIgnore()>
		Public Property EMVersion As String

		<XmlIgnore()>
		Public Property EMRelease As Date

		<XmlIgnore()>
		Public Property Language As String

		<XmlIgnore()>
		Public Property IsAuto As Boolean
			Get
				Return Me._isAuto
			End Get
			Set
				Me._isAuto = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property IsRunning As Boolean
			Get
				Return Me._isRunning
			End Get
			Set
				Me._isRunning = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property State As Object
			Get
				Return Me._state
			End Get
			Set
				Me._state = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property ManualEvent As ManualResetEvent
			Get
				Return Me._manualEvent
			End Get
			Set
				Me._manualEvent = value
			End Set
		End Property

		' Constractors
		Public Sub New()
			' Only slot 0 starts non-empty, so until more slots are filled only "00:00" can form a
			' window.
			Me._prohibitedTime = {"00:00", "", "", "", ""}
			Me._autoBackup = True
			Me._backupScheduling = Scheduling.Daily
			Me._backupSchedule = {New ScheduleEntity(), New ScheduleEntity(0), New ScheduleEntity(31)}
			Me._autoDownload = False
			Me._downloadScheduling = Scheduling.Daily
			Me._downloadSchedule = {New ScheduleEntity(), New ScheduleEntity(0), New ScheduleEntity(31)}
			Me._specifiedDirectory = False
			Me._backupDirectory = String.Empty
			Me._downloadDirectory = String.Empty
			Me._restoreDirectory = String.Empty
			Me._outputDirectory = String.Empty
			Me._version = String.Empty
			Me._isAuto = False
			Me._isRunning = False
			Me._parameter = New Dictionary(Of String, Object)
			Me.UIVersion = String.Empty
			Me.WebVersion = String.Empty
			Me.EMVersion = String.Empty
			Me.Language = String.Empty
		End Sub

		''' <summary>
		''' Repeats every default of the parameterless constructor and then sets the name. Any
		''' change to the defaults must be made in both places.
		''' </summary>
		Public Sub New(ByVal name As String)
			Me._prohibitedTime = {"00:00", "", "", "", ""}
			Me._autoBackup = True
			Me._backupScheduling = Scheduling.Daily
			Me._backupSchedule = {New ScheduleEntity(), New ScheduleEntity(0), New ScheduleEntity(31)}
			Me._autoDownload = False
			Me._downloadScheduling = Scheduling.Daily
			Me._downloadSchedule = {New ScheduleEntity(), New ScheduleEntity(0), New ScheduleEntity(31)}
			Me._specifiedDirectory = False
			Me._backupDirectory = String.Empty
			Me._downloadDirectory = String.Empty
			Me._restoreDirectory = String.Empty
			Me._outputDirectory = String.Empty
			Me._version = String.Empty
			Me._isAuto = False
			Me._isRunning = False
			Me._parameter = New Dictionary(Of String, Object)
			Me.UIVersion = String.Empty
			Me.WebVersion = String.Empty
			Me.EMVersion = String.Empty
			Me.Language = String.Empty
			Me._name = name
		End Sub


		' Methods
		Public Function IsProhibitedTime(ByVal parameter As String, ByVal value As String) As Boolean
			' Returns True when value falls inside any slot's window, with both ends counted. An
			' empty slot, a slot with no matching pair or a "0-0" pair is skipped. For example,
			' slot "12:00" with pair "15-30" covers 11:45 through 12:30, so "12:30" is blocked and
			' "12:31" is not.
			Dim intervals() As String = parameter.Split(","c)
			Dim times() As String

			For num As Integer = 0 To Me._prohibitedTime.Length - 1
				If (Not String.IsNullOrEmpty(Me._prohibitedTime(num)) AndAlso (intervals.Length - 1 >= num)) Then
					times = intervals(num).Split("-"c)

					Dim before As Integer = 0
					' Text that does not parse leaves the margin at 0. For example, "x-5" only
					' extends the window after the slot time.
					Int32.TryParse(times(0), before)
					Dim after As Integer = 0
					Int32.TryParse(times(1), after)
					If (before <> 0 OrElse after <> 0) Then
						Dim target As DateTime = DateTime.Parse(value)
						Dim earlier As DateTime = DateTime.Parse(Me._prohibitedTime(num)).AddMinutes(-before)
						' Times parse onto today's date, so a window starting before midnight has
						' earlier on the previous day. A target a full day or more past earlier is
						' shifted back into that window. Example: slot "00:00" with "10-10" gives
						' 23:50 yesterday to 00:10 today, so "23:55" becomes yesterday 23:55 and
						' is blocked. A target before earlier moves on a day, so slot "23:55" with
						' "10-10" also blocks "00:02".
						Dim later As DateTime = DateTime.Parse(Me._prohibitedTime(num)).AddMinutes(after)

						If (target.Subtract(earlier).Days > 0) Then
							target = target.AddDays(-1)
						ElseIf (DateTime.Compare(target, earlier) < 0) Then
							target = target.AddDays(1)
						End If

						If (DateTime.Compare(earlier, target) <= 0 AndAlso DateTime.Compare(target, later) <= 0) Then
							Return True
						End If
					End If
				End If
			Next num

			Return False
		End Function

		''' <summary>
		''' Backup and download differ only in which scheduling kind and schedule array they pass to
		''' IsRunnable.
		''' </summary>
		Public Function IsBackupRunnable(ByVal target As Date) As Boolean
			Return Me.IsRunnable(target, Me._backupScheduling, Me._backupSchedule)
		End Function

		Public Function IsDownloadRunnable(ByVal target As Date) As Boolean
			Return Me.IsRunnable(target, Me._downloadScheduling, Me._downloadSchedule)
		End Function

		''' <summary>
		''' Daily asks entry 0 to match the time. Weekly also passes the DayOfWeek number (Sunday 0
		''' through Saturday 6) to entry 1. Monthly uses entry 2's No as the day of the month,
		''' capped at the month's length, so No 31 runs on the 30th of a 30-day month. Any other
		''' kind is never runnable.
		''' </summary>
		Private Function IsRunnable(ByVal target As Date, ByVal kind As Scheduling, ByVal schedules As ScheduleEntity()) As Boolean
			Select Case kind
				Case Scheduling.Daily
					Return schedules(0).IsMatch(target)
				Case Scheduling.Weekly
					Return schedules(1).IsMatch(target, CInt(target.DayOfWeek))
				Case Scheduling.Monthly
					Dim day As Integer = schedules(2).No
					If (day > Date.DaysInMonth(target.Year, target.Month)) Then
						day = Date.DaysInMonth(target.Year, target.Month)
					End If
					Return (day = target.Day And schedules(2).IsMatch(target))
				Case Else
					Return False
			End Select
		End Function

		Public Function IsBackupNotifiable(ByVal target As Date) As Boolean
			Return Me.IsNotifiable(target, Me._backupScheduling, Me._latestBackupTime)
		End Function

		Public Function IsDownloadNotifiable(ByVal target As Date) As Boolean
			Return Me.IsNotifiable(target, Me._downloadScheduling, Me._latestDownloadTime)
		End Function

		''' <summary>
		''' Daily notifies once the elapsed time reaches NoticeDays, counting fractions: with 3, a
		''' gap of 3.5 days notifies and 2.9 does not. Weekly and Monthly need target strictly later
		''' than the last run plus NoticeWeek weeks or NoticeMonth months. A last-run time never set
		''' keeps Date's minimum value, which makes notification likely.
		''' </summary>
		Private Function IsNotifiable(ByVal target As Date, ByVal kind As Scheduling, ByVal latestRunTime As Date) As Boolean
			Dim notifiable As Boolean = False

			Select Case kind
				Case Scheduling.Daily
					notifiable = (target.Subtract(latestRunTime).TotalDays >= Me._noticeDays)
				Case Scheduling.Weekly
					notifiable = (DateTime.Compare(target, latestRunTime.AddDays((Me._noticeWeek * 7))) > 0)
				Case Scheduling.Monthly
					notifiable = (DateTime.Compare(target, latestRunTime.AddMonths(Me._noticeMonth)) > 0)
			End Select

			Return notifiable
		End Function

		''' <summary>
		''' Applies the window adjustment to every entry of the backup array and then of the
		''' download array.
		''' </summary>
		Public Sub SetDefaultSchedule(ByVal parameter As String)
			Dim masters As New List(Of ScheduleEntity())

			masters.Add(Me._backupSchedule)
			masters.Add(Me._downloadSchedule)

			For Each master As ScheduleEntity() In masters
				Me.SetDefaultSchedule(parameter, master)
			Next
		End Sub

		Private Sub SetDefaultSchedule(ByVal parameter As String, ByVal master As ScheduleEntity())
			For num As Integer = 0 To master.Length - 1
				Me.SetDefaultSchedule(parameter, num, master(num))
			Next num
		End Sub

		''' <summary>
		''' Uses the same window rules as IsProhibitedTime and moves a blocked time to one minute
		''' after the window ends. For example, a schedule at "00:05" with slot "00:00" and pair
		''' "10-10" becomes "00:11". Slots are checked in order against the updated time, so a time
		''' pushed into a later slot's window moves again, but it is not rechecked against earlier
		''' slots.
		''' </summary>
		Private Sub SetDefaultSchedule(ByVal parameter As String, ByVal kind As Integer, ByVal schedule As ScheduleEntity)
			Dim defaultTime As String = schedule.ToString()
			Dim intervals() As String = parameter.Split(","c)
			Dim times() As String

			For num As Integer = 0 To Me._prohibitedTime.Length - 1
				If (Not String.IsNullOrEmpty(Me._prohibitedTime(num)) AndAlso (intervals.Length - 1 >= num)) Then
					times = intervals(num).Split("-"c)

					Dim before As Integer = 0
					Int32.TryParse(times(0), before)
					Dim after As Integer = 0
					Int32.TryParse(times(1), after)

					If (before <> 0 OrElse after <> 0) Then
						Dim target As DateTime = DateTime.Parse(defaultTime)
						Dim earlier As DateTime = DateTime.Parse(Me._prohibitedTime(num)).AddMinutes(-before)
						Dim later As DateTime = DateTime.Parse(Me._prohibitedTime(num)).AddMinutes(after)

						If (target.Subtract(earlier).Days > 0) Then
							target = target.AddDays(-1)
						ElseIf (DateTime.Compare(target, earlier) < 0) Then
							target = target.AddDays(1)
						End If

						If (DateTime.Compare(earlier, target) <= 0 AndAlso DateTime.Compare(target, later) <= 0) Then
							defaultTime = later.AddMinutes(1).ToString("HH:mm")
						End If
					End If
				End If
			Next num

			If (schedule.ToString() <> defaultTime) Then
				' This runs only for the monthly entry at index 2. When DailyReport's text
				' compares greater than the new time, the day number advances by one, and a result
				' of 0 or above 31 wraps to 1.
				If (kind = 2 AndAlso Me.DailyReport > defaultTime) Then
					schedule.No += 1

					If (schedule.No = 0 OrElse schedule.No > 31) Then
						schedule.No = 1
					End If
				End If

				' The schedule is re-parsed only when its time actually changed, so entries
				' outside every window stay untouched.
				schedule.Parse(defaultTime)
			End If
		End Sub

		Public Sub SetNoticeSetting(ByVal parameter As String)
			' Expects at least three integers, in the order days, weeks, months. Fewer values
			' throw IndexOutOfRangeException, and non-numeric text makes Integer.Parse throw, with
			' the fields assigned before the failing one kept.
			Dim values() As String = parameter.Split(","c)

			Me._noticeDays = Integer.Parse(values(0))
			Me._noticeWeek = Integer.Parse(values(1))
			Me._noticeMonth = Integer.Parse(values(2))
		End Sub

		Public Sub SetRomInformation(ByVal message As String)
			' Splits on CR and LF separately, so a CRLF break yields empty lines. Those match no
			' prefix and are skipped.
			Dim lines() As String = message.Split(ControlChars.CrLf.ToCharArray())
			For Each line As String In lines
				If line.StartsWith("[VERSION]", StringComparison.InvariantCultureIgnoreCase) Then
					' The value is the second space-separated token. Bracket and angle-bracket
					' tags set the same property, so a later line overrides an earlier one. Tags
					' are matched without regard to case.
					Me.Version = line.Split(" "c)(1)
				ElseIf line.StartsWith("[RELEASE]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.Release = DateTime.Parse(line.Split(" "c)(1))
				ElseIf line.StartsWith("<VERSION>", StringComparison.InvariantCultureIgnoreCase) Then
					Me.Version = line.Split(" "c)(1)
				ElseIf line.StartsWith("<RELEASE>", StringComparison.InvariantCultureIgnoreCase) Then
					Me.Release = DateTime.Parse(line.Split(" "c)(1))
				ElseIf line.StartsWith("[UIVERSION]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.UIVersion = line.Split(" "c)(1)
				ElseIf line.StartsWith("[UIRELEASE]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.UIRelease = DateTime.Parse(line.Split(" "c)(1))
				ElseIf line.StartsWith("[WEBVERSION]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.WebVersion = line.Split(" "c)(1)
				ElseIf line.StartsWith("[WEBRELEASE]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.WebRelease = DateTime.Parse(line.Split(" "c)(1))
				ElseIf line.StartsWith("[EMVERSION]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.EMVersion = line.Split(" "c)(1)
				ElseIf line.StartsWith("[EMRELEASE]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.EMRelease = DateTime.Parse(line.Split(" "c)(1))
				ElseIf line.StartsWith("[LANGUAGE]", StringComparison.InvariantCultureIgnoreCase) Then
					Me.Language = line.Split(" "c)(1)
				End If
			Next
		End Sub

		''' <summary>
		''' Returns Nothing for a key that was never set.
		''' </summary>
		Public Function GetParameter(ByVal key As String) As Object
			Dim value As Object = Nothing

			Me._parameter.TryGetValue(key, value)

			Return value
		End Function

		''' <summary>
		''' Overwrites the value for an existing key and adds new keys, so a key is never stored
		''' twice.
		''' </summary>
		Public Sub SetParameter(ByVal key As String, ByVal value As Object)
			If Me._parameter.ContainsKey(key) Then
				Me._parameter.Item(key) = value
				Return
			End If
			Me._parameter.Add(key, value)
		End Sub

		Public Shadows Function Clone() As ServerEntity
			' Returns the base class's ShallowClone result cast to ServerEntity.
			Return DirectCast(MyBase.ShallowClone(), ServerEntity)
		End Function
	End Class
End Namespace
