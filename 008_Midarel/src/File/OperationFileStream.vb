' Reads an operation report into OperationEntity records. Monthly files begin with an 8-byte
' header holding the start and final dates. The rest of the file is a run of fixed-size records:
' 34 bytes for daily reports and 50 for any other type. The per-record overload decodes the group
' and tenant numbers, then twelve counters whose offsets and widths depend on ReportType. The same
' ReportType must therefore drive both the record size and the decoding.
Imports Midarel.Entity

Namespace File

    ''' <summary>
    ''' 运行档案文件操作类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class OperationFileStream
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
            ' Only monthly files carry the date header; in daily files the first record starts at
            ' offset 0. Each year is two bytes, low byte first: bytes 0xE1, 0x07 give 7 * 256 +
            ' 225 = 2017. Month and day follow as one byte each.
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
                Dim entity As New OperationEntity
                entity.ReportType = ReportType
                ' A daily record is 2 bytes of identifiers plus four 4-byte and eight 2-byte
                ' counters: 2 + 16 + 16 = 34. A monthly record widens all twelve counters to 4
                ' bytes: 2 + 48 = 50.
                If ReportType = ReportType.Daily Then
                    total = total + Read(entity, 34)
                Else
                    total = total + Read(entity, 50)
                End If
                ' Every record is kept, including all-zero ones, and the loop stops only when
                ' Position reaches Length.
                collection.Items.Add(entity)
            Loop
            ' The result counts bytes consumed, header included, not records.
            Return total
        End Function

        ''' <summary>
        ''' 读取档案内容
        ''' </summary>
        ''' <param name="entity"></param>
        ''' <param name="length"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Read(ByVal entity As OperationEntity, ByVal length As Integer) As Integer
            Dim buffer() As Byte = New Byte(length - 1) {}
            Dim value As Integer = Me.Read(buffer, 0, buffer.Length)
            ' Group and tenant numbers are single bytes in both layouts; only the counters after
            ' them change width.
            entity.GroupNo = buffer(0)
            entity.TenantNo = buffer(1)
            ' Each counter is read with GetValue at the offset and width listed in the layout
            ' comment, using Intel byte order. A report type that is neither Daily nor Monthly
            ' consumes 50 bytes but leaves every counter unset.
            If ReportType = ReportType.Daily Then
                '[0]组号 + [1]用户编号 + [2]室内开关机累计[2] + [4]室内运行时间累计[2] +
                '[6]室内运行时间累计小时段[2] + [8]室内压缩机运行累计时间[4] + [12]室内风机运行累计时间[4] + 
                '[16]室内开电加热运行时间累计小时段[2] + [18]室外开电加热运行时间累计小时段[2] + 
                '[20]室外运行时间累计小时段[2] + [22]室外压缩机运行累计时间[4] + [26]室外风机运行累计时间[4] + 
                '[30]室内开电加热运行时间累计小时段[2] + [32]室外开电加热运行时间累计小时段[2].
                entity.OnOffCount = entity.GetValue(buffer, 2, 2, ByteOrders.Intel)
                entity.OperationTime = entity.GetValue(buffer, 4, 2, ByteOrders.Intel)
                entity.InOperationHours = entity.GetValue(buffer, 6, 2, ByteOrders.Intel)
                entity.InCompressorEquivalent = entity.GetValue(buffer, 8, 4, ByteOrders.Intel)
                entity.InFanEquivalent = entity.GetValue(buffer, 12, 4, ByteOrders.Intel)
                entity.InIndoorHeaterHours = entity.GetValue(buffer, 16, 2, ByteOrders.Intel)
                entity.InOutdoorHeaterHours = entity.GetValue(buffer, 18, 2, ByteOrders.Intel)
                entity.OutOperationHours = entity.GetValue(buffer, 20, 2, ByteOrders.Intel)
                entity.OutCompressorEquivalent = entity.GetValue(buffer, 22, 4, ByteOrders.Intel)
                entity.OutFanEquivalent = entity.GetValue(buffer, 26, 4, ByteOrders.Intel)
                entity.OutIndoorHeaterHours = entity.GetValue(buffer, 30, 2, ByteOrders.Intel)
                entity.OutOutdoorHeaterHours = entity.GetValue(buffer, 32, 2, ByteOrders.Intel)
            ElseIf ReportType = ReportType.Monthly Then
                '[0]组号 + [1]用户编号 + [2]室内开关机累计[4] + [6]室内运行时间累计[4] + [10]室内运行时间累计小时段[4] + 
                '[14]室内压缩机运行累计时间[4] + [18]室内风机运行累计时间[4] + [22]室内开电加热运行时间累计小时段[4] + 
                '[26]室外开电加热运行时间累计小时段[4] +[30]室外运行时间累计小时段[4] + [34]室外压缩机运行累计时间[4] + 
                '[38]室外风机运行累计时间[4] + [42]室内开电加热运行时间累计小时段[4] + [46]室外开电加热运行时间累计小时段[4]
                entity.OnOffCount = entity.GetValue(buffer, 2, 4, ByteOrders.Intel)
                entity.OperationTime = entity.GetValue(buffer, 6, 4, ByteOrders.Intel)
                entity.InOperationHours = entity.GetValue(buffer, 10, 4, ByteOrders.Intel)
                entity.InCompressorEquivalent = entity.GetValue(buffer, 14, 4, ByteOrders.Intel)
                entity.InFanEquivalent = entity.GetValue(buffer, 18, 4, ByteOrders.Intel)
                entity.InIndoorHeaterHours = entity.GetValue(buffer, 22, 4, ByteOrders.Intel)
                entity.InOutdoorHeaterHours = entity.GetValue(buffer, 26, 4, ByteOrders.Intel)
                entity.OutOperationHours = entity.GetValue(buffer, 30, 4, ByteOrders.Intel)
                entity.OutCompressorEquivalent = entity.GetValue(buffer, 34, 4, ByteOrders.Intel)
                entity.OutFanEquivalent = entity.GetValue(buffer, 38, 4, ByteOrders.Intel)
                entity.OutIndoorHeaterHours = entity.GetValue(buffer, 42, 4, ByteOrders.Intel)
                entity.OutOutdoorHeaterHours = entity.GetValue(buffer, 46, 4, ByteOrders.Intel)
            End If
            Return value
        End Function

    End Class

End Namespace
