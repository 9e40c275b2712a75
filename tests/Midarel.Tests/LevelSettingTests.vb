Imports Midarel.Entity

Public Class LevelSettingTests

    <Fact>
    Public Sub NewSettingHasThreeLevelsInUseAndCloneIsDeep()
        Dim setting As New LevelSetting()
        Assert.Equal(3, setting.EnableLevel)
        Assert.Same(setting(2), setting.EnableLevelCollection().Last())

        Dim copy As LevelSetting = setting.Clone()
        copy(0).Use = False
        Assert.True(setting(0).Use)
        Assert.Equal(2, copy.EnableLevel)
    End Sub

End Class
