' Converts a centralized controller settings file from one correspondence model to another.
' Convert validates the paths and both models' conversion flags. ConvertSetting then reads the
' source file through SettingManager and retargets it to the destination model. SetInitialValue
' and its two helpers fill in defaults for features the destination supports but the source did
' not. The converted settings are written to the destination path and recorded in the project file
' history held by the parameter object. The helpers change the settings object in place, and they
' rely on the model number and server type already being switched to the destination.
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Namespace Controller
    ''' <summary>変換Controllerクラス </summary>
    Public Class ConvertController

#Region "フィールド"

        ''' <summary>
        ''' Supplies the project entity whose history collection receives each converted file; it is
        ''' set once in the constructor and can never be Nothing afterwards.
        ''' </summary>
        Private ReadOnly _parameter As Midarel.SFC.Entity.Parameter

#End Region

#Region "コンストラクタ"

        ''' <summary>変換Controllerクラスのインスタンスを初期化します。</summary>
        ''' <param name="parameter">パラメータオブジェクト</param>
        ''' <exception cref="ArgumentNullException">parameterがNothing参照の場合</exception>
        Public Sub New(ByVal parameter As Midarel.SFC.Entity.Parameter)

            If parameter Is Nothing Then
                Throw New ArgumentNullException("parameter")
            End If

            Me._parameter = parameter

        End Sub

#End Region

#Region "インスタンスメソッド"

        ''' <summary>集中コントローラ設定ファイルを変換します。</summary>
        ''' <param name="sourceFilePath">変換元のファイルパス</param>
        ''' <param name="sourceModel">変換元の対応モデルクラス</param>
        ''' <param name="destinationFilePath">変換先のファイルパス</param>
        ''' <param name="destinationModel">変換先の対応モデルクラス</param>
        ''' <exception cref="System.IO.FileNotFoundException">変換元のファイルが見つからない場合</exception>
        ''' <exception cref="ArgumentException">destinationFilePathがNothing参照、あるいは空白の場合。ファイルパスが等しい場合。変換先のモデルがNothing参照あるいは変換可能ではない場合。</exception>
        ''' <exception cref="ArgumentNullException">変換先モデル,変換元のモデルがNothing参照の場合</exception>
        Public Sub Convert(ByVal sourceFilePath As String, ByVal sourceModel As Midarel.SFC.Entity.CorrespondenceModel, _
                           ByVal destinationFilePath As String, ByVal destinationModel As Midarel.SFC.Entity.CorrespondenceModel)

            ' File.Exists returns False for a Nothing or empty path, so a missing source path is
            ' reported as FileNotFoundException, and sourceFilePath is known to be non-Nothing for
            ' the ToUpperInvariant comparison below.
            If IO.File.Exists(sourceFilePath) = False Then
                Throw New IO.FileNotFoundException("変換元ファイルが見つかりませんでした。", sourceFilePath)
            End If

            ' The paths are compared case-insensitively as plain strings, so "C:\a.dat" and
            ' "c:\A.DAT" count as the same file, while a relative and an absolute spelling of one
            ' file are not matched.
            If String.IsNullOrEmpty(destinationFilePath) Then
                Throw New ArgumentException("変換先ファイルが指定されていません。", "destinationFilePath")
            ElseIf sourceFilePath.ToUpperInvariant = destinationFilePath.ToUpperInvariant Then
                Throw New ArgumentException("変換元と変換先が同じです。")
            End If

            ' Convertion is a flag set: a destination needs the Destination bit and a source needs
            ' the Source bit. For example, a model whose flags hold only Source passes as a source
            ' but is rejected here, with its ModelName in the message.
            If destinationModel Is Nothing Then
                Throw New ArgumentNullException("destinationModel")
            ElseIf (destinationModel.DefaultSetting.Convertion And ConvertionUses.Destination) <> ConvertionUses.Destination Then
                Throw New ArgumentException(String.Format("{0} は変換可能なモデルではありません。", destinationModel.ModelName), "destinationModel")
            End If

            If sourceModel Is Nothing Then
                Throw New ArgumentNullException("sourceModel")
            ElseIf (sourceModel.DefaultSetting.Convertion And ConvertionUses.Source) <> ConvertionUses.Source Then
                Throw New ArgumentException(String.Format("{0} は変換可能なモデルではありません。", sourceModel.ModelName), "sourceModel")
            End If

            ' Reading and retargeting happen in memory, so the destination file is touched only
            ' after all validation and conversion succeed.
            Dim settings = ConvertSetting(sourceFilePath, sourceModel, destinationModel)

            Dim manager As New Midarel.SFC.Manager.SettingManager

            manager.Write(destinationFilePath, settings)

            ' History is added after the write, so if Write throws, no history entry is recorded.
            Me._parameter.ProjectEntity.HistoryCollection.AddFileHistory(destinationFilePath, settings)

        End Sub

        ''' <summary>集中コントローラ設定ファイルを変換します。</summary>
        ''' <param name="sourceFilePath">変換元の設定ファイルパス</param>
        ''' <param name="sourceModel">変換元のモデルクラス</param>
        ''' <param name="destinationModel">変換先のモデルクラス</param>
        ''' <returns>変換された設定クラス</returns>
        Private Function ConvertSetting(ByVal sourceFilePath As String, _
                                        ByVal sourceModel As Midarel.SFC.Entity.CorrespondenceModel, _
                                        ByVal destinationModel As Midarel.SFC.Entity.CorrespondenceModel) As Midarel.Entity.Settings

            Dim manager As New Midarel.SFC.Manager.SettingManager

            ' The Settings object returned by Read is changed in place and returned as the
            ' converted result.
            Dim settings = manager.Read(sourceFilePath)

            ' These two values must be switched before SetInitialValue runs.
            ' SetInitialControlObjects builds its default entries from them, and
            ' SetInitialControlModels passes ServerType to the default control-mode factory.
            settings.SystemModelNo = destinationModel.No
            settings.ServerType = destinationModel.TargetServerType

            SetInitialValue(settings, sourceModel, destinationModel)

            Return settings

        End Function

        ''' <summary>
        ''' 初期化が必要なオブジェクトをデフォルト値で設定します
        ''' </summary>
        Private Sub SetInitialValue(ByVal settings As Midarel.Entity.Settings, _
                                    ByVal sourceModel As Midarel.SFC.Entity.CorrespondenceModel, _
                                    ByVal destinationModel As Midarel.SFC.Entity.CorrespondenceModel)

            ' The graph bounds are reset to the defaults for the file's current temperature unit
            ' whenever the destination allows graph settings, whatever the source held.
            If destinationModel.DefaultSetting.AllowSettingGraph = True Then
                settings.SystemSetting.TemperatureGraphDisplayMinimum = Utility.TemperatureUtility.GetGraphDisplayMinimum(settings.SystemSetting.TemperatureUnit, Nothing)
                settings.SystemSetting.TemperatureGraphDisplayMaximum = Utility.TemperatureUtility.GetGraphDisplayMaximum(settings.SystemSetting.TemperatureUnit, Nothing)
            End If

            ' For other destinations the reboot time read from the source is kept unchanged.
            If destinationModel.DefaultSetting.NeedWebReboot = True Then
                settings.SystemSetting.WebRebootTime = Utility.SettingUtility.WebRebootDefaultTime
            End If

            ' Both helpers compare the two models' DefaultSetting flags, so only features newly
            ' gained by the destination are reset.
            Me.SetInitialControlObjects(settings, sourceModel, destinationModel)
            Me.SetInitialControlModels(settings, sourceModel, destinationModel)

        End Sub

        ''' <summary>
        ''' 子機制御対象の不足分をデフォルト値で補完します
        ''' </summary>
        Private Sub SetInitialControlObjects(ByVal settings As Midarel.Entity.Settings, _
                                             ByVal sourceModel As Midarel.SFC.Entity.CorrespondenceModel, _
                                             ByVal destinationModel As Midarel.SFC.Entity.CorrespondenceModel)

            ' This temporary Settings has the same system type and the destination server type and
            ' model number. After InitializeSystemSetting, it holds the default control object
            ' entries.
            Dim dummy = New Midarel.Entity.Settings(settings.SystemType) With {.ServerType = settings.ServerType, _
                                                                            .SystemModelNo = settings.SystemModelNo}
            Midarel.SFC.Utility.SettingUtility.InitializeSystemSetting(dummy)

            '制御対象を設定するローカルメソッド
            Dim SetControlObject As Action(Of ControlObjects) = _
                Sub(targetType As ControlObjects)

                    ' SetControlObject replaces an existing entry of the given type with the
                    ' default from dummy. If settings has no entry of that type, FindIndex returns
                    ' -1 and nothing is added.
                    Dim targetIndex = settings.ControlCommunicationSetting.Objects.FindIndex( _
                        Function(x) x.Objects = targetType)

                    If targetIndex > -1 Then
                        settings.ControlCommunicationSetting.Objects(targetIndex) = _
                            dummy.ControlCommunicationSetting.Objects.Find( _
                                Function(x) x.Objects = targetType)
                    End If

                End Sub

            '換気モード
            If destinationModel.DefaultSetting.AllowControlObjectVentilationMode = True AndAlso _
               sourceModel.DefaultSetting.AllowControlObjectVentilationMode = False Then
                ' The main entry and its Refer counterpart are reset together. For example, a
                ' source without ventilation mode converted to a destination with it gets default
                ' VentilationMode and VentilationModeRefer entries, while features shared by both
                ' models keep the source's values.
                SetControlObject(ControlObjects.VentilationMode)
                SetControlObject(ControlObjects.VentilationModeRefer)
            End If

            '換気風量
            If destinationModel.DefaultSetting.AllowControlObjectVentilationCapacity = True AndAlso _
               sourceModel.DefaultSetting.AllowControlObjectVentilationCapacity = False Then
                SetControlObject(ControlObjects.VentilationCapacity)
                SetControlObject(ControlObjects.VentilationCapacityRefer)
            End If

            '換気運転
            If destinationModel.DefaultSetting.AllowControlObjectVentilationOperation = True AndAlso _
                sourceModel.DefaultSetting.AllowControlObjectVentilationOperation = False Then
                SetControlObject(ControlObjects.VentilationOperation)
                SetControlObject(ControlObjects.VentilationOperationRefer)
            End If

        End Sub

        ''' <summary>
        ''' 子機制御モードの不足分をデフォルト値で補完します
        ''' </summary>
        Private Sub SetInitialControlModels(ByVal settings As Midarel.Entity.Settings, _
                                            ByVal sourceModel As Midarel.SFC.Entity.CorrespondenceModel, _
                                            ByVal destinationModel As Midarel.SFC.Entity.CorrespondenceModel)

            If destinationModel.DefaultSetting.EnableControlModels <> AllowControlModels.None Then

                Dim targetModels = AllowControlModels.None

                ' Each enum value counts only when all its bits are set in the destination and not
                ' all are set in the source. Example: a destination with AirCapacityMulti Or
                ' VentilationMode and a source with AirCapacityMulti give targetModels =
                ' VentilationMode.
                For Each model As AllowControlModels In [Enum].GetValues(GetType(AllowControlModels))
                    If (destinationModel.DefaultSetting.EnableControlModels And model) = model AndAlso _
                       (sourceModel.DefaultSetting.EnableControlModels And model) <> model Then
                        targetModels = targetModels Or model
                    End If
                Next

                If targetModels <> AllowControlModels.None Then
                    For Each indoor In settings.ZoneSetting.GetIndoorList
                        ' Only indoor units with ParentID 0 receive defaults; all others are left
                        ' as read.
                        If indoor.ParentID = 0 Then
                            ' A fresh default entity is built for each unit from that unit, the
                            ' temperature unit and the destination server type. Only the field
                            ' groups of newly gained flags are copied from it, so modes the source
                            ' already had keep their values.
                            Dim dummy = Utility.SettingUtility.InitializeControlModeEntity(indoor, settings.SystemSetting.TemperatureUnit, settings.ServerType)
                            If (targetModels And AllowControlModels.AirCapacityMulti) = AllowControlModels.AirCapacityMulti Then
                                indoor.ControlLink.Mode.AirCapacityAuto = dummy.AirCapacityAuto
                                indoor.ControlLink.Mode.AirCapacityHH = dummy.AirCapacityHH
                                indoor.ControlLink.Mode.AirCapacityHP = dummy.AirCapacityHP
                                indoor.ControlLink.Mode.AirCapacityLP = dummy.AirCapacityLP
                                indoor.ControlLink.Mode.AirCapacityH = dummy.AirCapacityH
                                indoor.ControlLink.Mode.AirCapacityL = dummy.AirCapacityL
                            End If
                            If (targetModels And AllowControlModels.VentilationStatus) = AllowControlModels.VentilationStatus Then
                                indoor.ControlLink.Mode.VentilationStatus = dummy.VentilationStatus
                            End If
                            If (targetModels And AllowControlModels.VentilationCapacity) = AllowControlModels.VentilationCapacity Then
                                indoor.ControlLink.Mode.VentilationCapacityH = dummy.VentilationCapacityH
                                indoor.ControlLink.Mode.VentilationCapacityL = dummy.VentilationCapacityL
                                indoor.ControlLink.Mode.VentilationCapacityU = dummy.VentilationCapacityU
                            End If
                            If (targetModels And AllowControlModels.VentilationMode) = AllowControlModels.VentilationMode Then
                                indoor.ControlLink.Mode.VentilationMode24H = dummy.VentilationMode24H
                                indoor.ControlLink.Mode.VentilationModeAuto = dummy.VentilationModeAuto
                                indoor.ControlLink.Mode.VentilationModeHeat = dummy.VentilationModeHeat
                                indoor.ControlLink.Mode.VentilationModeNight = dummy.VentilationModeNight
                                indoor.ControlLink.Mode.VentilationModeNormal = dummy.VentilationModeNormal
                            End If

                        End If
                    Next
                End If

            End If

        End Sub

#End Region

    End Class

End Namespace
