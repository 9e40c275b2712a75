' Opens report files and wraps each one in the AbstractFileStream subclass that matches its
' extension. The overloads that take open options fill in defaults and pass everything to the full
' overload. That overload opens a FileStream and hands it to the stream-taking overload. The
' stream-taking overload picks the reader class from the lower-cased extension and then stamps the
' requested report type onto it, so the type argument never decides which class is built. When the
' extension is not recognised the result is Nothing, and the full overload closes the file it
' opened.
Namespace File

    ''' <summary>
    ''' 档案文件操作工厂
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileStreamFactory

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String) As AbstractFileStream
            ' Defaults used by the shorter overloads: open an existing file read-only, let other
            ' readers share it, use an 8-byte buffer and no file options. Each longer overload
            ' replaces only the defaults it receives.
            Return CreateFileStream(reportType, path, System.IO.FileMode.Open, System.IO.FileAccess.Read, IO.FileShare.Read, 8, IO.FileOptions.None)
        End Function

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String, _
                                         ByVal mode As IO.FileMode) As AbstractFileStream
            Return CreateFileStream(reportType, path, mode, System.IO.FileAccess.Read, IO.FileShare.Read, 8, IO.FileOptions.None)
        End Function

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String, _
                                         ByVal mode As IO.FileMode, ByVal access As System.IO.FileAccess) As AbstractFileStream
            Return CreateFileStream(reportType, path, mode, access, IO.FileShare.Read, 8, IO.FileOptions.None)
        End Function

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String, _
                                         ByVal mode As IO.FileMode, ByVal access As System.IO.FileAccess, _
                                         ByVal share As IO.FileShare) As AbstractFileStream
            Return CreateFileStream(reportType, path, mode, access, share, 8, IO.FileOptions.None)
        End Function

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String, _
                                         ByVal mode As IO.FileMode, ByVal access As System.IO.FileAccess, _
                                         ByVal share As IO.FileShare, ByVal bufferSize As Integer) As AbstractFileStream
            Return CreateFileStream(reportType, path, mode, access, share, bufferSize, IO.FileOptions.None)
        End Function

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String, _
                                         ByVal mode As IO.FileMode, ByVal access As System.IO.FileAccess, _
                                         ByVal share As IO.FileShare, ByVal bufferSize As Integer, _
                                         ByVal options As IO.FileOptions) As AbstractFileStream
            ' The file is opened before its extension is checked, so with FileMode.Open a missing
            ' file throws here even when the extension is unknown. On success the open stream goes
            ' into the returned object and stays open there.
            Dim stream As New IO.FileStream(path, mode, access, share, bufferSize, options)
            Dim result As AbstractFileStream = CreateFileStream(reportType, path, stream)
            ' Nothing means no reader claimed the stream, so it is closed here to release the file
            ' handle.
            If result Is Nothing Then stream.Close()
            Return result
        End Function

        ''' <summary>
        ''' 创建档案流
        ''' </summary>
        ''' <param name="reportType">档案类型</param>
        ''' <param name="path">档案文件路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateFileStream(ByVal reportType As ReportType, ByVal path As String, _
                                         ByVal stream As IO.Stream) As AbstractFileStream
            Dim fileStream As AbstractFileStream = Nothing
            ' With no stream supplied, an existing file is read whole into memory and no file
            ' handle stays open. If the file is absent, the reader is constructed with Nothing.
            If stream Is Nothing AndAlso IO.File.Exists(path) Then stream = New IO.MemoryStream(IO.File.ReadAllBytes(path))
            ' Matching looks only at the extension and ignores case. For example, "DATA.RP_" gives
            ' ".rp_" and an OperationFileStream, while a path with no extension or any other
            ' extension leaves the result as Nothing.
            Select Case IO.Path.GetExtension(path).ToLower
                Case ".rp_" : fileStream = New OperationFileStream(stream)
                Case ".wh_" : fileStream = New PowerMeterFileStream(stream)
                Case ".he_" : fileStream = New OutdoorHeaterFileStream(stream)
                Case ".hs_" : fileStream = New PastRecordFileStream(stream)
                Case ".pu_" : fileStream = New LastPulseFileStream(stream)
                Case ".de_" : fileStream = New MeaterReaderFileStream(stream)
            End Select
            ' ReportType is assigned after construction, and the readers' Read methods use it, so
            ' it must be set before any Read call.
            If fileStream IsNot Nothing Then
                fileStream.ReportType = reportType
            End If
            Return fileStream
        End Function

    End Class

End Namespace
