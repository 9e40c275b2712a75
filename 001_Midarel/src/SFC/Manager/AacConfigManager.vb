Imports System.IO
Imports System.Text
Imports Midarel.SFC.Entity

Namespace SFC.Manager

    ''' <summary>
    ''' Changes one field of one line in a configuration file of the work folder, as an AacParameter
    ''' describes it (write_aac_config).
    ''' </summary>
    Public Class AacConfigManager

        Private _workDirectory As String

        Public Sub New(ByVal workDirectory As String)
            _workDirectory = workDirectory
        End Sub

        ''' <summary>
        ''' parameter holds the nine AacParameter fields. When a data file is named, the field at
        ''' GetDataPosition of its first line containing GetDataSearchString becomes Value. The
        ''' field at ChangeIndex of the first line of FileName containing SearchString is then set to
        ''' ChangeString, with {0} standing for Value. Both files are in the work folder, read and
        ''' written in EncodeType, and split by Separator.
        ''' </summary>
        Public Sub WriteParameter(ByVal parameter() As String)
            Dim aac As New AacParameter(parameter)
            Dim encoding As Encoding = Encoding.Default
            If Not String.IsNullOrEmpty(aac.EncodeType) Then encoding = Encoding.GetEncoding(aac.EncodeType)
            ' UTF-8 is written without a byte order mark.
            If TypeOf encoding Is UTF8Encoding Then encoding = New UTF8Encoding(False)

            If Not String.IsNullOrEmpty(aac.GetDatafileName) Then
                Dim dataLines As String() = IO.File.ReadAllLines(Path.Combine(_workDirectory, aac.GetDatafileName), encoding)
                For Each line As String In dataLines
                    If line.Contains(aac.GetDataSearchString) Then
                        aac.Value = line.Split(aac.Separator)(aac.GetDataPosition)
                        Exit For
                    End If
                Next
            End If

            Dim target As String = Path.Combine(_workDirectory, aac.FileName)
            Dim text As String = IO.File.ReadAllText(target, encoding)
            ' The file keeps its own line ends.
            Dim newLine As String = If(text.Contains(vbCrLf), vbCrLf, vbLf)
            Dim lines As String() = text.Split(New String() {newLine}, StringSplitOptions.None)
            For i As Integer = 0 To lines.Length - 1
                If lines(i).Contains(aac.SearchString) Then
                    Dim fields As String() = lines(i).Split(aac.Separator)
                    fields(aac.ChangeIndex) = String.Format(aac.ChangeString, aac.Value)
                    lines(i) = String.Join(aac.Separator, fields)
                    Exit For
                End If
            Next
            IO.File.WriteAllText(target, String.Join(newLine, lines), encoding)
        End Sub

    End Class

End Namespace
