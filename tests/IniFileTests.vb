''' <summary>
''' Writes each value type to a fresh temporary INI file and reads it back. It checks that a
''' repeated write replaces the value and that an absent key or section returns the given default.
''' </summary>
Public Class IniFileTests

    <Fact>
    Public Sub WritesAndReadsBackEachType()
        Dim Ini As New IniFile(Path.GetTempFileName())
        Ini.WriteString("Settings", "Language", "ENGLISH")
        ' Overwrites the key written just above.
        Ini.WriteString("Settings", "Language", "FRANÇAIS")
        Ini.WriteInteger("Settings", "Count", 42)
        Ini.WriteBoolean("Settings", "Yes", True)
        Ini.WriteBoolean("Settings", "No", False)

        Assert.Equal("FRANÇAIS", Ini.GetString("Settings", "Language", ""))
        Assert.Equal(42, Ini.GetInteger("Settings", "Count", 0))
        Assert.True(Ini.GetBoolean("Settings", "Yes", False))
        Assert.False(Ini.GetBoolean("Settings", "No", True))
        Assert.Equal("none", Ini.GetString("Settings", "Missing", "none"))
        Assert.Equal(7, Ini.GetInteger("Other", "Count", 7))
        File.Delete(Ini.FileName)
    End Sub

End Class
