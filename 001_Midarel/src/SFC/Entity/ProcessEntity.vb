' Holds one ProcessTypes value and its list of OrderEntity items, and answers two queries over
' that list. CheckSameFileOrder looks for a file-type order whose Name matches the target,
' ignoring case. GetMatchOrders keeps, in list order, each order whose optional condition in its
' first SubValue passes CheckMatchSetting, which passes the split fields on to
' SettingValidator.Validate.
Imports Midarel.SFC.Manager
Imports Midarel.Entity

Namespace SFC.Entity

	Public Class ProcessEntity

		Public Sub New()
			Order = New Generic.List(Of OrderEntity)
		End Sub

		Private _ProcessType As ProcessTypes
		Private _Order As Generic.List(Of OrderEntity)

		Public Property ProcessType() As ProcessTypes
			Get
				Return _ProcessType
			End Get
			Set(ByVal value As ProcessTypes)
				_ProcessType = value
			End Set
		End Property

		Public Property Order() As Generic.List(Of OrderEntity)
			Get
				Return _Order
			End Get
			Set(ByVal value As Generic.List(Of OrderEntity))
				_Order = value
			End Set
		End Property

		Public Function CheckSameFileOrder(ByVal targetFile As String) As Boolean
			For Each order As OrderEntity In Me.Order
				If order.ObjectType = ObjectTypes.File AndAlso order.Name.Equals(targetFile, StringComparison.OrdinalIgnoreCase) Then
					Return True
				End If
			Next
			Return False
		End Function

		Public Function GetMatchOrders(ByVal settings As Settings, ByVal systemDefault As SystemModelDefault) As OrderEntity()
            Dim list As New Generic.List(Of OrderEntity)
            For Each order As OrderEntity In Me.Order
                If order.SubValue.Count > 0 Then
                    ' For example, "A,B,C,True" splits into four fields and is checked. "A,B" has
                    ' only two fields, so that order is kept without a check, as are orders with
                    ' no SubValue.
                    Dim settingInfo() As String = order.SubValue(0).Split(","c)
                    If settingInfo.Length > 2 AndAlso Not CheckMatchSetting(settings, systemDefault, settingInfo) Then
                        Continue For
                    End If
                End If
                list.Add(order)
            Next
            Return list.ToArray()
        End Function

		Private Function CheckMatchSetting(ByVal settings As Settings, ByVal systemDefault As SystemModelDefault, ByVal values() As String) As Boolean
			Dim classification As String = values(0)
			Dim set1 As String = values(1)
			Dim set2 As String = values(2)

			Dim 論理和 As Boolean = False
			' Fields 3 and 4 are optional flags. Each counts as True only when it equals "True"
			' ignoring case, so " True" with a leading space, "1", or a missing field all give
			' False.
			If values.Length > 3 Then
				論理和 = values(3).Equals(Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
			End If

			Dim 第三の属性として許可 As Boolean = False
			If values.Length > 4 Then
				第三の属性として許可 = values(4).Equals(Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
			End If

			Return SettingValidator.Validate(settings, systemDefault, classification, set1, set2, 論理和, 第三の属性として許可)
		End Function

	End Class

End Namespace
