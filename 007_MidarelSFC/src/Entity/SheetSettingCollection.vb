' Wraps a list of SheetSetting items so XML serialization writes them as SheetSetting elements
' inside SheetSettings.
Imports System.Xml.Serialization

Namespace Entity
	Public Class SheetSettingCollection
		<XmlArray("SheetSettings")> _
		<XmlArrayItem("SheetSetting", GetType(SheetSetting))> _
		Public ReadOnly Property Settings() As List(Of SheetSetting)
			Get
				Return _sheetSettingCollection
			End Get
		End Property

		Private _sheetSettingCollection As New List(Of SheetSetting)()
	End Class
End Namespace
