Imports Midarel.Entity

Namespace File

    ''' <summary>
    ''' 履歴（.hs_）档案文件操作类。Layout (inferred from PastRecordEntity and the other readers):
    ''' Monthly files start with the 8-byte start/final date header; each record is 3 bytes:
    ''' [0] GroupNo, [1] Temperature, [2] OperationMode. Every record is kept.
    ''' </summary>
    Public Class PastRecordFileStream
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
        Public Overrides Function Read(ByVal collection As Midarel.Entity.ReportCollection) As Integer
            Dim total As Integer = 0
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
                Dim entity As New PastRecordEntity
                entity.ReportType = ReportType
                total = total + Read(entity, 3)
                collection.Items.Add(entity)
            Loop
            Return total
        End Function

        ''' <summary>
        ''' 读取档案内容
        ''' </summary>
        Public Overloads Function Read(ByVal entity As PastRecordEntity, ByVal length As Integer) As Integer
            Dim buffer() As Byte = New Byte(length - 1) {}
            Dim value As Integer = Me.Read(buffer, 0, buffer.Length)
            entity.GroupNo = buffer(0)
            entity.Temperature = buffer(1)
            entity.OperationMode = buffer(2)
            Return value
        End Function

    End Class

End Namespace
