''' <summary>
''' Checks that a project file comes back unchanged after a load and a save. The lines are written
''' to a temporary file and loaded into the control, then read back through TagList_. TagList_'s
''' first index picks a field (0 station, 1 group, 3 address, 5 type) and its second index picks the
''' tag. The project is saved to a second file, whose lines must equal the input, and FileName_ must
''' then name that file.
''' </summary>
Public Class ProjectFileTests
    Inherits UiTest

    Private Shared ReadOnly Lines As String() = {
        "D¶1¶1¶1¶1¶1¶1¶",
        "A¶Host Link'COM1,9600,Even,2,7,None,100,500",
        "B¶Station 1'0,2",
        "C¶Group 1'Cycle 1",
        "C¶Group 2'Cycle 5",
        "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 100¶Tag_1¶Usigned int16¶0¶",
        "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 101.03¶Tag_2¶Boolean¶False¶",
        "Tag¶Station 1'0,2¶Group 2¶Cycle 5¶HRD 10¶Tag_3¶Floatpoint¶0¶"}

    <Fact>
    Public Sub LoadSettingsThenSaveSettingsWritesTheSameLines()
        Dim source As String = Path.GetTempFileName()
        Dim target As String = Path.GetTempFileName()
        File.WriteAllLines(source, Lines)
        Using c As New HostLink_()
            c.LoadSettings_ = source
            Dim tags(,) As String = c.TagList_()
            Assert.Equal(3, tags.GetLength(1))
            Assert.Equal("Station 1'0,2", tags(0, 2))
            Assert.Equal("Group 2", tags(1, 2))
            Assert.Equal("HRD 10", tags(3, 2))
            Assert.Equal("Floatpoint", tags(5, 2))
            c.SaveSettings_(target)
            Assert.Equal(target, c.FileName_)
        End Using
        Assert.Equal(Lines, File.ReadAllLines(target))
    End Sub

End Class
