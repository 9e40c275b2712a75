' Groups four zone name lists, for sections, tenants, areas and the tenants covered by the monthly
' report. Each is written as a named XML array of ZoneNameEntity items. Each backing field starts
' as an empty collection, so the getters return Nothing only after a setter has stored Nothing.
Option Strict On

Namespace Entity

	''' <summary>
	''' エリア・テナント・区画名称設定
	''' </summary>
	Public Class ZoneNameSetting

#Region " Fields "

		''' <summary>区画名称コレクション</summary>
		Private _floorNames As ZoneNameCollection = New ZoneNameCollection()

		''' <summary>テナント名称コレクション</summary>
		Private _tenantNames As ZoneNameCollection = New ZoneNameCollection()

		''' <summary>エリア名称コレクション</summary>
		Private _areaNames As ZoneNameCollection = New ZoneNameCollection()

		''' <summary>月報表対象テナント設定</summary>
		Private _monthlyReportTenantSettings As ZoneNameCollection = New ZoneNameCollection()

#End Region

#Region " Properties "

		''' <summary>区画名称コレクション</summary>
		<System.Xml.Serialization.XmlArrayItem("FloorName", GetType(ZoneNameEntity))> _
		<System.Xml.Serialization.XmlArray("FloorNames")> _
		Public Property FloorNames() As ZoneNameCollection
			Get
				Return Me._floorNames
			End Get
			Set(ByVal value As ZoneNameCollection)
				' The setter stores the caller's collection itself, so later changes made through
				' that reference show up here.
				Me._floorNames = value
			End Set
		End Property

		''' <summary>テナント名称コレクション</summary>
		<System.Xml.Serialization.XmlArrayItem("TenantName", GetType(ZoneNameEntity))> _
		<System.Xml.Serialization.XmlArray("TenantNames")> _
		Public Property TenantNames() As ZoneNameCollection
			Get
				Return Me._tenantNames
			End Get
			Set(ByVal value As ZoneNameCollection)
				Me._tenantNames = value
			End Set
		End Property

		''' <summary>エリア名称コレクション</summary>
		<System.Xml.Serialization.XmlArrayItem("AreaName", GetType(ZoneNameEntity))> _
		<System.Xml.Serialization.XmlArray("AreaNames")> _
		Public Property AreaNames() As ZoneNameCollection
			Get
				Return Me._areaNames
			End Get
			Set(ByVal value As ZoneNameCollection)
				Me._areaNames = value
			End Set
		End Property

		''' <summary>月報表対象テナント設定</summary>
		<System.Xml.Serialization.XmlArrayItem("MonthlyReportTenant", GetType(ZoneNameEntity))> _
		<System.Xml.Serialization.XmlArray("MonthlyReportTenants")> _
		Public Property MonthlyReportTenants() As ZoneNameCollection
			Get
				' The property name differs from its field. The XML array takes its element name
				' from the attribute, "MonthlyReportTenants".
				Return Me._monthlyReportTenantSettings
			End Get
			Set(ByVal value As ZoneNameCollection)
				' Replacing the collection drops the previous one. Any reference a caller still
				' holds to the old collection no longer affects this setting.
				Me._monthlyReportTenantSettings = value
			End Set
		End Property

#End Region

	End Class
End Namespace
