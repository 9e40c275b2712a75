Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' One run time of a backup or download schedule. ServerEntity keeps three of them: index 0
    ''' daily (No unused), index 1 weekly (No is the day of week, Sunday = 0) and index 2 monthly
    ''' (No is the day of month). The time is held as hour and minute and written as "HH:mm".
    ''' </summary>
    Public Class ScheduleEntity

#Region " Properties "

        ''' <summary>曜日（週次）または日（月次）を取得または設定します。</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property No() As Integer

        ''' <summary>実行時刻の時を取得または設定します。</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property Hour() As Integer

        ''' <summary>実行時刻の分を取得または設定します。</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property Minute() As Integer

#End Region

#Region " Constructors "

        ''' <summary>
        ''' XmlSerializer needs this constructor. The time starts at "00:00" and No at 0.
        ''' </summary>
        Public Sub New()
            Me.New(0)
        End Sub

        Public Sub New(ByVal no As Integer)
            Me.No = no
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' True when target has this schedule's hour and minute; seconds and the date are ignored.
        ''' </summary>
        Public Function IsMatch(ByVal target As Date) As Boolean
            Return (target.Hour = Me.Hour AndAlso target.Minute = Me.Minute)
        End Function

        ''' <summary>
        ''' True when dayOfWeek equals No and target has this schedule's hour and minute.
        ''' </summary>
        Public Function IsMatch(ByVal target As Date, ByVal dayOfWeek As Integer) As Boolean
            Return (dayOfWeek = Me.No AndAlso Me.IsMatch(target))
        End Function

        ''' <summary>
        ''' Takes the hour and minute of a time text such as "03:31". No is left unchanged.
        ''' </summary>
        Public Sub Parse(ByVal value As String)
            Dim time As DateTime = DateTime.Parse(value)

            Me.Hour = time.Hour
            Me.Minute = time.Minute
        End Sub

        ''' <summary>時刻を "HH:mm" 形式で返します。</summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0:00}:{1:00}", Me.Hour, Me.Minute)
        End Function

#End Region

    End Class
End Namespace
