' Loads the equipment model catalogue from XML at construction and returns one entry for each
' frequency and customer pair. The constructor first reads an optional pointer file. It then loads
' the main model XML named by the "Model" app setting, replacing or adding the single entry that
' the extra file supplies. Finally it records that entry's frequency and customer. The collection
' is sorted once so that GetModel can binary-search it.
Imports System.IO
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util
Imports Midarel.Common
Imports Midarel.Entity
Imports Midarel.SFC.Entity

Namespace Manager
    Public Class EquipmentManager
        ''' <summary>
        ''' Pointer file in the application folder; it deserializes to an AdditionalModel whose Path
        ''' names a second model XML.
        ''' </summary>
        Private ReadOnly AdditionalModelFileName As String = "modelxml_path.config"

        Private _equipments As EquipmentCollection
        ''' <summary>
        ''' These three fields stay 0, Nothing and False unless SetAdditionalSetting confirms the
        ''' additional entry.
        ''' </summary>
        Private _AdditionalFrequency As Int32
        Private _AdditionalCustomer As String
        Private _HasAdditionalModel As Boolean

#Region "プロパティ"

        Public ReadOnly Property AdditionalFrequency() As Int32
            Get
                Return _AdditionalFrequency
            End Get
        End Property

        Public ReadOnly Property AdditionalCustomer() As String
            Get
                Return _AdditionalCustomer
            End Get
        End Property

        Public ReadOnly Property HasAdditionalModel() As Boolean
            Get
                Return _HasAdditionalModel
            End Get
        End Property

#End Region 'プロパティ

#Region "コンストラクタ"

        Public Sub New()
            ' The order matters: ReadModelXml needs the AdditionalModel to merge it, and
            ' SetAdditionalSetting checks the merged collection.
            Dim addModel As AdditionalModel = ReadAdditionalModel()
            ReadModelXml(addModel)
            SetAdditionalSetting(addModel)
        End Sub

#End Region 'コンストラクタ

#Region "公開メソッド"

        Public Function GetModel(ByVal frequency As Int32, _
                                 ByVal customer As String) As EquipmentEntity
            ' BinarySearch depends on the Sort at the end of ReadModelXml; the probe entity
            ' carries only Frequency and Customer.
            Dim index As Int32 = _
                _equipments.Items.BinarySearch( _
                    New EquipmentEntity() With { _
                        .Frequency = frequency, _
                        .Customer = customer _
                    })
            ' An unknown pair throws an ApplicationException with no message.
            If index < 0 Then
                Throw New ApplicationException()
            End If
            Dim value As EquipmentEntity = _equipments.Items(index)
            ' The lists are sorted in place on the entry held by the collection, on every call, so
            ' all callers share the same sorted instance.
            value.Outdoor.Sort()
            For Each model As OutdoorModel In value.Outdoor
                model.Capacity.Sort()
            Next
            value.Indoor.Sort()
            For Each model As IndoorModel In value.Indoor
                model.Capacity.Sort()
            Next
            Return value
        End Function

#End Region 'メソッド

#Region "非公開メソッド"

        Private Function ReadAdditionalModel() As AdditionalModel
            '追加するモデルの一覧ファイルのパス
            Dim addModelFilePath As String _
                = Path.Combine(AppUtils.GetAppPath(), AdditionalModelFileName)
            '追加するモデルを登録したXMLへのパスを取得
            Dim deserializer As New XmlFileSerializer(Of AdditionalModel)
            Dim result As AdditionalModel = Nothing
            ' Any failure reading or deserializing the pointer file is traced and yields Nothing,
            ' as does a Path that does not exist; either way the additional model is simply not
            ' used.
            Try
                result = deserializer.Deserialize(addModelFilePath)
                If Not IO.File.Exists(result.Path) Then
                    result = Nothing
                End If
            Catch ex As Exception
                Midarel.Common.Trace.Write(ex)
            End Try
            Return result
        End Function

        Private Sub ReadModelXml(ByVal addModel As AdditionalModel)
            ' 事前に読み込んだモデルXMLを読み込む
            Dim modelFilePath As String _
                = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Model"))
            Dim _deserializer As New XmlFileSerializer(Of EquipmentCollection)
            ' Unlike the pointer file, this read is not wrapped in a Try here, so its errors leave
            ' the constructor.
            _equipments = _deserializer.Deserialize(modelFilePath)

            If addModel IsNot Nothing Then
                Dim _modelAdd As EquipmentCollection = _
                    _deserializer.Deserialize(addModel.Path)
                ' Only one entry is taken from the additional file: the first that matches the
                ' pointer's frequency and customer.
                Dim _findModel As EquipmentEntity = _
                    _modelAdd.Items.Find(Function(item As EquipmentEntity) _
                                            item.Frequency = addModel.Frequency AndAlso _
                                            item.Customer = addModel.Customer)
                If _findModel IsNot Nothing Then
                    Dim _matchIndex As Int32 = _
                        _equipments.Items.FindIndex(Function(item As EquipmentEntity) _
                                                        item.Frequency = addModel.Frequency AndAlso _
                                                        item.Customer = addModel.Customer)
                    ' An existing entry with the same pair is replaced; otherwise the new entry is
                    ' appended.
                    If 0 <= _matchIndex Then
                        _equipments.Items(_matchIndex) = _findModel
                    Else
                        _equipments.Items.Add(_findModel)
                    End If
                End If
            End If
            ' Sorting after the merge keeps the list ordered for the BinarySearch in GetModel.
            _equipments.Items.Sort()
        End Sub

        Private Sub SetAdditionalSetting(ByVal addModel As AdditionalModel)
            If addModel IsNot Nothing Then
                ' Only a frequency of 50 or 60 is accepted, and the pair must also exist in the
                ' merged collection.
                If addModel.Frequency = 50 OrElse addModel.Frequency = 60 Then
                    Dim _match As EquipmentEntity = _
                        _equipments.Items.Find(Function(item As EquipmentEntity) _
                                                    item.Frequency = addModel.Frequency AndAlso _
                                                    item.Customer = addModel.Customer)
                    If _match IsNot Nothing Then
                        _AdditionalFrequency = addModel.Frequency
                        _AdditionalCustomer = addModel.Customer
                        _HasAdditionalModel = True
                    End If
                End If
            End If
        End Sub

#End Region

    End Class
End Namespace
