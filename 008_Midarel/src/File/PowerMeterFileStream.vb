' Reads a power meter base-value report. Monthly files start with an 8-byte start/final date
' header. The rest is 5-byte records, each holding a meter number and a pulse count. Records whose
' number is 0 are read but not added to the collection.
Imports Midarel.Entity

Namespace File

    ''' <summary>
    ''' 电表基值文件操作类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PowerMeterFileStream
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
            ' Each year in the header is two bytes, low byte first; month and day are one byte
            ' each.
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
            ' The record size is 5 bytes for every report type, so only the header depends on
            ' ReportType.
            Do While Me.Length > Me.Position
                Dim entity As New PowerMeterEntity
                entity.ReportType = ReportType
                total = total + Read(entity, 5)
                ' Meter number 0 marks an unused slot. Its 5 bytes are consumed and counted in the
                ' total, but no entity is added.
                If entity.No > 0 Then
                    collection.Items.Add(entity)
                End If
            Loop
            Return total
        End Function

        ''' <summary>
        ''' 读取档案内容
        ''' </summary>
        ''' <param name="entity"></param>
        ''' <param name="length"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Read(ByVal entity As PowerMeterEntity, ByVal length As Integer) As Integer
            Dim buffer() As Byte = New Byte(length - 1) {}
            Dim value As Integer = Me.Read(buffer, 0, buffer.Length)
            ' Byte 0 is the meter number, so kept records have numbers 1 to 255. Bytes 1 to 4 hold
            ' the pulse count, read by GetValue with Intel byte order.
            entity.No = buffer(0)
            entity.Pulse = entity.GetValue(buffer, 1, 4, ByteOrders.Intel)
            Return value
        End Function

    End Class

End Namespace
