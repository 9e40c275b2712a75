' Keeps the outdoor unit settings and answers the queries built on them: lookup by number, issuing
' the next number, finding the unit or parent group an indoor unit connects to, and listing units
' per server, interface or wiring system. A parent setting whose capacity lists several combined
' models is expanded on demand into clones for each further model, numbered upward from the
' parent's No, using capacity data from the EquipmentEntity passed in. These clones are returned
' in lists and are not stored in the collection. Clone deep-copies the elements.
Imports VALRIVIA.Framework.Collections

Namespace Entity
    Public Class OutdoorSettingCollection
        Inherits GenericCollection(Of OutdoorSetting)
        Implements ICloneable

        Public Sub New()
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of OutdoorSetting))
            ' Passes the sequence to the base collection to fill the new instance.
            MyBase.New(collection)
        End Sub

        ''' <summary>
        ''' 指定された接続盤NoのOutdoorSettingを取得します。
        ''' </summary>
        ''' <param name="no">指定する接続盤No。</param>
        ''' <returns>接続盤Noが合致する場合にOutdoorSetting。存在しない場合はnull。</returns>
        Public Function GetOutdoorSetting(ByVal [no] As Integer) As OutdoorSetting

            ' Linear scan that returns the first match, so with duplicate numbers the earlier
            ' element wins.
            For Each setting As OutdoorSetting In Me
                If setting.No = [no] Then
                    Return setting
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' 新しい接続盤Noを発行します。
        ''' </summary>
        ''' <returns></returns>
        Public Function GetNewUnitNo() As Integer

            Dim no As Integer = 0

            ' Sorting a copy leaves this collection's own order untouched.
            Dim temp As New OutdoorSettingCollection
            temp.AddRange(MyBase.ToArray())

            ' An empty collection starts numbering at 1.
            If MyBase.List.Count = 0 Then
                no = 1
            Else
                ' Takes the last element under the elements' own ordering. When that ordering is
                ' by No, numbers 2, 7 and 4 sort to 2, 4, 7 and the result is 8. Gaps below the
                ' maximum are not reused.
                temp.Sort()
                no = temp(MyBase.List.Count - 1).No + 1
            End If

            Return no

        End Function

        ''' <summary>
        ''' 指定された室内機に接続されている外気処理機のOutdoorSetingを取得します。
        ''' </summary>
        ''' <param name="indoor">指定する室内機IndoorSetting。</param>
        ''' <returns>接続されている外機が状態表示用の場合、該当するOutdoorSetting。存在しない場合、null。</returns>
        Public Function GetConnectedOutdoorSetting(ByVal indoor As IndoorSetting) As OutdoorSetting

            ' Indoor units with UnitType None return Nothing without scanning.
            If indoor.UnitType = UnitTypes.None Then

                Return Nothing

            Else
                Dim ret As OutdoorSetting = Nothing

                For Each setting As OutdoorSetting In Me
                    ' A multi indoor unit accepts only multi outdoor settings. Any other indoor
                    ' unit rejects settings whose UnitType equals its own and accepts every other
                    ' type.
                    If indoor.IsMulti Then
                        If Not setting.IsMulti Then
                            Continue For
                        End If
                    Else
                        If indoor.UnitType = setting.UnitType Then
                            Continue For
                        End If
                    End If

                    ' Server, interface number and line address must all match the indoor unit's
                    ' values.
                    If setting.Server <> indoor.Server Then
                        Continue For
                    End If
                    If setting.InterfaceNo <> indoor.InterfaceNo Then
                        Continue For
                    End If
                    If setting.LineAddress <> indoor.LineAddress Then
                        Continue For
                    End If
                    'モデルNUMは１でなければならない
                    If setting.ModelNo <> 1 Then
                        Continue For
                    End If
                    ' Settings whose file write is NotAllowed are skipped; any other permission
                    ' value passes.
                    If setting.FileWrite = Permissions.NotAllowed Then
                        Continue For
                    End If

                    ' The first setting in collection order that passes every filter is returned,
                    ' and Nothing when none does.
                    ret = setting
                    Exit For

                Next

                Return ret

            End If

        End Function

        ''' <summary>
        ''' 指定された条件に合致する接続盤設定グループをGet
        ''' <para>室内機の機種に一致する接続盤設定を弾きます</para>
        ''' <para>接続されている外機が状態表示用に設定されているものを弾きます</para>
        ''' <para>接続盤アドレスが一致しないものを弾きます</para>
        ''' について
        ''' </summary>
        ''' <param name="indoor">対象の室内機</param>
        ''' <param name="isParentOnly">親機のみを返すならTrue。子機を含めるならばfalse</param>
        ''' <param name="equipment">機種定数を含むEntity</param>
        ''' <returns></returns>
        Public Function GetOutdoorSettingGroup(ByVal indoor As IndoorSetting, ByVal isParentOnly As Boolean, ByVal equipment As EquipmentEntity) As List(Of OutdoorSetting)

            Dim _ret As New List(Of OutdoorSetting)

            For Each setting As OutdoorSetting In Me

                If indoor.IsMulti Then
                    If Not setting.IsMulti Then
                        Continue For
                    End If
                Else
                    If indoor.UnitType = setting.UnitType Then
                        Continue For
                    End If
                End If

                If setting.Server <> indoor.Server Then
                    Continue For
                End If
                If setting.InterfaceNo <> indoor.InterfaceNo Then
                    Continue For
                End If
                If setting.LineAddress <> indoor.LineAddress Then
                    Continue For
                End If
                ' Unlike GetConnectedOutdoorSetting, this requires a parent setting instead of
                ' ModelNo 1, so non-parent entries stored in the collection never reach the
                ' result.
                If Not setting.IsParent Then
                    Continue For
                End If

                If setting.FileWrite = Permissions.NotAllowed Then
                    Continue For
                End If

                ' The IsParent filter above has already passed, so the inner check always adds the
                ' setting; equipment is not read on this branch.
                If isParentOnly Then
                    If setting.IsParent Then
                        _ret.Add(setting)
                    End If

                Else
                    'Retに追加
                    _ret.Add(setting)
                    ' Each parent is followed by one clone per extra combined model. For example,
                    ' parent No 10 with three combined models yields clones No 11 and 12, with
                    ' ParentID 10, ModelNo 2 and 3, and ModelName taken from entries 1 and 2. A
                    ' single-model capacity adds no clones.
                    Dim outdoor As OutdoorCapacity = equipment.GetOutdoorCapacity(setting.UnitType, setting.CapacityNo)
                    For no As Integer = 1 To outdoor.CombinedModel.Count - 1
                        Dim member As OutdoorSetting = setting.Clone
                        member.No = setting.No + no
                        member.ParentID = setting.No
                        member.ModelNo = no + 1
                        member.ModelName = outdoor.CombinedModel(no)
                        _ret.Add(member)
                    Next
                End If
            Next

            Return _ret

        End Function

        ''' <summary>
        ''' 指定されたサーバー上にある外気処理機のリストを取得します。
        ''' </summary>
        ''' <param name="serverNo">サーバーNo</param>
        ''' <param name="equipment">製品機種定数が含まれた機器機種定数定義クラス</param>
        ''' <returns>該当外気処理機のリスト。</returns>
        Public Function GetOutdoorListToServer(ByVal serverNo As Integer, ByVal equipment As EquipmentEntity, ByVal zone As ZoneComposite) As List(Of OutdoorSetting)

            Dim outdoorList As New List(Of OutdoorSetting)

            For Each setting As OutdoorSetting In Me
                ' Only the server number filters here; file write permission and parent status are
                ' not checked for the collection's own settings.
                If setting.Server <> serverNo Then
                    Continue For
                End If

                outdoorList.Add(setting)
                'モデル番号外機分追加する
                Dim modelMax As Integer = equipment.GetOutdoorCapacity(setting.UnitType, setting.CapacityNo).CombinedModel.Count - 1
                For modelNo As Integer = 1 To modelMax
                    Dim member As OutdoorSetting = setting.Clone
                    member.No = setting.No + modelNo
                    member.ParentID = setting.No
                    member.ModelNo = modelNo + 1
                    member.ModelName = equipment.GetOutdoorCapacity(setting.UnitType, setting.CapacityNo).CombinedModel(modelNo)
                    outdoorList.Add(member)
                Next
            Next

            ' Indoor units from the zone are added after all outdoor entries when they are on the
            ' same server, have file write exactly Allowed and are flagged custom.
            For Each setting As IndoorSetting In zone.GetIndoorList()
                If setting.Server <> serverNo Then
                    Continue For
                End If
                If setting.FileWrite <> Permissions.Allowed Then
                    Continue For
                End If
                If Not setting.IsCustom Then
                    Continue For
                End If

                Dim indoor As IndoorCapacity = equipment.GetIndoorCapacity(setting.ModelType, setting.CapacityNo)
                ' The indoor capacity's OutdoorNo, not the indoor unit's own capacity number,
                ' selects the outdoor capacity passed to the new setting.
                Dim outdoor As OutdoorCapacity = equipment.GetOutdoorCapacity(setting.UnitType, indoor.OutdoorNo)
                outdoorList.Add(New OutdoorSetting(setting, indoor, outdoor))

            Next

            Return outdoorList

        End Function

        ''' <summary>
        ''' 対象コントローラの指定されたインターフェイス上にある外気処理機のリストを取得します。
        ''' </summary>
        ''' <param name="serverNo">サーバーNo</param>
        ''' <param name="interfaceNo">インターフェイス番号</param>
        ''' <returns>該当外気処理機リスト</returns>
        ''' <remarks></remarks>
        Public Function GetOutdoorListToInterface(ByVal serverNo As Integer, ByVal interfaceNo As Integer) As List(Of OutdoorSetting)

            Dim outdoors As New List(Of OutdoorSetting)
            For Each outdoor As OutdoorSetting In Me
                If outdoor.Server <> serverNo Then
                    Continue For
                End If

                ' Matches only server and interface, with no combined-model expansion, so only
                ' settings stored in the collection are returned.
                If outdoor.InterfaceNo = interfaceNo Then
                    outdoors.Add(outdoor)
                End If
            Next

            Return outdoors

        End Function

        ''' <summary>
        ''' 配線系統情報リストを取得します。
        ''' </summary>
        ''' <returns></returns>
        Public Function GetWiringSystemCollection() As IEnumerable(Of String)
            Dim ret As New List(Of String)
            For Each setting As OutdoorSetting In Me
                ' Collects distinct, non-empty wiring system names in first-seen order; Contains
                ' does a linear check for each element.
                If ret.Contains(setting.WiringSystem) = False _
                    AndAlso Not String.IsNullOrEmpty(setting.WiringSystem) Then
                    ret.Add(setting.WiringSystem)
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' 配線系統順にソートする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SortByWiringSystem()
            ' Reorders this collection itself, which changes later first-match results such as
            ' GetOutdoorSetting and GetConnectedOutdoorSetting.
            Me.Sort(AddressOf OutdoorSetting.ConpareWiringSystem)
        End Sub

        Public Function Clone() As OutdoorSettingCollection

            Return CType(Me.CloneableClone, OutdoorSettingCollection)

        End Function

#Region " ICloneable インターフェイスの実装 "

        ''' <summary>
        ''' Builds a fresh collection and adds each element's Clone, so elements are copied one by
        ''' one into a separate list.
        ''' </summary>
        Private Function CloneableClone() As Object Implements ICloneable.Clone

            Dim ret As New OutdoorSettingCollection

            ' コレクション内の要素を反復処理します。
            For Each os As OutdoorSetting In Me
                ' 要素をディープコピーします。
                ret.Add(os.Clone())
            Next

            Return ret

        End Function

#End Region

    End Class
End Namespace
