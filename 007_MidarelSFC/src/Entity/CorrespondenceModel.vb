' Describes one supported model of a system type: its model number, default flag, name, target
' server type, update number, software and Web versions, allowed connection methods and a nested
' default-settings object. A collection class looks these models up. SystemType, No and
' DefaultModel are written as XML attributes, and XmlSerializer leaves out any property whose
' value equals its DefaultValue. Ordering and equality use different keys: CompareTo ranks only by
' SystemType and then No, while Equals also compares the name, server type, update, connection
' methods and DefaultSetting. Every collection lookup scans in insertion order and returns the
' first match or Nothing.
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.Utility

Namespace Entity

	''' <summary>
	''' 対応機種設定情報を提供します。
	''' </summary>
	Public Class CorrespondenceModel
		Implements ICloneable, IComparable(Of CorrespondenceModel), IComparable, IEquatable(Of CorrespondenceModel)

#Region "変数"

		''' <summary>
		''' システム種別
		''' </summary>
		<Xml.Serialization.XmlAttribute()> _
		<ComponentModel.DefaultValue(SystemTypes.NONE)> _
		Public Property SystemType As SystemTypes = SystemTypes.NONE

		''' <summary>
		''' 機種番号
		''' </summary>
		<Xml.Serialization.XmlAttribute()> _
		<ComponentModel.DefaultValue(0)> _
		Public Property No As Integer = 0

		''' <summary>
		''' デフォルト機種
		''' </summary>
		<Xml.Serialization.XmlAttribute()> _
		<ComponentModel.DefaultValue(False)> _
		Public Property DefaultModel As Boolean = False

		''' <summary>
		''' 機種名
		''' </summary>
		<ComponentModel.DefaultValue("")> _
		Public Property ModelName As String = String.Empty

		''' <summary>
		''' 対象サーバー種類
		''' </summary>
		<ComponentModel.DefaultValue(ServerTypes.None)> _
		Public Property TargetServerType As ServerTypes = ServerTypes.None

		''' <summary>
		''' アップデート番号
		''' </summary>
		<ComponentModel.DefaultValue(0)> _
		Public Property Update As Integer = 0

		''' <summary>
		''' アプリケーションバージョン
		''' </summary>
		<ComponentModel.DefaultValue("")> _
		Public Property SoftwareVersion As String = ""

		''' <summary>
		''' Webバージョン
		''' </summary>
		<ComponentModel.DefaultValue("")> _
		Public Property WebVersion As String = ""

		''' <summary>
		''' 使用できる接続方法の種類
		''' </summary>
		<ComponentModel.DefaultValue(ConnectionMethodType.None)> _
		Public Property UseConnectionSSL As ConnectionMethodType = ConnectionMethodType.None

		''' <summary>
		''' 既定設定
		''' </summary>
		Public Property DefaultSetting As CorrespondenceDefault = New CorrespondenceDefault

#End Region

		''' <summary>
		''' 複製する
		''' </summary>
		''' <returns>複製インスタンス</returns>
		Public Function Clone() As CorrespondenceModel
			' ICloneable_Clone builds the copy, with its own copy of DefaultSetting.
			Return CType(Me.ICloneable_Clone(), CorrespondenceModel)
		End Function

#Region "Implements ICloneable"

		Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
			' Every property is carried over, including SoftwareVersion and WebVersion, which
			' Equals ignores; a DefaultSetting of Nothing stays Nothing in the copy.
			Return New CorrespondenceModel() With {
				.SystemType = Me.SystemType, .No = Me.No, .DefaultModel = Me.DefaultModel, .ModelName = Me.ModelName, _
				.TargetServerType = Me.TargetServerType, .Update = Me.Update, .SoftwareVersion = Me.SoftwareVersion, _
				.WebVersion = Me.WebVersion, .UseConnectionSSL = Me.UseConnectionSSL, .DefaultSetting = If(Me.DefaultSetting Is Nothing, Nothing, Me.DefaultSetting.Clone())}
		End Function

#End Region

#Region "Implements IComparable"

		''' <summary>
		''' 現在のインスタンスを、同じ型の別のオブジェクトと比較します。
		''' </summary>
		''' <param name="obj">比較対象オブジェクト</param>
		''' <returns>比較結果</returns>
		Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
			' Nothing also fails the TypeOf test, so a null argument raises ArgumentException here
			' rather than ArgumentNullException.
			If (Not TypeOf (obj) Is CorrespondenceModel) Then
				Throw New ArgumentException("obj")
			End If
			Return CompareTo(DirectCast(obj, CorrespondenceModel))
		End Function

		''' <summary>
		''' 現在のインスタンスを、同じ型の別のオブジェクトと比較します。
		''' </summary>
		''' <param name="other">比較対象オブジェクト</param>
		''' <returns>比較結果</returns>
		Public Function CompareTo(ByVal other As CorrespondenceModel) As Integer Implements IComparable(Of CorrespondenceModel).CompareTo
			If ((other Is Nothing)) Then
				Throw New ArgumentNullException("other")
			End If

			' Orders by SystemType first and breaks ties with No; e.g. two models of the same
			' system type with No 3 and No 5 give a negative result. Other properties are ignored,
			' so a zero result does not mean Equals is True.
			Dim Comp As Integer = Me.SystemType.CompareTo(other.SystemType)
			If (Comp = 0) Then
				Comp = Me.No.CompareTo(other.No)
			End If
			Return Comp
		End Function

#End Region

#Region "Override Methods"

		''' <summary>
		''' このインスタンスを指定されたオブジェクトと比較します。
		''' </summary>
		''' <param name="obj">比較対象オブジェクト</param>
		''' <returns>比較結果</returns>
		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			' Nothing and objects of other types are simply unequal here, never an exception.
			If (Not TypeOf obj Is CorrespondenceModel) Then
				Return False
			End If
			Return Me.Equals(DirectCast(obj, CorrespondenceModel))
		End Function

		''' <summary>
		''' このインスタンスを別のオブジェクトと比較します。
		''' </summary>
		''' <param name="other">比較対象オブジェクト</param>
		''' <returns>判定結果</returns>
		Public Overloads Function Equals(ByVal other As CorrespondenceModel) As Boolean Implements IEquatable(Of CorrespondenceModel).Equals
			If (other Is Nothing) Then
				Return False
			End If
			' Compares eight properties with And, so every comparison is evaluated;
			' SoftwareVersion and WebVersion are not among them, so models that differ only there
			' count as equal.
			Return Me.SystemType.Equals(other.SystemType) And _
					Me.No.Equals(other.No) And _
					Me.DefaultModel.Equals(other.DefaultModel) And _
					Me.ModelName.Equals(other.ModelName) And _
					Me.TargetServerType.Equals(other.TargetServerType) And _
					Me.Update.Equals(other.Update) And _
					Me.UseConnectionSSL.Equals(other.UseConnectionSSL) And _
					Me.DefaultSetting.Equals(other.DefaultSetting)
		End Function

		''' <summary>
		''' このインスタンスのハッシュコードを返します。
		''' </summary>
		''' <returns>ハッシュコード</returns>
		Public Overrides Function GetHashCode() As Integer
			' XORs the hashes of the same eight properties Equals compares, which keeps equal
			' models at equal hash codes provided DefaultSetting's own Equals and GetHashCode
			' agree.
			Return Me.SystemType.GetHashCode() Xor _
				Me.No.GetHashCode() Xor _
				Me.DefaultModel.GetHashCode() Xor _
				Me.ModelName.GetHashCode() Xor _
				Me.TargetServerType.GetHashCode() Xor _
				Me.Update.GetHashCode() Xor _
				Me.UseConnectionSSL.GetHashCode() Xor _
				Me.DefaultSetting.GetHashCode()
		End Function

#End Region

#Region "Operators"

		''' <summary>
		''' 等号演算子
		''' </summary>
		''' <param name="x">左辺に指定された値</param>
		''' <param name="y">右辺に指定された値</param>
		''' <returns>判定結果</returns>
		Public Shared Operator =(ByVal x As CorrespondenceModel, ByVal y As CorrespondenceModel) As Boolean
			' Null cases: both Nothing gives True, and only x Nothing gives False; when x is set,
			' Equals(y) returns False for a Nothing y.
			If (Object.ReferenceEquals(x, Nothing)) Then
				Return Object.ReferenceEquals(y, Nothing)
			End If

			Return x.Equals(y)
		End Operator

		''' <summary>
		''' 不等号演算子
		''' </summary>
		''' <param name="x">左辺に指定された値</param>
		''' <param name="y">右辺に指定された値</param>
		''' <returns>判定結果</returns>
		Public Shared Operator <>(ByVal x As CorrespondenceModel, ByVal y As CorrespondenceModel) As Boolean
			Return Not (x = y)
		End Operator

#End Region

	End Class

	''' <summary>
	''' 対応機種設定情報列挙を表します。
	''' </summary>
	Public Class CorrespondenceModelCollection
		Inherits GenericCollection(Of CorrespondenceModel)
		Implements ICloneable

#Region "Implements ICloneable"

		''' <summary>
		''' 複製する
		''' </summary>
		''' <returns>複製インスタンス</returns>
		Public Function Clone() As CorrespondenceModelCollection
			Return CType(Me.CloneableClone(), CorrespondenceModelCollection)
		End Function

		''' <summary>
		''' Deep copy: each item is added as its own Clone, so editing the copy's models leaves this
		''' collection's models untouched.
		''' </summary>
		Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
			Dim collection = New CorrespondenceModelCollection
			For Each model As CorrespondenceModel In Me
				collection.Add(model.Clone)
			Next
			Return collection
		End Function

#End Region

		Public Function ToList() As System.Collections.IList
			Return MyBase.List
		End Function

		Public Function GetCorrespondenceModel(ByVal systemType As SystemTypes, ByVal no As Integer) As CorrespondenceModel
			For Each correspondence As CorrespondenceModel In Me
				' Matches on the SystemType and No pair, the same key CompareTo orders by; if
				' several items share that pair, the earliest one wins.
				If (correspondence.SystemType = systemType AndAlso correspondence.No = no) Then
					Return correspondence
				End If
			Next
			Return Nothing
		End Function

		Public Function GetCorrespondenceModelCollection(ByVal systemType As SystemTypes) As CorrespondenceModelCollection
			' The result holds the same model instances, not clones, so changes made through it
			' show in this collection; no match gives an empty collection, not Nothing.
			Dim collection = New CorrespondenceModelCollection
			For Each model As CorrespondenceModel In Me
				If (model.SystemType = systemType) Then
					collection.Add(model)
				End If
			Next
			Return collection
		End Function

		Public Function GetDefaultModel() As CorrespondenceModel
			' Ignores SystemType and returns the first model flagged DefaultModel in any system;
			' the overload below narrows the search to one system type.
			For Each model As CorrespondenceModel In Me
				If (model.DefaultModel) Then
					Return model
				End If
			Next
			Return Nothing
		End Function

		Public Function GetDefaultModel(ByVal systemType As SystemTypes) As CorrespondenceModel
			For Each model As CorrespondenceModel In Me
				If (model.SystemType = systemType AndAlso model.DefaultModel) Then
					Return model
				End If
			Next
			Return Nothing
		End Function

		Public Function GetModelWithUpdateNo(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal updateNo As Integer) As CorrespondenceModel
			For Each model As CorrespondenceModel In Me
				' System type, server type and update number must all match; e.g. a model with
				' Update 4 is not returned for updateNo 3.
				If (model.SystemType = systemType AndAlso model.TargetServerType = serverType AndAlso model.Update = updateNo) Then
					Return model
				End If
			Next
			Return Nothing
		End Function

	End Class

End Namespace
