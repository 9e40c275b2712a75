' One named zone, covering an area, tenant or section. It is keyed by No and carries its name, a
' trailing name, a priority, a list display flag, a monthly report tenant number and a tally
' class. The constructors all start from the same defaults, which match the DefaultValue
' attributes. CloneableClone copies every property into a new instance. CompareTo orders by No
' only.
Option Strict On

Imports System.ComponentModel
Imports VALRIVIA.Framework.Collections

Namespace Entity

	''' <summary>
	''' エリア・テナント・区画名称
	''' </summary>
	Public Class ZoneNameEntity
		Implements ICloneable
		Implements IComparable

#Region " Properties "

		''' <summary>エリア・テナント・区画番号 プライマリキー</summary>
		<System.Xml.Serialization.XmlAttribute()> _
		Public Property No() As Integer

		''' <summary>エリア・テナント・区画名称</summary>
		Public Property Name() As String

		''' <summary>エリア・テナント・区画後尾名称</summary>
		<DefaultValue("")> _
		Public Property AfterName() As String

		''' <summary>優先順位</summary>
		<DefaultValue(1)> _
		Public Property Size() As Integer

		''' <summary>一覧表示 可</summary>
		<DefaultValue(ListDisplays.Display)> _
		Public Property ListDisplayValidity() As ListDisplays

		''' <summary>月報表対象テナント番号</summary>
		<DefaultValue(0)> _
		Public Property MonthlyReportTenantNo() As Integer

		''' <summary>集計区分</summary>
		<DefaultValue(TallyClassifications.Tenant)> _
		Public Property TallyClassification() As TallyClassifications

#End Region

#Region " Constructor "

		''' <summary>
		''' No is left at 0. Every other property is set to the same value as its DefaultValue
		''' attribute, so properties left out when serializing come back unchanged. The strings
		''' start empty rather than Nothing.
		''' </summary>
		Public Sub New()
			Me.Name = String.Empty
			Me.AfterName = String.Empty
			Me.Size = 1
			Me.ListDisplayValidity = ListDisplays.Display
			Me.MonthlyReportTenantNo = 0
			Me.TallyClassification = TallyClassifications.Tenant
		End Sub

		''' <summary>
		''' エリア・テナント・区画番号と共にこのインスタンスを初期化します
		''' </summary>
		''' <param name="no">エリア・テナント・区画番号</param>
		Public Sub New(ByVal no As Integer)
			' Calling Me.New() first applies the defaults, and then only No is overwritten.
			Me.New()
			Me.No = no
		End Sub

		''' <summary>
		''' エリア・テナント・区画番号と名称、優先順位をセットして初期化します
		''' </summary>
		''' <param name="no">エリア・テナント・区画番号</param>
		''' <param name="name">名称</param>
		''' <param name="size">優先順位</param>
		Public Sub New(ByVal no As Integer, ByVal name As String, ByVal size As Integer)
			' The defaults are applied first. AfterName, ListDisplayValidity,
			' MonthlyReportTenantNo and TallyClassification keep them.
			Me.New()
			Me.No = no
			Me.Name = name
			Me.Size = size
		End Sub

#End Region

#Region " Clone "

		''' <summary>
		''' 複製を作成します
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Public Function Clone() As ZoneNameEntity
			Return DirectCast(Me.CloneableClone, ZoneNameEntity)
		End Function

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Protected Function CloneableClone() As Object

			' _no, _name and _afterName are the backing fields VB generates for the
			' auto-properties, so reading them equals reading the properties. Every member is an
			' Integer, an enum or an immutable string.
			Return New ZoneNameEntity() With {.No = Me._no, _
																				.Name = Me._name, _
																				.AfterName = Me._afterName, _
																				.Size = Me.Size, _
																				.ListDisplayValidity = Me.ListDisplayValidity, _
																				.MonthlyReportTenantNo = Me.MonthlyReportTenantNo, _
																				.TallyClassification = Me.TallyClassification}

		End Function

		''' <summary>
		''' この名称エンティティの複製を返します
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Private Function Clone1() As Object Implements System.ICloneable.Clone
			Return Me.CloneableClone()
		End Function

#End Region

#Region " IComparable "

		''' <summary>
		''' このインスタンスを、指定したオブジェクトと比較し、いずれが大きいかを相対的に評価する。
		''' </summary>
		''' <param name="obj">比較対象のオブジェクト。</param>
		''' <returns>比較の相対評価に応じて integer を返す。
		''' 0 --- obj が渡されたインスタンスと同じ順位であることを示す。
		''' 1 --- obj が渡されたインスタンスより後であることを示す。
		''' -1 --- obj が渡されたインスタンスより前であることを示す。 
		''' </returns>
		Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

			' Nothing and any other type give 0, so they are treated as the same rank as this
			' entity.
			If TypeOf obj IsNot ZoneNameEntity Then
				Return 0
			End If

			Dim other As ZoneNameEntity = DirectCast(obj, ZoneNameEntity)
			' The raw difference is returned, not -1, 0 or 1. For example, No 5 against 2 gives 3.
			' Sorters use only the sign.
			Return Me.No - other.No

		End Function

#End Region

	End Class

End Namespace
