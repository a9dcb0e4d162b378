''' <summary>
''' Tests the settings store and how start treats settings from another version. The first test
''' finds that a read gives back the default passed to it until a value is written, and that
''' registryDelete with Nothing for both arguments clears every section. The second stores settings
''' under an older version and checks that start discards them and records its own version.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub Read_GivesTheDefaultUntilWritten_AndDeleteAllForgetsEverything()
        FreshSettings()
        Assert.Equal(275, registryRead("Status", "MainHeight", 275))
        registryWrite("Status", "MainHeight", 300)
        registryWrite("Main", "Debug", True)
        Assert.Equal(300, registryRead("Status", "MainHeight", 275))
        Assert.True(CBool(registryRead("Main", "Debug", False)))
        registryDelete(Nothing, Nothing)
        Assert.Equal(275, registryRead("Status", "MainHeight", 275))
        Assert.False(CBool(registryRead("Main", "Debug", False)))
    End Sub

    <Fact>
    Public Sub Start_WithSettingsOfAnotherVersion_ClearsThem()
        OnUiThread(Sub()
                       FreshSettings()
                       ' Because "01.00" differs from the "01.01" that start writes back, the
                       ' stored MainHeight of 400 is dropped and the window gets the default 275.
                       registryWrite("Main", "Version", "01.00")
                       registryWrite("Status", "MainHeight", 400)
                       Dim main As frmMain = StartProgram()
                       Assert.Equal(275, main.Height)
                       Assert.Equal("01.01", registryRead("Main", "Version", ""))
                   End Sub)
    End Sub

End Class
