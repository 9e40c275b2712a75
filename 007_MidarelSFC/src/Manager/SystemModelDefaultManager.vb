' Builds SystemModelDefault objects by joining an entry from the model correspondence table with
' the matching BMS information. Lookup works either by system type and model number or by system
' type, server type and module update number. Both lookups share the same failure handling,
' controlled by throwException. The table and the BmsManager come either eagerly from files passed
' to the constructor or lazily, from their default locations, through PrepareSource on the first
' lookup.
Imports Midarel.SFC.Entity
Imports Midarel.Manager

Namespace Manager

    ''' <summary>
    '''     機種EnofResourceマネージャー
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SystemModelDefaultManager

        ''' <summary>機種名一覧</summary>
        Private _systemModelNames As SystemModelNameEntity
        ''' <summary>BMS情報管理クラス</summary>
        Private _bmsManager As Midarel.Manager.BmsManager

        ''' <summary>
        '''     初期化
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        '''     初期化
        ''' </summary>
        ''' <param name="modelFilePath"></param>
        ''' <param name="bmsFilePath"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal modelFilePath As String, ByVal bmsFilePath As String)
            ' Reading here makes a file that deserializes to Nothing fail at construction with
            ' InvalidOperationException rather than on the first lookup.
            Dim corrManager As New CorrespondenceModelManager(modelFilePath)
            _systemModelNames = corrManager.Read()

            _bmsManager = New BmsManager(bmsFilePath)
        End Sub

        ''' <summary>
        '''     機種対応表アクセス文字列取得
        ''' </summary>
        ''' <param name="systemType">システム名</param>
        ''' <param name="modelNo">機種No.</param>
        ''' <param name="throwException">例外スローをするフラグ</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSystemModelDefault(ByVal systemType As SystemTypes, ByVal modelNo As Integer, Optional ByVal throwException As Boolean = True) As SystemModelDefault
            Dim result As SystemModelDefault

            ' Ensures both sources exist, so instances made with the parameterless constructor
            ' load the defaults here on first use.
            PrepareSource()

            ' 対応名称を取得する
            Dim correspondenceModel As Midarel.SFC.Entity.CorrespondenceModel = _systemModelNames.GetCorrespondenceModel(systemType, modelNo)
            ' With throwException False a missing entry yields Nothing; otherwise it throws
            ' ArgumentException. Its message differs from the missing-BMS case, so the two
            ' failures can be told apart.
            If correspondenceModel Is Nothing Then
                If Not throwException Then
                    result = Nothing
                Else
                    Throw New ArgumentException("対応するモデルが存在しません。")
                End If
            Else
                ' BMS情報取得
                Dim bmsEntity As Midarel.Entity.BmsEntity = _bmsManager.GetBmsEntity(correspondenceModel.SystemType, correspondenceModel.TargetServerType)
                ' The BMS entry was looked up by the system type and target server type stored on
                ' the correspondence entry, not by the systemType argument. A miss follows the
                ' same throwException rule.
                If bmsEntity Is Nothing Then
                    If Not throwException Then
                        result = Nothing
                    Else
                        Throw New ArgumentException("対応するモデル情報が存在しません。")
                    End If
                Else
                    result = New SystemModelDefault(correspondenceModel, bmsEntity)
                End If
            End If

            Return result
        End Function

        ''' <summary>
        '''     バージョンから機種情報を取得
        ''' </summary>
        ''' <param name="systemType">システム名</param>
        ''' <param name="serverType">サーバ種別</param>
        ''' <param name="updateNo">モジュールアップデート番号</param>
        ''' <param name="throwException">例外スローをするフラグ</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDefaultWithUpdateNo(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal updateNo As Integer, Optional ByVal throwException As Boolean = True) As SystemModelDefault
            Dim result As SystemModelDefault

            PrepareSource()

            ' 対応名称を取得する
            Dim correspondenceModel As Midarel.SFC.Entity.CorrespondenceModel = _systemModelNames.CorrespondenceModels.GetModelWithUpdateNo(systemType, serverType, updateNo)
            ' The entry is found by server type and update number through the correspondence
            ' collection, which is the only difference from GetSystemModelDefault; the BMS join
            ' and error handling that follow are the same.
            If correspondenceModel Is Nothing Then
                If Not throwException Then
                    result = Nothing
                Else
                    Throw New ArgumentException("対応するモデルが存在しません。")
                End If
            Else
                ' BMS情報取得
                Dim bmsEntity As Midarel.Entity.BmsEntity = _bmsManager.GetBmsEntity(correspondenceModel.SystemType, correspondenceModel.TargetServerType)
                If bmsEntity Is Nothing Then
                    If Not throwException Then
                        result = Nothing
                    Else
                        Throw New ArgumentException("対応するモデル情報が存在しません。")
                    End If
                Else
                    result = New SystemModelDefault(correspondenceModel, bmsEntity)
                End If
            End If

            Return result
        End Function

        ''' <summary>
        '''     アクセス準備
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PrepareSource()
            ' Each source is created only while still Nothing, so objects set by the two-argument
            ' constructor are kept and the defaults are loaded once after a successful read.
            If _systemModelNames Is Nothing Then
                Dim corrManager As New CorrespondenceModelManager()
                _systemModelNames = corrManager.Read()
            End If

            If _bmsManager Is Nothing Then
                _bmsManager = New BmsManager
            End If
        End Sub

    End Class

End Namespace
