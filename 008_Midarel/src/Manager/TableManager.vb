' Loads table definitions from the file named by the Table application setting and turns the
' definition that matches a table name and report type into SQL SELECT text. Load reads plain XML
' for a .xml path and otherwise decrypts the file with RijndaelManager first; it reads the file
' again on every call. GetCommand walks the loaded definitions, so Load must run first, and it
' assembles the statement from the field, extract and order sections built by the three private
' helpers.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports VALRIVIA.Framework.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace Manager
    Public Class TableManager
        Private _path As String
        Private _tableCollection As Entity.TableCollection

        Public ReadOnly Property TableCollection As Entity.TableCollection
            Get
                Return _tableCollection
            End Get
        End Property

        Public Sub New()
            _path = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Table"))
        End Sub

        Public Sub Load()
            If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                'テーブル定義ファイル（xml）をデシリアライズし、Collectionを復元します
                Dim serializer As New XmlFileSerializer(Of Entity.TableCollection)
                _tableCollection = serializer.Deserialize(_path)
            Else
                'テーブル定義ファイル（彤）をデシリアライズし、Collectionを復元します
                Using srcStream As New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using dstStream As New MemoryStream()
                        ' The buffer is sized to the whole file; an empty file gives a zero-length
                        ' array.
                        Dim readBytes(CInt(srcStream.Length - 1)) As Byte
                        srcStream.Read(readBytes, 0, readBytes.Length)

                        Dim util As New RijndaelManager
                        util.Decrypt(dstStream, readBytes, "YOUR_DECRYPTION_KEY")

                        Using destinationStream As New MemoryStream(dstStream.ToArray)
                            Dim serializer As New XmlFileSerializer(Of Entity.TableCollection)

                            _tableCollection = DirectCast(serializer.Deserialize(destinationStream), Entity.TableCollection)
                        End Using
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Given fields Id and Name aliased N, extracts "a = 1" and then "b = 2" with OperatorType
        ''' text And, and orders Id ascending and Name descending, the result has these lines:
        ''' SELECT, "Id,", "Name AS N", FROM, the table name, "WHERE a = 1 And b = 2", ORDER BY,
        ''' "Id,Name desc" and ";".
        ''' </summary>
        Public Function GetCommand(ByVal tableName As String, ByVal reportType As ReportType) As String
            For Each item As TableEntity In _tableCollection.Items
                ' Names are compared ordinally and case-sensitively, and the first entry matching
                ' both name and report type wins.
                If (String.Equals(item.Name, tableName) AndAlso _
                        item.ReportType = reportType) Then
                    Dim builder As New StringBuilder

                    builder.AppendLine("SELECT")
                    builder.AppendLine(GetFieldSection(item))
                    builder.AppendLine("FROM")
                    builder.AppendLine(tableName)

                    If (item.ExtractCollection.Count <> 0) Then
                        builder.AppendLine(GetExtractSection(item))
                    End If

                    If (item.OrderCollection.Count <> 0) Then
                        builder.AppendLine("ORDER BY")
                        builder.AppendLine(GetOrderSection(item))
                    End If

                    builder.AppendLine(";")

                    Return builder.ToString
                End If
            Next

            ' With no matching entry the result is String.Empty, not Nothing.
            Return String.Empty
        End Function

        Private Function GetFieldSection(ByVal table As TableEntity) As String
            If (table.FieldCollection.Count = 0) Then
                ' With no fields listed, the statement selects all columns.
                Return "*"
            End If

            Dim result As New List(Of String)

            For Each field As FieldEntity In table.FieldCollection
                If String.IsNullOrEmpty(field.Alias) Then
                    result.Add(field.Name)
                Else
                    result.Add(String.Format("{0} AS {1}", field.Name, field.Alias))
                End If
            Next

            ' Fields are joined by a comma and a line break.
            Return String.Join("," & ControlChars.NewLine, result.ToArray)
        End Function

        Private Function GetExtractSection(ByVal table As TableEntity) As String
            Dim result As New List(Of String)

            For Each extract As ExtractEntity In table.ExtractCollection
                ' The first extract opens with WHERE and its operator is not used; each later one
                ' is prefixed by its OperatorType text, and names go in as written.
                If (result.Count = 0) Then
                    result.Add("WHERE " & extract.Name)
                Else
                    result.Add(extract.OperatorType.ToString & " " & extract.Name)
                End If
            Next

            Return String.Join(" ", result.ToArray)
        End Function

        Private Function GetOrderSection(ByVal table As TableEntity) As String
            Dim result As New List(Of String)

            For Each order As OrderEntity In table.OrderCollection
                ' Ascending writes the bare name; any other direction appends " desc".
                If (order.SortDirection = SortDirection.Ascending) Then
                    result.Add(order.Name)
                Else
                    result.Add(order.Name & " desc")
                End If
            Next

            Return String.Join(",", result.ToArray)
        End Function
    End Class
End Namespace
