Public Class IniFileAccessorTests
    Inherits TempFolder

    <Fact>
    Public Sub ValueWrittenIsReadBackFromTheFile()
        Dim path As String = IO.Path.Combine(Folder, "rotor.ini")
        Dim writer As New IniFileAccessor(path, True)
        writer.SaveValue("Top", "RotorForm", "120")
        writer.SetValue("Left", "RotorForm", "30")

        Dim reader As New IniFileAccessor(path, False)
        Assert.Equal("120", reader.GetValue("Top", "RotorForm"))
        Assert.Equal("30", reader.GetValue("left", "ROTORFORM", "0"))
    End Sub

    <Fact>
    Public Sub MissingFileSectionOrKeyGivesTheDefault()
        Dim path As String = IO.Path.Combine(Folder, "none.ini")
        Assert.Equal("5", New IniFileAccessor(path, False).GetValue("Key", "Section", "5"))
        Assert.False(File.Exists(path))
        File.WriteAllLines(path, {"[Other]", "Key=1", "[Section]", "; Key=2"})
        Assert.Equal("", New IniFileAccessor(path, False).GetValue("Key", "Section"))
    End Sub

    <Fact>
    Public Sub WriteReplacesTheKeyInPlaceAndAddsNewKeysToTheirSection()
        Dim path As String = IO.Path.Combine(Folder, "cwget.ini")
        File.WriteAllLines(path, {"[CwGet]", "ExCanal = 1", "Speed=20", "", "[Other]", "A=b"})
        Dim ini As New IniFileAccessor(path, True)
        ini.SetValue("ExCanal", "CwGet", "2")
        ini.SetValue("Tone", "CwGet", "700")
        ini.SetValue("New", "Added", "x")
        Assert.Equal({"[CwGet]", "ExCanal=2", "Speed=20", "Tone=700", "", "[Other]", "A=b", "[Added]", "New=x"}, File.ReadAllLines(path))
    End Sub
End Class
