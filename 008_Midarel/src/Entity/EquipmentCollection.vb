' Wraps a list of equipment entities serialized as Equipment elements.
Imports System.Xml.Serialization

Namespace Entity

    Public Class EquipmentCollection

        <XmlArrayItem("Equipment", GetType(EquipmentEntity))> _
        Public ReadOnly Property Items As New List(Of EquipmentEntity)

    End Class

End Namespace
