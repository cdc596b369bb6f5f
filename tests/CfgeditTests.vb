''' <summary>ZALMETO.Cfgedit's rules for user.cfg: a "/section" line, its value lines, the next "/" line.</summary>
Public Class CfgeditTests
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), "cfgedit-test.cfg")

    <Fact>
    Public Sub WriteReplacesOnlyTheSectionAndReadJoinsItsLines()
        ' Section /a has two value lines and /b has two, so the expected result shows that the
        ' replacement drops both old lines of /a and leaves /b untouched.
        IO.File.WriteAllLines(file, {"/a", "old", "older", "/b", "2", "3", "/end"})
        Assert.True(Cfgedit.Write(file, "/a", "new"))
        Assert.Equal({"/a", "new", "/b", "2", "3", "/end"}, IO.File.ReadAllLines(file))
        Dim value As String = Nothing
        Assert.True(Cfgedit.Read(file, "/b", value))
        ' Read joins a section's lines with no separator, so the lines "2" and "3" give "23".
        Assert.Equal("23", value)
        ' Any temp.cfg left in the working directory fails the test; Write must leave no such file
        ' after it succeeds.
        Assert.False(IO.File.Exists(Path.Combine(Environment.CurrentDirectory, "temp.cfg")))
    End Sub

    <Fact>
    Public Sub BlankLineBetweenSectionsKeepsWhatFollows()
        ' The empty line after /b must survive both writes, and writing /c checks that Write still
        ' finds a section past it.
        IO.File.WriteAllLines(file, {"/a", "1", "/b", "2", "", "/c", "3", "/end"})
        Assert.True(Cfgedit.Write(file, "/a", "x"))
        Assert.True(Cfgedit.Write(file, "/c", "z"))
        Assert.Equal({"/a", "x", "/b", "2", "", "/c", "z", "/end"}, IO.File.ReadAllLines(file))
        Dim value As String = Nothing
        Assert.True(Cfgedit.Read(file, "/c", value))
        Assert.Equal("z", value)
    End Sub

    <Fact>
    Public Sub MissingFileIsNotReadOrWritten()
        Dim value As String = "kept?"
        Assert.False(Cfgedit.Read(file & ".missing", "/a", value))
        ' A failed Read still replaces the caller's value, so the earlier "kept?" is gone.
        Assert.Equal("", value)
        Assert.False(Cfgedit.Write(file & ".missing", "/a", "x"))
        Assert.False(IO.File.Exists(file & ".missing"))
    End Sub

    <Fact>
    Public Sub NoClosingSlashLineRestoresTheOriginal()
        IO.File.WriteAllLines(file, {"/b", "2", "/a", "1"})
        ' /a is the last section and has no "/" line after it, so Write reports False and the file
        ' keeps its old content.
        Assert.False(Cfgedit.Write(file, "/a", "x"))
        Assert.Equal({"/b", "2", "/a", "1"}, IO.File.ReadAllLines(file))
        Assert.False(IO.File.Exists(Path.Combine(Environment.CurrentDirectory, "temp.cfg")))
    End Sub
End Class
