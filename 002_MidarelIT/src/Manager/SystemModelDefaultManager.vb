' Builds a system-model default by pairing a correspondence model with its matching BMS entry. The
' two lookups differ only in how the model is found, by model number or by server type plus update
' number. Both then fetch the BMS entry using the model's own system type and target server type.
' Data comes either from the files named in the constructor or, on first lookup, from
' parameterless managers.
Namespace Manager
    ''' <summary>
    ''' システムモデルデフォルト設定管理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SystemModelDefaultManager

        ''' <summary>
        ''' Set by the file-path constructor, or by PrepareSource the first time a lookup runs.
        ''' </summary>
        Private _systemModelNames As Entity.SystemModelNameEntity
        Private _bmsManager As Midarel.Manager.BmsManager

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="modelFilePath">システムモデル名称一覧設定ファイル</param>
        ''' <param name="bmsFilePath">BMS初期設定ファイル</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal modelFilePath As String, ByVal bmsFilePath As String)
            ' Both sources are read at once here, so later PrepareSource calls find them set and
            ' load nothing more.
            Dim manager As CorrespondenceModelManager = New CorrespondenceModelManager(modelFilePath)
            _systemModelNames = manager.Read()
            _bmsManager = New Midarel.Manager.BmsManager(bmsFilePath)
        End Sub

        ''' <summary>
        ''' システムモデルデフォルト設定を取得する。
        ''' </summary>
        ''' <param name="systemType">システム系統</param>
        ''' <param name="modelNo">モデル種類</param>
        ''' <param name="throwException">例外をスローするか。</param>
        ''' <returns>システムモデルデフォルト設定</returns>
        ''' <remarks></remarks>
        Public Function GetSystemModelDefault(ByVal systemType As SystemTypes, ByVal modelNo As Integer, Optional ByVal throwException As Boolean = True) As Entity.SystemModelDefault
            ' Loads default sources when the parameterless constructor left them empty.
            Call PrepareSource()

            Dim model As Entity.CorrespondenceModel = _systemModelNames.GetCorrespondenceModel(systemType, modelNo)
            ' A missing model returns Nothing when throwException is False and raises
            ' ArgumentException otherwise; a missing BMS entry is handled the same way.
            If model Is Nothing Then
                If Not throwException Then
                    Return Nothing
                Else
                    Throw New ArgumentException("対応するモデルが存在しません。")
                End If
            End If
            ' The BMS key comes from the model found, not from the caller's arguments.
            Dim bms As Midarel.Entity.BmsEntity = _bmsManager.GetBmsEntity(model.SystemType, model.TargetServerType)
            If bms Is Nothing Then
                If Not throwException Then
                    Return Nothing
                Else
                    Throw New ArgumentException("対応するモデル情報が存在しません。")
                End If
            End If

            Return New Entity.SystemModelDefault(model, bms)
        End Function

        ''' <summary>
        ''' 機器種別、バージョンを条件に情報を取得する。
        ''' </summary>
        ''' <param name="systemType">システム系統</param>
        ''' <param name="serverType">機器種別</param>
        ''' <param name="updateNo">更新番号</param>
        ''' <param name="throwException">例外をスローするか。</param>
        ''' <returns>システムモデルデフォルト設定</returns>
        ''' <remarks></remarks>
        Public Function GetDefaultWithUpdateNo(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal updateNo As Integer, Optional ByVal throwException As Boolean = True) As Entity.SystemModelDefault
            Call PrepareSource()

            ' Unlike GetSystemModelDefault, the model is found by system type, server type and
            ' update number together.
            Dim model As Entity.CorrespondenceModel = _systemModelNames.CorrespondenceModels.GetModelWithUpdateNo(systemType, serverType, updateNo)
            If model Is Nothing Then
                If Not throwException Then
                    Return Nothing
                Else
                    Throw New ArgumentException("対応するモデルが存在しません。")
                End If
            End If
            Dim bms As Midarel.Entity.BmsEntity = _bmsManager.GetBmsEntity(model.SystemType, model.TargetServerType)
            If bms Is Nothing Then
                If Not throwException Then
                    Return Nothing
                Else
                    Throw New ArgumentException("対応するモデル情報が存在しません。")
                End If
            End If

            Return New Entity.SystemModelDefault(model, bms)
        End Function

        '初期設定データを読み込む
        Private Sub PrepareSource()
            ' Each source is loaded only while it is still Nothing, so each instance loads it at
            ' most once.
            If _systemModelNames Is Nothing Then
                Dim manager As CorrespondenceModelManager = New CorrespondenceModelManager
                _systemModelNames = manager.Read()
            End If
            If _bmsManager Is Nothing Then
                _bmsManager = New Midarel.Manager.BmsManager
            End If
        End Sub

    End Class



End Namespace
