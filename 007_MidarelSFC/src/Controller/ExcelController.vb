' Wraps an Infragistics Excel Workbook and keeps one current Worksheet that every cell read and
' write goes to. The constructor and Load(fileName, True) start a fresh workbook with a single
' "Sheet1". Load(fileName) replaces the workbook with the file's contents and selects its first
' sheet, while AddSheet and the Sheet property change the current sheet. Values are set or read
' one cell at a time, as contiguous runs or as blocks, and Save writes the whole workbook. Dispose
' only clears the workbook and sheet references.
Imports Infragistics.Excel

Namespace Controller
    ''' <summary>Excelファイル操作クラス </summary>
    ''' <remarks>Excelの入力操作を大量にする際、一括で行う事により高速化が期待できる</remarks>
    Public Class ExcelController : Implements IDisposable

#Region "プロパティ"

        ''' <summary>
        ''' Sheetの最大数を取得します
        ''' </summary>
        Public ReadOnly Property MaxSheets() As Integer
            Get
                ' Counts the sheets currently in the workbook; it is not a limit.
                Return Me._workbook.Worksheets.Count
            End Get
        End Property

        ''' <summary>
        ''' Sheetを設定します
        ''' </summary>
        Public Property Sheet() As Object
            Get
                ' Returns the current sheet's name even when the sheet was selected by index.
                Return Me._worksheet.Name
            End Get
            Set(ByVal value As Object)
                'Stringならば、名前から設定
                If TypeOf (TryCast(value, String)) Is String Then
                    ' TryCast yields Nothing for non-strings, so this branch runs only for a
                    ' String and selects by name. An Integer selects by position, and any other
                    ' type leaves the current sheet unchanged.
                    Me._worksheet = Me._workbook.Worksheets(CStr(value))
                ElseIf TypeOf (value) Is Integer Then
                    'Integerならば、インデックスから設定
                    Me._worksheet = Me._workbook.Worksheets(CInt(value))
                End If
            End Set
        End Property
#End Region

#Region "フィールド"
        ''' <summary>
        ''' エクセルブック
        ''' </summary>
        Private _workbook As Workbook
        ''' <summary>
        ''' シート
        ''' </summary>
        Private _worksheet As Worksheet
        ''' <summary>
        ''' 破棄済みにしているか
        ''' </summary>
        Private disposedValue As Boolean = False
#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' インスタンスを生成します
        ''' </summary>
        Public Sub New()

            ' A new instance always has a current sheet named Sheet1, so the cell methods work
            ' before any Load.
            Me._workbook = New Workbook

            Me._worksheet = Me._workbook.Worksheets.Add("Sheet1")

        End Sub

#End Region

#Region "インスタンスメソッド"

        ''' <summary>
        ''' ファイルを読み込みます。
        ''' </summary>
        Public Sub Load(ByVal fileName As String)
            Me.Load(fileName, False)
        End Sub

        ''' <summary>
        ''' ファイルを読み込みます。
        ''' </summary>
        ''' <param name="createNewFile">読み込み時、新規にワークブックを生成する場合にTrue</param>
        Public Sub Load(ByVal fileName As String, ByVal createNewFile As Boolean)
            ' When createNewFile is True, fileName is ignored and the state is reset as in the
            ' constructor.
            If createNewFile Then
                '新規にワークブックを生成する場合
                Me._workbook = New Workbook
                Me._worksheet = Me._workbook.Worksheets.Add("Sheet1")
            Else
                ' The previous workbook is replaced and the first sheet becomes current, so a
                ' sheet selected before loading no longer applies.
                Me._workbook = Workbook.Load(fileName)
                Me._worksheet = Me._workbook.Worksheets(0)
            End If
        End Sub

        ''' <summary>
        ''' ファイルを保存します
        ''' </summary>
        Public Sub Save(ByVal fileName As String)

            Me._workbook.Save(fileName)

        End Sub

        ''' <summary>
        ''' ファイルを保存します
        ''' </summary>
        Public Sub Save(ByVal fileName As String, ByVal iPackage As IPackageFactory)

            Me._workbook.Save(fileName, iPackage)

        End Sub

        ''' <summary>
        ''' シートを追加します
        ''' </summary>
        Public Sub AddSheet(ByVal sheetName As String)
            Me.AddSheet(sheetName, False)
        End Sub

        ''' <summary>
        ''' シートを追加します。
        ''' </summary>
        ''' <param name="sheetName">シート名</param>
        ''' <param name="hidden">非表示にする場合、Trueを設定</param>
        Public Sub AddSheet(ByVal sheetName As String, ByVal hidden As Boolean)
            ' The added sheet becomes the current one, so SetSheetHidden and later cell calls act
            ' on it.
            Me._worksheet = Me._workbook.Worksheets.Add(sheetName)
            If hidden Then
                '非表示にする
                Me.SetSheetHidden()
            End If
        End Sub

        ''' <summary>
        ''' シートをデフォルト設定を削除します
        ''' </summary>
        Public Sub DeleteSheet()

            ' Removes the current sheet by its name; _worksheet is not reassigned here.
            Me.DeleteSheet(Me._worksheet.Name)

        End Sub

        ''' <summary>
        ''' シートを削除します。
        ''' </summary>
        ''' <param name="sheetName">シート名</param>
        Public Sub DeleteSheet(ByVal sheetName As String)

            Me._workbook.Worksheets.Remove(Me._workbook.Worksheets(sheetName))

        End Sub

        ''' <summary>
        ''' シートが存在しているか返します
        ''' </summary>
        ''' <returns>シートが存在すればTrue</returns>
        Public Function ExistsSheet(ByVal sheetName As String) As Boolean

            Return Me._workbook.Worksheets.Exists(sheetName)

        End Function

        ''' <summary>
        ''' シートを非表示にします
        ''' </summary>
        Public Sub SetSheetHidden()
            ' Acts on the current sheet only; there is no by-name variant.
            Me._worksheet.DisplayOptions.Visibility = WorksheetVisibility.Hidden
        End Sub

        ''' <summary>
        ''' 特定のセルに値を設定します
        ''' </summary>
        ''' <param name="column">列番号(1～)</param>
        ''' <param name="row">行番号(1～)</param>
        ''' <param name="value">値</param>
        Public Sub SetValue(ByVal column As Integer, ByVal row As Integer, ByVal value As Object)

            ' The arguments come as column then row, while the indexers take row then column.
            Me._worksheet.Rows(row).Cells(column).Value = value

        End Sub

        ''' <summary>
        ''' 列に連続する値を設定します
        ''' </summary>
        ''' <param name="startRow">開始行(1～)</param>
        ''' <param name="column">列(1～)</param>
        ''' <param name="value">値</param>
        Public Sub SetValuesColumn(ByVal startRow As Integer, ByVal column As Integer, ByVal value() As Object)

            ' value(0) goes to startRow and each later element one row lower in the same column;
            ' an empty array writes nothing. Example: startRow 3 with three values fills rows 3, 4
            ' and 5.
            For i As Integer = 0 To value.Length - 1

                Me._worksheet.Rows(i + startRow).Cells(column).Value = value(i)

            Next

        End Sub

        ''' <summary>
        ''' 行に連続する値を設定します
        ''' </summary>
        ''' <param name="startColumn">開始列(1～)</param>
        ''' <param name="row">行(1～)</param>
        ''' <param name="value">値</param>
        Public Sub SetValuesRow(ByVal startColumn As Integer, ByVal row As Integer, ByVal value() As Object)

            ' Example: startColumn 2 with three values fills columns 2, 3 and 4 of the row; an
            ' empty array writes nothing.
            For i As Integer = 0 To value.Length - 1

                Me._worksheet.Rows(row).Cells(startColumn + i).Value = value(i)

            Next

        End Sub

        ''' <summary>
        ''' 値を取得します
        ''' </summary>
        ''' <param name="column">取得する列(1～)</param>
        ''' <param name="row">取得する行(1～)</param>
        Public Function GetValue(ByVal column As Integer, ByVal row As Integer) As Object

            Return Me._worksheet.Rows(row).Cells(column).Value

        End Function

        ''' <summary>
        ''' 値を取得します
        ''' </summary>
        ''' <param name="startRow">取得する開始行(1～)</param>
        ''' <param name="rowCount">取得する行数</param>
        ''' <param name="startColumn">取得する開始列(1～)</param>
        ''' <param name="columnCount">取得する列数</param>
        Public Function GetValues(ByVal startRow As Integer, ByVal rowCount As Integer, ByVal startColumn As Integer, ByVal columnCount As Integer) As Object

            ' The result is a rowCount by columnCount array returned as Object, so callers cast it
            ' to Object(,). Element (r, c) holds the cell at startRow + r, startColumn + c, and a
            ' count of zero gives an empty dimension.
            Dim temp(rowCount - 1, columnCount - 1) As Object

            For columnCounter As Integer = 0 To temp.GetLength(1) - 1
                For rowCounter As Integer = 0 To temp.GetLength(0) - 1

                    temp(rowCounter, columnCounter) = Me._worksheet.Rows(startRow + rowCounter).Cells(startColumn + columnCounter).Value

                Next rowCounter
            Next columnCounter

            Return temp

        End Function

#End Region
        ''' <summary>
        ''' The disposing argument is not used. Each call clears the two references and marks the
        ''' instance disposed, so later calls are harmless.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                Me._worksheet = Nothing
                Me._workbook = Nothing
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Visual Basic はこのコードを追加して、正しく実装できるようにします。
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

End Namespace
