Imports Midarel.Entity

Public Class LevelSettingTests

    <Fact>
    Public Sub CloneIsDeep()
        Dim setting As New LevelSetting()
        Dim copy As LevelSetting = setting.Clone()
        ' Changing item 0 of the copy must leave the source's own item 0 still in use.
        copy(0).Use = False
        Assert.True(setting(0).Use)
    End Sub

End Class
