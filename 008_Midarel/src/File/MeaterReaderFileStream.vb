' Reads a meter reading report. The file holds a 3-byte header giving hour, minute and day,
' followed by 4-byte records numbered as months. The collection-level Read checks the collection
' type and delegates to the typed overload. That overload loops to the end of the stream and
' decodes each record through the per-record overload.
Imports Midarel.Entity

Namespace File

    ''' <summary>
    ''' 电表抄收文件操作类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MeaterReaderFileStream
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
            ' A collection of any other type falls through to the end of the function, so it
            ' returns 0 and nothing is read.
            If TypeOf collection Is MeaterReaderCollection Then
                Return Read(DirectCast(collection, MeaterReaderCollection))
            End If
        End Function

        ''' <summary>
        ''' 读取档案内容
        ''' </summary>
        ''' <param name="collection"></param>
        ''' <remarks></remarks>
        Public Overloads Function Read(ByVal collection As MeaterReaderCollection) As Integer
            Dim total As Integer = 0
            Dim baseTime() As Byte = New Byte(2) {}
            total = total + Me.Read(baseTime)
            collection.Hour = baseTime(0)
            collection.Minute = baseTime(1)
            collection.Day = baseTime(2)
            ' Months are numbered by record position starting at 1, and the counter advances even
            ' for skipped records. So the third record is Month 3 whatever the earlier records
            ' held.
            Dim month As Integer = 1
            Do While Me.Length > Me.Position
                Dim entity As New MeaterReaderEntity
                entity.ReportType = ReportType
                entity.Month = month : month += 1
                total = total + Read(entity, 4)
                ' A year of 0 marks an empty slot. Such a record still consumes 4 bytes and a
                ' month number but is not added.
                If entity.Year <> 0 Then collection.Items.Add(entity)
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
        Public Overloads Function Read(ByVal entity As MeaterReaderEntity, ByVal length As Integer) As Integer
            Dim buffer() As Byte = New Byte(length - 1) {}
            ' value is the byte count actually read; it is returned so the caller can add it to
            ' its total.
            Dim value As Integer = Me.Read(buffer, 0, buffer.Length)
            ' Year is stored low byte first: bytes 0xE0, 0x07 give 7 * 256 + 224 = 2016.
            entity.Year = buffer(1) * 256 + buffer(0)
            ' Zero day bytes are not assigned, so that Day slot keeps the entity's default.
            If buffer(2) <> 0 Then entity.Day(0) = buffer(2)
            If buffer(3) <> 0 Then entity.Day(1) = buffer(3)
            Return value
        End Function

    End Class

End Namespace
