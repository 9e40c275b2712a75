' Reads an outdoor heater report into OutdoorHeaterEntity records. Each record gives indoor and
' outdoor heater running time for three electricity price periods. Monthly files start with an
' 8-byte start/final date header. The remaining bytes are fixed-size records, 13 bytes for daily
' and 25 for any other type, decoded by the per-record overload according to ReportType.
Imports Midarel.Entity

Namespace File

    ''' <summary>
    ''' 室外加热器档案文件操作类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class OutdoorHeaterFileStream
        Inherits AbstractFileStream

        Sub New(ByVal path As String)
            MyBase.New(path)
        End Sub

        Sub New(ByVal path As String, ByVal mode As System.IO.FileMode)
            MyBase.New(path, mode)
        End Sub

        Sub New(ByVal path As String, ByVal mode As System.IO.FileMode, ByVal access As System.IO.FileAccess)
            MyBase.New(path, mode, access)
        End Sub

        Sub New(ByVal path As String, ByVal mode As System.IO.FileMode, ByVal access As System.IO.FileAccess, _
                ByVal share As System.IO.FileShare)
            MyBase.New(path, mode, access, share)
        End Sub

        Sub New(ByVal path As String, ByVal mode As System.IO.FileMode, ByVal access As System.IO.FileAccess, _
                ByVal share As System.IO.FileShare, ByVal bufferSize As Integer)
            MyBase.New(path, mode, access, share, bufferSize)
        End Sub

        Sub New(ByVal path As String, ByVal mode As System.IO.FileMode, ByVal access As System.IO.FileAccess, _
                ByVal share As System.IO.FileShare, ByVal bufferSize As Integer, _
                ByVal options As IO.FileOptions)
            MyBase.New(path, mode, access, share, bufferSize, options)
        End Sub

        Sub New(ByVal stream As IO.Stream)
            MyBase.New(stream)
        End Sub

        ''' <summary>
        ''' 读取档案内容
        ''' </summary>
        ''' <param name="collection"></param>
        ''' <remarks></remarks>
        Public Overrides Function Read(ByVal collection As Midarel.Entity.ReportCollection) As Integer
            Dim total As Integer = 0
            ' The header follows the same layout as the other monthly reports. Years are two
            ' bytes, low byte first: byte 0 = 0xE0 and byte 1 = 0x07 give 2016. Month and day are
            ' one byte each.
            If ReportType = ReportType.Monthly Then
                Dim date_ As Byte() = New Byte(7) {}
                total = total + Me.Read(date_)
                collection.StartYear = date_(1) * 256 + date_(0)
                collection.StartMonth = date_(2)
                collection.StartDay = date_(3)
                collection.FinalYear = date_(5) * 256 + date_(4)
                collection.FinalMonth = date_(6)
                collection.FinalDay = date_(7)
            End If
            Do While Me.Length > Me.Position
                Dim entity As New OutdoorHeaterEntity
                entity.ReportType = ReportType
                ' A daily record is 1 group byte plus six 2-byte counters, which is 13 bytes.
                ' Otherwise the six counters are 4 bytes each, giving 1 + 24 = 25.
                If ReportType = ReportType.Daily Then
                    total = total + Read(entity, 13)
                Else
                    total = total + Read(entity, 25)
                End If
                ' Records are added without any filter, unlike PowerMeterFileStream, which drops
                ' number 0.
                collection.Items.Add(entity)
            Loop
            ' Returns the bytes consumed, header included.
            Return total
        End Function

        ''' <summary>
        ''' 读取档案内容
        ''' </summary>
        ''' <param name="entity"></param>
        ''' <param name="length"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Read(ByVal entity As OutdoorHeaterEntity, ByVal length As Integer) As Integer
            Dim buffer() As Byte = New Byte(length - 1) {}
            Dim value As Integer = Me.Read(buffer, 0, buffer.Length)
            ' Only the group number comes before the counters, with no tenant byte, so the
            ' counters start at offset 1.
            entity.GroupNo = buffer(0)
            ' Counter widths double between layouts: the second indoor value sits at offset 3 in
            ' daily files and at offset 5 in monthly ones. Any other report type fills nothing
            ' beyond the group number.
            If ReportType = ReportType.Daily Then
                '[0]组号 + [1]电价时段[1]开启室内加热器时间累计[2] + [3]电价时段[2]开启室内加热器时间累计[2] + 
                '[5]电价时段[3]开启室内加热器时间累计[2] + 
                '[7]电价时段[1]开启室外加热器时间累计[2] + [9]电价时段[2]开启室外加热器时间累计[2] + 
                '[11]电价时段[3]开启室外加热器时间累计[2].
                entity.InElectricityHours1 = entity.GetValue(buffer, 1, 2, ByteOrders.Intel)
                entity.InElectricityHours2 = entity.GetValue(buffer, 3, 2, ByteOrders.Intel)
                entity.InElectricityHours3 = entity.GetValue(buffer, 5, 2, ByteOrders.Intel)
                entity.OutElectricityHours1 = entity.GetValue(buffer, 7, 2, ByteOrders.Intel)
                entity.OutElectricityHours2 = entity.GetValue(buffer, 9, 2, ByteOrders.Intel)
                entity.OutElectricityHours3 = entity.GetValue(buffer, 11, 2, ByteOrders.Intel)
            ElseIf ReportType = ReportType.Monthly Then
                '[0]组号 + [1]电价时段[1]开启室内加热器时间累计[4] + [5]电价时段[2]开启室内加热器时间累计[4] + 
                '[9]电价时段[3]开启室内加热器时间累计[4] + 
                '[13]电价时段[1]开启室外加热器时间累计[4] + [17]电价时段[2]开启室外加热器时间累计[4] + 
                '[21]电价时段[3]开启室外加热器时间累计[4]
                entity.InElectricityHours1 = entity.GetValue(buffer, 1, 4, ByteOrders.Intel)
                entity.InElectricityHours2 = entity.GetValue(buffer, 5, 4, ByteOrders.Intel)
                entity.InElectricityHours3 = entity.GetValue(buffer, 9, 4, ByteOrders.Intel)
                entity.OutElectricityHours1 = entity.GetValue(buffer, 13, 4, ByteOrders.Intel)
                entity.OutElectricityHours2 = entity.GetValue(buffer, 17, 4, ByteOrders.Intel)
                entity.OutElectricityHours3 = entity.GetValue(buffer, 21, 4, ByteOrders.Intel)
            End If
            Return value
        End Function

    End Class

End Namespace
