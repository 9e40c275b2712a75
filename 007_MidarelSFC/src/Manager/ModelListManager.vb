' Fills the model sheet of the model list workbook named by the ModelList app setting with
' capacity names taken from the parameter's outdoor and indoor equipment, then saves the workbook
' to a chosen path. ModelOutput does this on a background thread started by BeginModelOutput. It
' reports each processed model through ProgressChanged and reports the final result through
' ProcessStateChanged. MakeModelList does the same work synchronously, raises no events and lets
' errors propagate. Both methods share the ExcelController field and four row counters, one per
' column group, so a run must finish before another starts on the same instance. GetMaxProcess
' gives the progress total, and Dispose releases the workbook.
Namespace Manager

    ''' <summary>
    '''     機種管理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ModelListManager
        Implements IDisposable

        ''' <summary>適用シート名</summary>
        Private Const ModelSheetName As String = "model"
        ''' <summary>開始行数</summary>
        Private Const SetTopRow As Integer = 3

        ''' <summary>開始列数</summary>
        Private Const MultiTopColumn As Integer = 1
        ''' <summary>
        ''' Outdoor names go to MultiTopColumn (1) and plain indoor names to column 2 beside it.
        ''' DI_SDI pairs use column 4 and column 5, and indoor models 19 to 21 use OtherTopColumn
        ''' (7) and column 8.
        ''' </summary>
        Private Const CustomTopColumn As Integer = 4
        Private Const OtherTopColumn As Integer = 7

        ''' <summary></summary>
        Private _excel As Midarel.SFC.Controller.ExcelController
        ''' <summary></summary>
        Private _parameter As Midarel.SFC.Entity.Parameter
        Private _messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager

        ''' <summary>
        ''' Next free row in each column group. Every run resets it to SetTopRow and each written
        ''' name advances it by one, so the groups grow independently of each other.
        ''' </summary>
        Private _multiRowOutdoor As Integer
        Private _multiRowIndoor As Integer
        Private _customRow As Integer
        Private _otherRow As Integer

        ''' <summary>
        '''     メッセージコレクション
        ''' </summary>
        ''' <param name="no"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected ReadOnly Property GetMessage(ByVal no As Integer) As String
            Get
                Return _messageManager.GetMessage(no)
            End Get
        End Property

        ''' <summary>
        '''     メッセージコレクション
        ''' </summary>
        ''' <param name="no"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected ReadOnly Property GetMessage(ByVal no As Integer, ByVal ParamArray array() As Object) As String
            Get
                Return _messageManager.GetMessage(no, array)
            End Get
        End Property

        ''' <summary>
        ''' When set, both events are marshalled to this object's thread with BeginInvoke instead of
        ''' being raised on the worker thread.
        ''' </summary>
        Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke

        ''' <summary>
        '''     SynchronizingObject プロパティを取得または設定します
        ''' </summary>
        ''' <value>ISynchronizeInvoke</value>
        ''' <returns>ISynchronizeInvoke</returns>
        Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
                _synchronizingObject = value
            End Set
        End Property

        ''' <summary>
        ''' Raised once at the end of ModelOutput with Complete or Cancel; MakeModelList never
        ''' raises it.
        ''' </summary>
        Public Event ProcessStateChanged As VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventHandler

        ''' <summary>
        ''' Raised after each outdoor and indoor model in ModelOutput; the value it carries is the
        ''' running count of processed models, not a percentage computed here.
        ''' </summary>
        Public Event ProgressChanged As VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventHandler

        ''' <summary>
        '''     初期化
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager, ByVal parameter As Midarel.SFC.Entity.Parameter)
            _messageManager = messageManager
            _parameter = parameter
        End Sub

        Private Delegate Sub ModelOutputDelegate(ByVal savePath As String)

        ''' <summary>
        '''     エクセルファイル非同期出力
        ''' </summary>
        ''' <param name="savePath">出力先パス</param>
        ''' <remarks></remarks>
        Public Sub BeginModelOutput(ByVal savePath As String)
            ' Runs ModelOutput through the delegate's BeginInvoke on a thread-pool thread and
            ' returns at once. No callback or EndInvoke is used, so the outcome reaches the caller
            ' only through ProcessStateChanged.
            Dim delg As New ModelOutputDelegate(AddressOf ModelOutput)
            delg.BeginInvoke(savePath, Nothing, Nothing)
        End Sub

        ''' <summary>
        '''     エクセルファイル出力処理
        ''' </summary>
        ''' <param name="savePath">出力先パス</param>
        ''' <remarks></remarks>
        Private Sub ModelOutput(ByVal savePath As String)

            Try

                ' Disposes any workbook left from an earlier run, then reloads the master file
                ' from disk, so each run starts from the file's saved content.
                If _excel IsNot Nothing Then _excel.Dispose()
                _excel = New Midarel.SFC.Controller.ExcelController()

                ' 中国機種マスター読込
                _excel.Load(String.Format("{0}\{1}", VALRIVIA.Framework.Util.AppUtils.GetAppPath(), VALRIVIA.Framework.Util.AppUtils.GetAppSetting("ModelList")))
                ' 適用シート変更
                _excel.Sheet = ModelSheetName

                ' Resetting the counters and _passProcess here makes a repeated run on one
                ' instance write from row 3 again and count progress from 0 again.
                _multiRowOutdoor = SetTopRow
                _multiRowIndoor = SetTopRow
                _customRow = SetTopRow
                _otherRow = SetTopRow
                _passProcess = 0

                '   ◇機種リスト出力  実機 BacnetIP Build 3
                '	　■集合モード
                '	　　室外ユニットの3馬力フリー、6馬力フリーが抜けてないか確認
                '	　　すでに抜けている。既存INIファイルに抜けている
                '	　■個別モード
                '	　　冷房集合は、4IN個別をサポートしているが、機種名は室内ユニット。
                '	　　そのため、冷房集合の個別AE-200、AE-50、上位は、室内の機種名だけが
                '	　　出力され、室外の機種名は出力されないのが正しい。
                '	　　ただし冷房集合は、6Hがあり、室外、室内の機種名を記載する。
                '	　　但し、冷房集合（個別）AE-200、AE-50は、室内名のみを記載する
                '	　　　16Hの冷房集合（個別）AE-200を選択した時の画面である。右側の機種名は室外**であった
                '	　　6Hの冷房集合（個別）AE-200を選択した時の画面である。右側の機種名は両方とも室外名が出力された

                ' 室外機名出力
                For Each outdoorModel As Midarel.Entity.OutdoorModel In _parameter.EquipmentEntity.Outdoor

                    ' Only outdoor models with these numbers are written, each capacity on the
                    ' next row of column 1. For example, two listed models with 3 and 2 capacities
                    ' fill rows 3 to 7 and leave _multiRowOutdoor at 8. Other models write nothing
                    ' but still count toward progress.
                    Select Case outdoorModel.No
                        Case 1, 2, 4, 16, 512, 1024, 2048

                            For Each outdoorCapacity As Midarel.Entity.OutdoorCapacity In outdoorModel.Capacity
                                _excel.SetValue(MultiTopColumn, _multiRowOutdoor, outdoorCapacity.Name)
                                _multiRowOutdoor += 1
                            Next
                        Case Else
                    End Select
                    ' Called once per outdoor model whether or not anything was written, which
                    ' keeps the count in step with GetMaxProcess.
                    SetProgress()
                Next

                ' 室内機名出力
                For Each indoorModel As Midarel.Entity.IndoorModel In _parameter.EquipmentEntity.Indoor
                    ' Models 19 to 21 go to the column 7 and 8 block and model 26 is skipped
                    ' entirely. Every other model is split between the multi and custom blocks by
                    ' unit type.
                    Select Case indoorModel.No
                        Case 19, 20, 21
                            OutputOtherIndoorModels(indoorModel)
                        Case 26
                        Case Else
                            OutputIndoorModels(indoorModel.Capacity)
                    End Select
                    ' Called once per indoor model, including skipped ones, so _passProcess ends
                    ' equal to GetMaxProcess.
                    SetProgress()
                Next

                Try
                    ' Only IOException is rewrapped as an ApplicationException that carries its
                    ' message, which the outer handler reports as Cancel with that text. Any other
                    ' failure reaches the general handler and is reported with the exception
                    ' object.
                    _excel.Save(savePath)
                Catch ex As System.IO.IOException
                    Throw New ApplicationException(ex.Message, ex.InnerException)
                End Try

                ' Complete, with message 3 from the message manager, is reported only after the
                ' save has succeeded.
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Complete, GetMessage(3))
            Catch ex As ApplicationException
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancel, ex.Message)
            Catch ex As Exception
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancel, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Produces the same output as ModelOutput but runs on the caller's thread, raises no
        ''' progress or state events and leaves _passProcess untouched. Exceptions propagate to the
        ''' caller, including the ApplicationException made from an IOException on save.
        ''' </summary>
        Public Sub MakeModelList(ByVal savePath As String)

            If _excel IsNot Nothing Then _excel.Dispose()
            _excel = New Midarel.SFC.Controller.ExcelController()

            ' 中国機種マスター読込
            _excel.Load(String.Format("{0}\{1}", VALRIVIA.Framework.Util.AppUtils.GetAppPath(), VALRIVIA.Framework.Util.AppUtils.GetAppSetting("ModelList")))
            ' 適用シート変更
            _excel.Sheet = ModelSheetName

            _multiRowOutdoor = SetTopRow
            _multiRowIndoor = SetTopRow
            _customRow = SetTopRow
            _otherRow = SetTopRow

            '   ◇機種リスト出力  実機 BacnetIP Build 3
            '	　■集合モード
            '	　　室外ユニットの3馬力フリー、6馬力フリーが抜けてないか確認
            '	　　すでに抜けている。既存INIファイルに抜けている
            '	　■個別モード
            '	　　冷房集合は、4IN個別をサポートしているが、機種名は室内ユニット。
            '	　　そのため、冷房集合の個別AE-200、AE-50、上位は、室内の機種名だけが
            '	　　出力され、室外の機種名は出力されないのが正しい。
            '	　　ただし冷房集合は、6Hがあり、室外、室内の機種名を記載する。
            '	　　但し、冷房集合（個別）AE-200、AE-50は、室内名のみを記載する
            '	　　　16Hの冷房集合（個別）AE-200を選択した時の画面である。右側の機種名は室外**であった
            '	　　6Hの冷房集合（個別）AE-200を選択した時の画面である。右側の機種名は両方とも室外名が出力された

            ' 室外機名出力
            For Each outdoorModel As Midarel.Entity.OutdoorModel In _parameter.EquipmentEntity.Outdoor

                Select Case outdoorModel.No
                    Case 1, 2, 4, 16, 512, 1024, 2048

                        For Each outdoorCapacity As Midarel.Entity.OutdoorCapacity In outdoorModel.Capacity
                            _excel.SetValue(MultiTopColumn, _multiRowOutdoor, outdoorCapacity.Name)
                            _multiRowOutdoor += 1
                        Next
                    Case Else
                End Select
            Next

            ' 室内機名出力
            For Each indoorModel As Midarel.Entity.IndoorModel In _parameter.EquipmentEntity.Indoor
                Select Case indoorModel.No
                    Case 19, 20, 21
                        OutputOtherIndoorModels(indoorModel)
                    Case 26
                    Case Else
                        OutputIndoorModels(indoorModel.Capacity)
                End Select
            Next

            Try
                _excel.Save(savePath)
            Catch ex As System.IO.IOException
                Throw New ApplicationException(ex.Message, ex.InnerException)
            End Try

        End Sub

        ''' <summary>
        '''     機種リストマスター室内機出力
        ''' </summary>
        ''' <param name="capacity"></param>
        ''' <remarks>
        ''' ModelListMasterInMulti.xlsx
        ''' </remarks>
        Private Sub OutputIndoorModels(ByVal capacity As Midarel.Entity.IndoorCapacityCollection)
            ' DI_SDI capacities go to the custom block, with the matching outdoor capacity name in
            ' column 4 and their own name in column 5. All other capacities are listed by name
            ' alone in column 2.
            For Each indoorCapacity As Midarel.Entity.IndoorCapacity In capacity

                Select Case indoorCapacity.UnitType
                    Case UnitTypes.DI_SDI
                        Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = _parameter.EquipmentEntity.GetOutdoorCapacity(indoorCapacity.UnitType, indoorCapacity.OutdoorNo)
                        ' When no outdoor capacity matches, column 4 is left blank but the row
                        ' still advances, so the next pair does not overwrite this one.
                        If outdoorCapacity IsNot Nothing Then
                            _excel.SetValue(CustomTopColumn, _customRow, outdoorCapacity.Name)
                        End If
                        _excel.SetValue(5, _customRow, indoorCapacity.Name)
                        _customRow += 1
                    Case Else
                        _excel.SetValue(2, _multiRowIndoor, indoorCapacity.Name)
                        _multiRowIndoor += 1
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes each capacity of an indoor model to the other block. Column 7 gets a name only
        ''' when a matching outdoor capacity is found, and the indoor capacity name always goes to
        ''' column 8.
        ''' </summary>
        Private Sub OutputOtherIndoorModels(ByVal indoorModel As Midarel.Entity.IndoorModel)
            For Each indoorCapacity As Midarel.Entity.IndoorCapacity In indoorModel.Capacity
                Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = _parameter.EquipmentEntity.GetOutdoorCapacity(indoorCapacity.UnitType, indoorCapacity.OutdoorNo)
                If outdoorCapacity IsNot Nothing Then
                    Dim name As String
                    If indoorModel.No = 26 Then
                        ' 基本容量はモジュールを出力する
                        name = indoorCapacity.Name
                    Else
                        name = outdoorCapacity.Name
                    End If
                    _excel.SetValue(OtherTopColumn, _otherRow, name)
                End If
                ' As in OutputIndoorModels, the row advances even when column 7 stayed empty for
                ' lack of an outdoor match.
                _excel.SetValue(8, _otherRow, indoorCapacity.Name)
                _otherRow += 1
            Next
        End Sub

        ''' <summary>
        '''     チェック機器数
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetMaxProcess() As Integer
            ' Total steps for progress, because ModelOutput calls SetProgress once per outdoor
            ' model and once per indoor model. For example, 4 outdoor and 10 indoor models give
            ' 14, and the reported count runs from 1 to 14.
            Return _parameter.EquipmentEntity.Outdoor.Count + _parameter.EquipmentEntity.Indoor.Count
        End Function

#Region "進捗ステータス"

        ''' <summary>
        ''' Running count of processed models, sent as the progress value; only ModelOutput resets
        ''' it to 0.
        ''' </summary>
        Private _passProcess As Integer

        Protected Sub SetProgress()
            SetProgress(String.Empty, True)
        End Sub

        Protected Sub SetProgress(ByVal message As String)
            SetProgress(message, False)
        End Sub

        ''' <summary>
        ''' countUp decides whether this report also advances the count. The message-only overload
        ''' re-sends the current count with its text, while the parameterless overload advances the
        ''' count with an empty message.
        ''' </summary>
        Protected Sub SetProgress(ByVal message As String, ByVal countUp As Boolean)
            If countUp Then _passProcess += 1
            OnProgressChange(_passProcess, message)
        End Sub

#End Region

#Region "ステータス変更イベント"

        Protected Overridable Sub OnProcessStateChange(ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState)
            OnProcessStateChange(state, String.Empty)
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState, ByVal message As String)
            OnProcessStateChange(New VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState, ByVal ex As Exception)
            OnProcessStateChange(New VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, ex))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState, ByVal message As String, ByVal ex As Exception)
            OnProcessStateChange(New VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message, ex))
        End Sub

        ''' <summary>
        '''     ステータス変更イベントを起動
        ''' </summary>
        ''' <param name="e">変更データ</param>
        ''' <remarks>
        '''     呼び出し先のForm_Closeは呼び出し元のインスタンスではないため、Invokeが必要
        ''' </remarks>
        Protected Overridable Sub OnProcessStateChange(ByVal e As VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
            ' ProcessStateChangedEvent is the event's hidden delegate field, so nothing is invoked
            ' when no handler is attached. With a synchronizing object the call is queued
            ' asynchronously on that object's thread; otherwise handlers run on the calling
            ' thread.
            If ProcessStateChangedEvent IsNot Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    _synchronizingObject.BeginInvoke(ProcessStateChangedEvent, New Object() {Me, e})
                Else
                    RaiseEvent ProcessStateChanged(Me, e)
                End If
            End If
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
            OnProgressChange(percentage, String.Empty)
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
            OnProgressChange(New VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventArgs(percentage, message))
        End Sub

        ''' <summary>
        '''     ステータス変更イベントを起動
        ''' </summary>
        ''' <param name="e">変更データ</param>
        ''' <remarks>
        '''     呼び出し先のForm_Closeは呼び出し元のインスタンスではないため、Invokeが必要
        ''' </remarks>
        Protected Overridable Sub OnProgressChange(ByVal e As VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventArgs)
            ' Follows the same dispatch as OnProcessStateChange: skipped with no handlers, queued
            ' through the synchronizing object when one is set, and otherwise raised on the
            ' calling thread, which during ModelOutput is the worker thread.
            If ProgressChangedEvent IsNot Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    _synchronizingObject.BeginInvoke(ProgressChangedEvent, New Object() {Me, e})
                Else
                    RaiseEvent ProgressChanged(Me, e)
                End If
            End If
        End Sub

#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The workbook is released on the first call regardless of disposing; repeat calls do
            ' nothing.
            If Not Me.disposedValue Then
                If _excel IsNot Nothing Then _excel.Dispose()
                _excel = Nothing
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
        Public Sub Dispose() Implements IDisposable.Dispose
            ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region

    End Class
End Namespace
