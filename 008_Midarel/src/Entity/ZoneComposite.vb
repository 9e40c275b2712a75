' Holds a tree of zones whose leaves are indoor-unit settings, and answers queries over that tree.
' Nearly every public method is a thin entry point that calls a private recursive overload with Me
' and, where needed, a fresh result list, and the walk then visits children depth-first in list
' order. The queries match indoor units by the Server, InterfaceNo and LineAddress they share with
' another unit or an outdoor unit, and by the parent/child link between IsParent, ParentID and
' ModelID. The two Set methods write numbers back into the indoor settings, using the full indoor
' list together with an OutdoorSettingCollection.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports valriviaFramework.Common
Imports Midarel.Entity

Namespace Entity
    Partial Public Class ZoneComposite
        Inherits ZoneComponent
        ''' <summary>
        ''' Chains to the named constructor, so a zone created with no arguments is named "New
        ''' Node".
        ''' </summary>
        Public Sub New()
            MyClass.New("New Node")
        End Sub
        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
        ''' <summary>
        ''' Backing list for Children; it may hold both zones and indoor settings, and every
        ''' recursive walk in this class reads it through Children.
        ''' </summary>
        Private _children As List(Of ZoneComponent) = New List(Of ZoneComponent)()
        ''' <summary>
        ''' The element type is abstract, so the two kinds of child are named for XmlSerializer.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem(GetType(ZoneComposite)), System.Xml.Serialization.XmlArrayItem(GetType(IndoorSetting))>
        Public ReadOnly Property Children() As List(Of ZoneComponent)
            Get
                Return _children
            End Get
        End Property
        ''' <summary>
        ''' Adds only a direct child; nothing checks for duplicates, and the component is not
        ''' removed from any zone that already holds it.
        ''' </summary>
        Public Overrides Sub Add(ByVal component As ZoneComponent)
            _children.Add(component)
        End Sub

        Public Overrides Sub Remove(ByVal component As ZoneComponent)
            _children.Remove(component)
        End Sub
        Public Overrides Sub RemoveAll()
            _children.Clear()
        End Sub
        ''' <summary>
        ''' Level 0 means direct child zones of this zone. Level 1 means their child zones, and so
        ''' on. Indoor settings are never removed here, although a removed zone takes its whole
        ''' subtree with it.
        ''' </summary>
        Public Sub RemoveLevel(ByVal level As Integer)
            Me.RemoveLevel(level, 0, Me)
        End Sub
        ''' <summary>
        ''' Collects matches first and removes them after the loop, because removing from a List
        ''' while For Each walks it throws InvalidOperationException.
        ''' </summary>
        Private Sub RemoveLevel(ByVal targetLevel As Integer, ByVal nowLevel As Integer, ByVal composite As ZoneComposite)
            Dim removeItemList As List(Of ZoneComponent) = New List(Of ZoneComponent)()
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is ZoneComposite Then
                    Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                    ' At the target depth a zone is marked for removal and not descended into.
                    ' Shallower zones are recursed with the depth raised by one.
                    If targetLevel = nowLevel Then
                        removeItemList.Add(zoneComposite)
                    Else
                        Me.RemoveLevel(targetLevel, nowLevel + 1, zoneComposite)
                    End If
                End If
            Next
            For Each component As ZoneComponent In removeItemList
                composite.Remove(component)
            Next
        End Sub
        ''' <summary>
        ''' Recurses into every child zone, then drops this zone's own indoor settings whose
        ''' DrawOutdoorUnitNo equals outdoorNo. A zone left empty by this is kept.
        ''' </summary>
        Public Sub RemoveByOutdoorNo(ByVal outdoorNo As Integer)
            Dim removeItemList As List(Of ZoneComponent) = New List(Of ZoneComponent)()
            For Each component As ZoneComponent In _children
                If TypeOf component Is ZoneComposite Then
                    CType(component, ZoneComposite).RemoveByOutdoorNo(outdoorNo)
                ElseIf TypeOf component Is IndoorSetting Then
                    If CType(component, IndoorSetting).DrawOutdoorUnitNo = outdoorNo Then
                        removeItemList.Add(component)
                    End If
                End If
            Next
            ' Deferred removal, for the same enumeration reason as in RemoveLevel.
            For Each component As ZoneComponent In removeItemList
                _children.Remove(component)
            Next
        End Sub
        ''' <summary>
        ''' Fills node from this zone and adds one child TreeNode per child zone, recursively.
        ''' Indoor settings get no tree node, and Tag points back to the composite so a selected
        ''' node maps to its zone.
        ''' </summary>
        Public Overrides Sub Enumerate(ByVal node As TreeNode)
            node.Tag = Me
            node.Text = Me.Name
            For Each component As ZoneComponent In Me.Children
                If TypeOf component Is ZoneComposite Then
                    Dim zoneNode As TreeNode = New TreeNode()
                    node.Nodes.Add(zoneNode)
                    CType(component, ZoneComposite).Enumerate(zoneNode)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 連結している室内機Settingリストの取得 接続台数カウント関連
        ''' </summary>
        ''' <param name="outdoor"> OutdoorSetting </param>
        ''' <param name="isParentOnly"> 代表機のみか？(Nullも含む) </param>
        ''' <returns> 室内機設定リスト </returns>
        Public Function GetConnectedIndoorList(ByVal outdoor As OutdoorSetting, ByVal isParentOnly As Boolean) As List(Of IndoorSetting)
            ' Starts the depth-first walk from this zone with an empty list; the same list
            ' instance is filled and returned through all levels.
            Return Me.GetConnectedIndoorList(outdoor, Me, New List(Of IndoorSetting)(), isParentOnly)
        End Function

        ''' <summary>
        ''' 連結している室内機Settingリストの取得
        ''' </summary>
        ''' <param name="outdoor"> OutdoorSetting </param>
        ''' <param name="composite">対象のゾーンコンポジット </param>
        ''' <param name="list">機能内で使用するデータリスト(引数は空リストでよい)</param>
        ''' <param name="isParentOnly">true:代表機のみを返す</param>
        ''' <returns>対象室内機のリスト</returns>
        Private Function GetConnectedIndoorList(ByVal outdoor As OutdoorSetting, _
                                                ByVal composite As ZoneComposite, _
                                               ByVal list As List(Of IndoorSetting), _
                                               ByVal isParentOnly As Boolean) As List(Of IndoorSetting)
            ' Every child that is not a zone is cast to IndoorSetting, so the tree is expected to
            ' hold only these two kinds.
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is ZoneComposite Then
                    Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                    list = Me.GetConnectedIndoorList(outdoor, zoneComposite, list, isParentOnly)
                Else
                    Dim indoor As IndoorSetting = CType(component, IndoorSetting)
                    ' With isParentOnly False every indoor unit is tested. With True only units
                    ' whose IsParent is set are tested.
                    If Not isParentOnly OrElse indoor.IsParent Then
                        '代表機と子機の判断
                        If indoor.Server = outdoor.Server AndAlso _
                            indoor.InterfaceNo = outdoor.InterfaceNo AndAlso _
                            indoor.LineAddress = outdoor.LineAddress AndAlso _
                            indoor.FileWrite = Permissions.Allowed Then
                            ' A non-custom outdoor accepts every address match. A custom outdoor
                            ' also requires its IndoorSerialNo to equal the indoor unit's ModelID.
                            If Not outdoor.IsCustom OrElse outdoor.IndoorSerialNo = indoor.ModelID Then
                                list.Add(indoor)
                            End If
                        End If
                    End If
                End If
            Next
            Return list
        End Function
        ''' <summary>
        ''' Returns the backslash-joined zone names from this zone down to the zone that directly
        ''' holds item, without item's own name. For example, if Root holds Floor1 and Floor1 holds
        ''' item, the result is "Root\Floor1". It returns an empty string when item is not in the
        ''' tree.
        ''' </summary>
        Public Function GetFullPath(ByVal item As ZoneComponent) As String
            Return GetFullPath(item, Me)
        End Function
        Private Function GetFullPath(ByVal item As ZoneComponent, ByVal composite As ZoneComposite) As String
            If composite.Children.Contains(item) Then
                ' Me is the composite being searched here, because each level re-enters through
                ' the public overload of the child zone.
                Return Me.Name
            Else
                For Each subItem As ZoneComponent In composite.Children
                    If TypeOf subItem Is ZoneComposite Then
                        ' The child's path already starts with its own name, so prefixing this
                        ' zone's name builds the path one level at a time.
                        Dim subPath As String = CType(subItem, ZoneComposite).GetFullPath(item)
                        If Not String.IsNullOrEmpty(subPath) Then
                            Return String.Format("{0}\{1}", Me.Name, subPath)
                        End If
                    End If
                Next
            End If
            Return String.Empty
        End Function
        ''' <summary>
        ''' Collects, from the whole tree, the multi units with write permission at item's Server,
        ''' InterfaceNo and LineAddress that belong to item's family.
        ''' </summary>
        Public Function GetFamilyGroup(ByVal item As IndoorSetting) As List(Of IndoorSetting)
            Return GetFamilyGroup(item, Me, New List(Of IndoorSetting)())
        End Function
        ''' <summary>
        ''' 特定室内機の家族グループ取得
        ''' </summary>
        ''' <param name="item">対象の室内機設定</param>
        ''' <param name="composite">対象のゾーンコンポジット</param>
        ''' <param name="list">機能内で使用するデータリスト(引数は空リストでよい)</param>
        ''' <returns>対象室内機のリスト</returns>
        Private Function GetFamilyGroup(ByVal item As IndoorSetting, ByVal composite As ZoneComposite, ByVal list As List(Of IndoorSetting)) As List(Of IndoorSetting)
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is IndoorSetting Then
                    Dim indoor As IndoorSetting = CType(component, IndoorSetting)
                    If indoor.FileWrite = Permissions.Allowed AndAlso indoor.IsMulti AndAlso _
                        item.Server = indoor.Server AndAlso item.InterfaceNo = indoor.InterfaceNo AndAlso item.LineAddress = indoor.LineAddress Then
                        ' A child unit matches units sharing its ParentID. A parent unit matches
                        ' units whose ParentID is its own ModelID. Item itself is always kept when
                        ' it passes the filter above.
                        If Not item.IsParent AndAlso item.ParentID = indoor.ParentID Then
                            list.Add(indoor)
                        ElseIf item.IsParent AndAlso item.ModelID = indoor.ParentID Then
                            list.Add(indoor)
                        ElseIf item Is indoor Then
                            list.Add(indoor)
                        End If
                    End If
                ElseIf TypeOf component Is ZoneComposite Then
                    Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                    list = Me.GetFamilyGroup(item, zoneComposite, list)
                End If
            Next
            Return list
        End Function
        ''' <summary>
        ''' Same family rules as GetFamilyGroup, but without the Server, InterfaceNo and LineAddress
        ''' match, so family members at any address are returned.
        ''' </summary>
        Public Function GetFamilyGroupAll(ByVal item As IndoorSetting) As List(Of IndoorSetting)
            Return GetFamilyGroupAll(item, Me, New List(Of IndoorSetting)())
        End Function
        ''' <summary>
        ''' 特定室内機の家族グループ取得
        ''' </summary>
        ''' <param name="item">対象の室内機設定</param>
        ''' <param name="composite">対象のゾーンコンポジット</param>
        ''' <param name="list">機能内で使用するデータリスト(引数は空リストでよい)</param>
        ''' <returns>対象室内機のリスト ※配管長非表示でも取得</returns>
        Private Function GetFamilyGroupAll(ByVal item As IndoorSetting, ByVal composite As ZoneComposite, ByVal list As List(Of IndoorSetting)) As List(Of IndoorSetting)
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is IndoorSetting Then
                    Dim indoor As IndoorSetting = CType(component, IndoorSetting)
                    If indoor.FileWrite = Permissions.Allowed AndAlso indoor.IsMulti Then
                        If Not item.IsParent AndAlso item.ParentID = indoor.ParentID Then
                            list.Add(indoor)
                        ElseIf item.IsParent AndAlso item.ModelID = indoor.ParentID Then
                            list.Add(indoor)
                        ElseIf item Is indoor Then
                            list.Add(indoor)
                        End If
                    End If
                ElseIf TypeOf component Is ZoneComposite Then
                    Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                    list = Me.GetFamilyGroupAll(item, zoneComposite, list)
                End If
            Next
            Return list
        End Function
        ''' <summary>
        ''' 全室内機のリストの取得
        ''' </summary>
        ''' <returns>対象の室内機リスト</returns>
        Public Function GetIndoorList() As List(Of IndoorSetting)
            ' Searches subzones too; equivalent to GetIndoorList(True).
            Return GetIndoorList(Me, New List(Of IndoorSetting), True)
        End Function

        ''' <summary>
        ''' 全室内機のリストの取得
        ''' </summary>
        ''' <param name="isSearchChildren">子ゾーンを含めるか？</param>
        ''' <returns>対象の室内機リスト</returns>
        Public Function GetIndoorList(ByVal isSearchChildren As Boolean) As List(Of IndoorSetting)
            Return GetIndoorList(Me, New List(Of IndoorSetting), isSearchChildren)
        End Function
        ''' <summary>
        ''' 全室内機のリストの取得
        ''' </summary>
        ''' <param name="composite">対象のゾーンコンポジット</param>
        ''' <param name="list">機能内で使用するデータリスト(引数は空リストでよい)</param>
        ''' <returns>対象の室内機リスト</returns>
        Private Function GetIndoorList(ByVal composite As ZoneComposite, ByVal list As List(Of IndoorSetting), ByVal isSearchchildren As Boolean) As List(Of IndoorSetting)
            ' Each zone adds its own indoor settings before visiting its subzones. So for Root
            ' holding unit A and zone Z, with Z holding unit B, the order is A, B.
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is IndoorSetting Then
                    list.Add(CType(component, IndoorSetting))
                End If
            Next
            ' With isSearchChildren False only this zone's direct indoor settings are returned.
            If isSearchchildren Then
                For Each component As ZoneComponent In composite.Children
                    If TypeOf component Is ZoneComposite Then
                        Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                        list = Me.GetIndoorList(zoneComposite, list, isSearchchildren)
                    End If
                Next
            End If
            Return list
        End Function
        ''' <summary>
        ''' Returns the first indoor setting whose ModelID equals no, searching depth-first in child
        ''' order, or Nothing if none matches.
        ''' </summary>
        Public Function GetIndoorSetting(ByVal no As Integer) As IndoorSetting
            Return GetIndoorSetting(Me, no)
        End Function
        Private Function GetIndoorSetting(ByVal composite As ZoneComposite, ByVal no As Integer) As IndoorSetting
            Dim indoor As IndoorSetting = Nothing
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is IndoorSetting Then
                    Dim indoorSetting As IndoorSetting = CType(component, IndoorSetting)
                    If indoorSetting.ModelID = no Then
                        indoor = indoorSetting
                        Exit For
                    End If
                Else
                    ' Any child that is not an IndoorSetting is treated as a zone and searched; a
                    ' match found there ends the outer loop.
                    indoor = GetIndoorSetting(CType(component, ZoneComposite), no)
                    If indoor IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
            Return indoor
        End Function
        ''' <summary>
        ''' 未使用のユニット番号を採番する
        ''' </summary>
        ''' <returns>ユニット番号</returns>
        Public Function GetNewUnitNo() As Integer
            ' Starts at 0, so an empty tree yields 1. Units with ModelIDs 3, 7 and 5 yield 8, and
            ' gaps below the maximum are not reused.
            Dim newNo As Integer = 0
            For Each indoor As IndoorSetting In GetIndoorList(True)
                If newNo < indoor.ModelID Then
                    newNo = indoor.ModelID
                End If
            Next
            Return newNo + 1
        End Function

        ''' <summary>
        ''' グループの室内機リスト取得
        ''' </summary>
        ''' <param name="item">対象の室内機設定</param>
        ''' <param name="isParentOnly">代表機のみか？</param>
        ''' <returns>対象室内機のリスト</returns>
        Public Function GetLineList(ByVal item As IndoorSetting, ByVal isParentOnly As Boolean) As List(Of IndoorSetting)
            Return GetLineList(item, Me, New List(Of IndoorSetting), isParentOnly)
        End Function
        ''' <summary>
        ''' Returns units on item's Server, InterfaceNo and LineAddress that are of a compatible
        ''' kind, across the whole tree.
        ''' </summary>
        Private Function GetLineList(ByVal item As IndoorSetting, ByVal composite As ZoneComposite, ByVal list As List(Of IndoorSetting), ByVal isParentOnly As Boolean) As List(Of IndoorSetting)
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is IndoorSetting Then
                    Dim indoor As IndoorSetting = CType(component, IndoorSetting)

                    '種類の確認
                    If item.IsMulti Then
                        ' A multi item accepts any multi unit. A non-multi item accepts only units
                        ' with the same UnitType.
                        If Not indoor.IsMulti Then
                            Continue For
                        End If
                    Else
                        If indoor.UnitType <> item.UnitType Then
                            Continue For
                        End If
                    End If

                    'グループの確認
                    If item.Server = indoor.Server AndAlso _
                        item.InterfaceNo = indoor.InterfaceNo AndAlso _
                        item.LineAddress = indoor.LineAddress AndAlso _
                        Not item.FileWrite = Permissions.NotAllowed Then
                        ' The permission tested is item's, not the candidate's. When item's
                        ' FileWrite is NotAllowed the result stays empty.
                        If isParentOnly Then
                            '代表機削除時
                            If indoor.IsParent Then
                                list.Add(indoor)
                            End If

                        Else
                            list.Add(indoor)
                        End If
                    End If
                ElseIf TypeOf component Is ZoneComposite Then
                    Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                    list = Me.GetLineList(item, zoneComposite, list, isParentOnly)
                End If
            Next
            Return list
        End Function
        ''' <summary>
        ''' 同1サーバーの室内機リストの取得
        ''' </summary>
        ''' <param name="serverNo">サーバーNo.</param>
        ''' <returns>対象の室内機リスト</returns>
        Public Function GetIndoorListToServer(ByVal serverNo As Integer) As List(Of IndoorSetting)
            '対象の室内機設定リストを返却用室内機設定リストに追加
            Dim indoorlist As New List(Of IndoorSetting)
            ' Filters the full list, subzones included, in GetIndoorList order.
            For Each indoor As IndoorSetting In Me.GetIndoorList()
                If indoor.Server = serverNo Then
                    indoorlist.Add(indoor)
                End If
            Next
            Return indoorlist
        End Function

        ''' <summary>
        ''' 同1サーバー同ポートの室内機リストの取得
        ''' </summary>
        ''' <param name="serverNo">サーバーNo.</param>
        ''' <returns>対象の室内機リスト</returns>
        Public Function GetindoorListToInterface(ByVal serverNo As Integer, ByVal interfaceNo As Integer) As List(Of IndoorSetting)
            '対象の室内機設定リストを返却用室内機設定リストに追加
            Dim indoorlist As New List(Of IndoorSetting)
            For Each indoor As IndoorSetting In Me.GetIndoorList()
                If indoor.Server = serverNo AndAlso indoor.InterfaceNo = interfaceNo Then
                    indoorlist.Add(indoor)
                End If
            Next
            Return indoorlist
        End Function

        ''' <summary>
        ''' 同1サーバーのCOMBO以外室内機リストの取得
        ''' </summary>
        ''' <param name="serverNo">サーバーNo.</param>
        ''' <returns>対象の室内機リスト</returns>
        Public Function GetOtherList(ByVal serverNo As Integer) As List(Of IndoorSetting)
            '対象の室内機設定リストを返却用室内機設定リストに追加
            Dim indoorlist As New List(Of IndoorSetting)
            For Each indoor As IndoorSetting In Me.GetIndoorList()
                ' Keeps units on the given server that are custom or generic, with multi units
                ' excluded unless they also carry one of these flags.
                If indoor.Server = serverNo AndAlso (indoor.IsCustom OrElse indoor.IsGeneric) Then
                    indoorlist.Add(indoor)
                End If
            Next
            Return indoorlist
        End Function
        ''' <summary>
        ''' 自身を含むゾーンの取得
        ''' </summary>
        ''' <param name="item">対象 ZoneComponent</param>
        ''' <returns>自身を含むゾーンコンポジット</returns>
        Public Function GetZone(ByVal item As ZoneComponent) As ZoneComposite
            ' Returns the zone that directly contains item: this zone itself, a descendant zone
            ' found depth-first, or Nothing.
            Return GetZone(item, Me)
        End Function
        Private Function GetZone(ByVal item As ZoneComponent, ByVal composite As ZoneComposite) As ZoneComposite
            ' Contains uses the element's Equals, so what counts as a match depends on how
            ' ZoneComponent compares.
            If composite.Children.Contains(item) Then
                Return composite
            End If
            For Each subItem As ZoneComponent In composite.Children
                If TypeOf subItem Is ZoneComposite Then
                    Dim result As ZoneComposite = CType(subItem, ZoneComposite).GetZone(item)
                    If result IsNot Nothing Then
                        Return result
                    End If
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' ZoneCompositeのリストの取得
        ''' </summary>
        ''' <returns>ゾーンコンポジットのリスト</returns>
        Public Function GetZoneList() As List(Of ZoneComposite)
            ' Pre-order list of zones, this zone first and then each subtree in child order.
            Return GetZoneList(Me, New List(Of ZoneComposite))
        End Function
        Private Function GetZoneList(ByVal composite As ZoneComposite, ByVal list As List(Of ZoneComposite)) As List(Of ZoneComposite)
            list.Add(composite)
            For Each component As ZoneComponent In composite.Children
                If TypeOf component Is ZoneComposite Then
                    Dim zoneComposite As ZoneComposite = CType(component, ZoneComposite)
                    list = Me.GetZoneList(zoneComposite, list)
                End If
            Next
            Return list
        End Function
        ''' <summary>
        ''' 内部室内機向けの室外機ユニットNo.を設定します。
        ''' </summary>
        ''' <param name="outdoorCollection">室外機設定コレクション</param>
        ''' <param name="equipment">EquipmentEntity</param>
        ''' <remarks>
        ''' Multiは連結数ロジックで対応。
        ''' Custom・Genericは自身をカウントすることで、非Multiは連結数が１であるため通すカウントに気をつけて実装する。
        ''' </remarks>
        Public Sub SetOutdoorUnitNo(ByVal outdoorCollection As OutdoorSettingCollection, ByVal equipment As EquipmentEntity)
            ' maxMtNo and tempCount survive across server changes. Custom and generic numbering
            ' restarts at 1 only when a new, different non-zero multi maximum is found.
            Dim maxMtNo As Integer = 0
            Dim tempCount As Integer = 1

            ' Count of interfaces that have custom or generic outdoor units but no multi unit. The
            ' count is split into servers below the current one and the current server itself.
            Dim nonMtInterfaceCount_beforeServer As Integer = 0
            Dim nonMtInterfaceCount_thisServer As Integer = 0
            Dim beforeServer As Integer = -1
            Dim sortedIndoorList As List(Of IndoorSetting) = Me.GetIndoorList
            ' List.Sort uses IndoorSetting's own comparison. The server block below runs each time
            ' Server differs from the previous unit, so it assumes the sort keeps units with equal
            ' Server together.
            sortedIndoorList.Sort()
            For Each indoor As IndoorSetting In sortedIndoorList
                ' Recomputes everything from server 0 up to this unit's server, so each count
                ' covers all lower-numbered servers as well.
                If beforeServer <> indoor.Server Then
                    '最大MultiNo.の決定
                    Dim mutilineMaxMtNo As Integer = 0
                    nonMtInterfaceCount_beforeServer = 0
                    nonMtInterfaceCount_thisServer = 0
                    For count As Integer = 0 To indoor.Server
                        '選択されたサーバーの各Interfaceを確認
                        Dim mtInterfaceList As New Dictionary(Of Integer, Integer)
                        ' Per server, each interface maps to its number of multi outdoor units. An
                        ' interface with only custom or generic outdoor units is entered with 0.
                        For Each outdoor As OutdoorSetting In outdoorCollection.GetOutdoorListToServer(count, equipment, Me)
                            If outdoor.IsMulti Then
                                'Multiなので接続Multi最大数を確認
                                If mutilineMaxMtNo < outdoor.No Then
                                    mutilineMaxMtNo = outdoor.No
                                End If
                                If mtInterfaceList.ContainsKey(outdoor.InterfaceNo) Then
                                    mtInterfaceList(outdoor.InterfaceNo) += 1
                                Else
                                    mtInterfaceList.Add(outdoor.InterfaceNo, 1)
                                End If
                            ElseIf outdoor.IsCustom OrElse outdoor.IsGeneric Then
                                'COMBOの場合
                                If Not mtInterfaceList.ContainsKey(outdoor.InterfaceNo) Then
                                    mtInterfaceList.Add(outdoor.InterfaceNo, 0)
                                End If
                            End If
                        Next
                        '改めてInterface単位で処理
                        For Each interfaceNo As Integer In mtInterfaceList.Keys
                            ' Only interfaces with no multi outdoor unit are counted, and each is
                            ' counted once, however many custom or generic units it has.
                            If mtInterfaceList(interfaceNo) = 0 Then
                                If count = indoor.Server Then
                                    nonMtInterfaceCount_thisServer += 1
                                Else
                                    nonMtInterfaceCount_beforeServer += 1
                                End If
                            End If
                        Next
                    Next
                    'IndoorSettingのサーバー変更時、MultiのMT最大値が前回と異なっていればtempCountを初期化し、MT最大値を更新する
                    If mutilineMaxMtNo <> 0 AndAlso maxMtNo <> mutilineMaxMtNo Then
                        ' mutilineMaxMtNo is the largest multi outdoor No over servers 0 through
                        ' the current one, because it is declared outside the per-server loop.
                        maxMtNo = mutilineMaxMtNo
                        tempCount = 1
                    End If
                    beforeServer = indoor.Server
                End If
                If indoor.IsMulti Then
                    Dim outdoor As OutdoorSetting = outdoorCollection.GetConnectedOutdoorSetting(indoor)
                    ' Multi units take their connected outdoor No shifted past the non-multi
                    ' interfaces of lower servers. With No 3 and one such interface below, the
                    ' unit gets 4.
                    indoor.OutdoorUnitNo = outdoor.No + nonMtInterfaceCount_beforeServer
                ElseIf indoor.IsCustom OrElse indoor.IsGeneric Then
                    ' Custom and generic units are numbered after the multi range. With maxMtNo 3,
                    ' one non-multi interface on a lower server and none on this one, the first
                    ' unit gets 1+3+1+0 = 5 and the next gets 6.
                    indoor.OutdoorUnitNo = tempCount + maxMtNo + nonMtInterfaceCount_beforeServer + nonMtInterfaceCount_thisServer
                    tempCount += 1
                End If
            Next
        End Sub
        ''' <summary>
        ''' 内部室内機向けの室外機ローカルシリアルNo.を設定します。
        ''' </summary>
        ''' <param name="outdoorCollection">室外機設定コレクション</param>
        ''' <param name="equipment">EquipmentEntity</param>
        ''' <remarks>
        ''' Multiは連結数ロジックで対応。
        ''' Custom・Genericは自身をカウントすることで、非Multiは連結数が１であるため通すカウントに気をつけて実装する。
        ''' </remarks>
        Public Sub SetOutdoorLocalSerialNo(ByVal outdoorCollection As OutdoorSettingCollection, ByVal equipment As EquipmentEntity)
            ' Same scheme as SetOutdoorUnitNo, but it reads LocalSerialNo instead of No and writes
            ' OutdoorLocalSerialNo.
            Dim maxMtNo As Integer = 0
            Dim tempCount As Integer = 1

            Dim nonMtInterfaceCount_beforeServer As Integer = 0
            Dim nonMtInterfaceCount_thisServer As Integer = 0
            Dim beforeServer As Integer = -1
            Dim sortedIndoorList As List(Of IndoorSetting) = Me.GetIndoorList
            sortedIndoorList.Sort()
            For Each indoor As IndoorSetting In sortedIndoorList
                If beforeServer <> indoor.Server Then
                    '最大MultiNo.の決定
                    Dim mutilineMaxMtNo As Integer = 0
                    nonMtInterfaceCount_beforeServer = 0
                    nonMtInterfaceCount_thisServer = 0
                    For count As Integer = 0 To indoor.Server
                        '選択されたサーバーの各Interfaceを確認
                        Dim mtInterfaceList As New Dictionary(Of Integer, Integer)
                        For Each outdoor As OutdoorSetting In outdoorCollection.GetOutdoorListToServer(count, equipment, Me)
                            ' Unlike SetOutdoorUnitNo, only outdoor units with IsParent set
                            ' contribute to the maximum and to the interface counts.
                            If outdoor.IsParent Then
                                If outdoor.IsMulti Then
                                    'Multiなので接続Multi最大数を確認
                                    If mutilineMaxMtNo < outdoor.LocalSerialNo Then
                                        mutilineMaxMtNo = outdoor.LocalSerialNo
                                    End If
                                    If mtInterfaceList.ContainsKey(outdoor.InterfaceNo) Then
                                        mtInterfaceList(outdoor.InterfaceNo) += 1
                                    Else
                                        mtInterfaceList.Add(outdoor.InterfaceNo, 1)
                                    End If
                                ElseIf outdoor.IsCustom OrElse outdoor.IsGeneric Then
                                    'COMBOの場合
                                    If Not mtInterfaceList.ContainsKey(outdoor.InterfaceNo) Then
                                        mtInterfaceList.Add(outdoor.InterfaceNo, 0)
                                    End If
                                End If
                            End If
                        Next
                        '改めてInterface単位で処理
                        For Each interfaceNo As Integer In mtInterfaceList.Keys
                            If mtInterfaceList(interfaceNo) = 0 Then
                                If count = indoor.Server Then
                                    nonMtInterfaceCount_thisServer += 1
                                Else
                                    nonMtInterfaceCount_beforeServer += 1
                                End If
                            End If
                        Next
                    Next
                    'IndoorSettingのサーバー変更時、MultiのMT最大値が前回と異なっていればtempCountを初期化し、MT最大値を更新する
                    If mutilineMaxMtNo <> 0 AndAlso maxMtNo <> mutilineMaxMtNo Then
                        maxMtNo = mutilineMaxMtNo
                        tempCount = 1
                    End If
                    beforeServer = indoor.Server
                End If
                If indoor.IsMulti Then
                    Dim outdoor As OutdoorSetting = outdoorCollection.GetConnectedOutdoorSetting(indoor)
                    ' Multi units take the connected outdoor LocalSerialNo plus the non-multi
                    ' interface count of lower servers.
                    indoor.OutdoorLocalSerialNo = outdoor.LocalSerialNo + nonMtInterfaceCount_beforeServer
                ElseIf indoor.IsCustom OrElse indoor.IsGeneric Then
                    ' Numbers custom and generic units after the multi maximum, as in
                    ' SetOutdoorUnitNo. For example, with maximum 2 and no non-multi interfaces
                    ' the first two units get 3 and 4.
                    indoor.OutdoorLocalSerialNo = tempCount + maxMtNo + nonMtInterfaceCount_beforeServer + nonMtInterfaceCount_thisServer
                    tempCount += 1
                End If
            Next
        End Sub
#Region "ICloneable メンバー"
        Protected Overrides Function CloneableClone() As Object
            ' The name goes through the constructor. Each child is replaced by the result of its
            ' own Clone, so the copy holds new child objects rather than the originals.
            Dim clone As ZoneComposite = New ZoneComposite(Me.Name)
            With clone
                For Each child As ZoneComponent In Me._children
                    .Children.Add(child.Clone())
                Next
                ' These three values are copied explicitly because the constructor sets only the
                ' name.
                .DemandNo = Me.DemandNo
                .SubTotalZoneLevel = Me.SubTotalZoneLevel
                .TallyClassification = Me.TallyClassification
            End With
            Return clone
        End Function
#End Region

#Region "Public"
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
#End Region

    End Class
End Namespace
