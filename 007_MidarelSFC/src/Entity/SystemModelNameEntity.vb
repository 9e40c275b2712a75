' Holds the standard model data: a country type and a collection of correspondence models, with
' lookups that pass straight through to that collection. The collection is created in the
' constructor and exposed read-only. XmlSerializer therefore fills that same instance, and the
' lookup methods do not find it Nothing.
Option Strict On
Option Explicit On
Namespace Entity
    ''' <summary>
    ''' 標準データエンティティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SystemModelNameEntity
        ''' <summary>
        ''' Assigned only in the constructor, since the property has no setter.
        ''' </summary>
        Private _correspondenceModelCollection As CorrespondenceModelCollection
        ''' <summary>中間CAN仕向種別</summary>
        Private _CountryType As CountryTypes

        ''' <summary>
        ''' 中間CAN仕向種別
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CountryType() As CountryTypes
            Get
                Return _CountryType
            End Get
            Set(ByVal value As CountryTypes)
                _CountryType = value
            End Set
        End Property

        ''' <summary>
        '''標準データコレクション
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlArrayItem(GetType(CorrespondenceModel))> _
        Public ReadOnly Property CorrespondenceModels() As CorrespondenceModelCollection
            Get
                Return _correspondenceModelCollection
            End Get
        End Property

        Public Sub New()
            ' A new entity starts as CountryTypes.Other until deserialization or a caller sets it.
            Me.CountryType = CountryTypes.Other
            _correspondenceModelCollection = New CorrespondenceModelCollection
        End Sub

        ''' <summary>
        ''' 標準データ取得
        ''' </summary>
        ''' <param name="systemType"></param>
        ''' <param name="no"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCorrespondenceModel(ByVal systemType As SystemTypes, ByVal no As Integer) As CorrespondenceModel

            ' Delegates to the collection's lookup by system type and number. That collection
            ' decides what is returned when nothing matches.
            Return _correspondenceModelCollection.GetCorrespondenceModel(systemType, no)

        End Function

        ''' <summary>
        ''' 標準データコレクション取得
        ''' </summary>
        ''' <param name="systemType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCorrespondenceModelCollection(ByVal systemType As SystemTypes) As CorrespondenceModelCollection

            ' Delegates to the collection to pick the models for one system type.
            Return _correspondenceModelCollection.GetCorrespondenceModelCollection(systemType)

        End Function

        ''' <summary>
        ''' デフォルト設定を返す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDefaultModel(ByVal systemType As SystemTypes) As CorrespondenceModel

            ' Delegates to the collection for the default model of a system type.
            Return _correspondenceModelCollection.GetDefaultModel(systemType)

        End Function


    End Class
End Namespace
