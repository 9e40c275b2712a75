Imports Midarel.SFC.Entity
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util

Namespace Manager

    Public Class SheetSettingManager

        Private _path As String

        Public Sub New()
            ' The file name comes from the "SheetSetting" app setting and is resolved against the
            ' application folder.
            _path = IO.Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("SheetSetting"))
        End Sub

        Public Function Read() As SheetSettingCollection
            Dim sheetSetting As SheetSettingCollection

            ' Every call deserializes the file again, so callers get a fresh object, and merging
            ' into it never changes the file.
            sheetSetting = (New XmlFileSerializer(Of SheetSettingCollection)).Deserialize(_path)
            ' A null result from the deserializer is reported as an error rather than returned.
            If sheetSetting Is Nothing Then
                Throw New InvalidOperationException()
            End If

            Return sheetSetting
        End Function

        Public Sub Write(ByVal setting As SheetSettingCollection)
            Call (New XmlFileSerializer(Of SheetSettingCollection)).Serialize(_path, setting)
        End Sub

        Public Function GetSheetSetting() As SheetSetting
            ' A system type of None selects only the general entry, and a server type of None skips the
            ' server layer.
            Return GetSheetSetting(SystemTypes.None, ServerTypes.None)
        End Function

        Public Function GetSheetSetting(systemType As SystemTypes, serverType As ServerTypes) As SheetSetting
            Dim sheetSetting As SheetSetting = Nothing

            For Each s As SheetSetting In Read.Settings
                ' The general entry (SystemType None) is the merge base, so it has to come before
                ' the system entry in the file: the loop stops at the first system match.
                If s.SystemType = SystemTypes.None Then
                    sheetSetting = s
                    ' When only the general setting is wanted, stop here without merging anything.
                    If systemType = SystemTypes.None Then
                        Exit For
                    End If
                End If

                ' Server type None marks the system-level variant. Server-specific variants are
                ' applied afterwards, so server values override system values, which override
                ' general ones.
                If s.SystemType = systemType AndAlso _
                   s.ServerType = ServerTypes.None Then
                    ' BinarySearch needs sorted lists, so the base is sorted before the lookups.
                    sheetSetting.SheetInputCollection.Sort()
                    sheetSetting.SheetSizeCollection.Sort()

                    For Each ss As SheetSizeEntity In s.SheetSizeCollection
                        Dim index As Integer = sheetSetting.SheetSizeCollection.BinarySearch(ss)

                        ' A match takes its minimum sizes from the override. A negative index
                        ' means the size is not in the base yet, so it is inserted in sorted order.
                        If index > -1 Then
                            sheetSetting.SheetSizeCollection(index).MinimumHeight = ss.MinimumHeight
                            sheetSetting.SheetSizeCollection(index).MinimumWidth = ss.MinimumWidth
                        Else
                            sheetSetting.SheetSizeCollection.Insert(Not index, ss)
                        End If
                    Next

                    For Each si As SheetInputEntity In s.SheetInputCollection
                        Dim index As Integer = sheetSetting.SheetInputCollection.BinarySearch(si)

                        If index > -1 Then
                            sheetSetting.SheetInputCollection(index).LimitInputByte = si.LimitInputByte
                        Else
                            sheetSetting.SheetInputCollection.Insert(Not index, si)
                        End If
                    Next

                    Exit For
                End If
            Next

            ' Sort again so the merged entries are in order before the server merge searches.
            sheetSetting.SheetInputCollection.Sort()
            sheetSetting.SheetSizeCollection.Sort()

            Me.UpdateSheetSettingServer(systemType, serverType, sheetSetting)

            Return sheetSetting
        End Function

        Private Sub UpdateSheetSettingServer(systemType As SystemTypes, serverType As ServerTypes, sheetSetting As SheetSetting)
            ' A server type of 0 means there is no server layer to apply.
            If serverType <> ServerTypes.None Then
                For Each s As SheetSetting In Read.Settings
                    If s.SystemType = systemType AndAlso _
                       s.ServerType = serverType Then

                        For Each ss As SheetSizeEntity In s.SheetSizeCollection
                            Dim index As Integer = sheetSetting.SheetSizeCollection.BinarySearch(ss)

                            If index > -1 Then
                                sheetSetting.SheetSizeCollection(index).MinimumHeight = ss.MinimumHeight
                                sheetSetting.SheetSizeCollection(index).MinimumWidth = ss.MinimumWidth
                            Else
                                sheetSetting.SheetSizeCollection.Insert(Not index, ss)
                            End If
                        Next

                        For Each si As SheetInputEntity In s.SheetInputCollection
                            Dim index As Integer = sheetSetting.SheetInputCollection.BinarySearch(si)

                            If index > -1 Then
                                sheetSetting.SheetInputCollection(index).LimitInputByte = si.LimitInputByte
                            Else
                                sheetSetting.SheetInputCollection.Insert(Not index, si)
                            End If
                        Next

                        Exit For
                    End If
                Next

                sheetSetting.SheetInputCollection.Sort()
                sheetSetting.SheetSizeCollection.Sort()
            End If
        End Sub

    End Class

End Namespace
