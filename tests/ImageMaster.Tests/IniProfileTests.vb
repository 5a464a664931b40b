Imports ImageMaster

''' <summary>
''' Checks IniProfile against one file. Section and key names match regardless of case, and a
''' missing value returns the default passed in. DeleteKeyName removes only the current key, while
''' DeleteSectionName removes the whole section.
''' </summary>
Public Class IniProfileTests

    <Fact>
    Public Sub ValuesAreWrittenReadAndDefaulted()
        ' Written as the program writes its paths, with backslashes.
        Dim file As String = NewProgramFolder() & "\B_system\1B_SysDat.ini"
        Using ini As New IniProfile(file)
            ini.ApplicationName = "Resize"
            ini.KeyName = "Width"
            Assert.Equal(640, ini.GetInteger(640))
            ini.SetInteger(800)
            ini.KeyName = "Comment"
            ini.SetString("南向き")

            ini.ApplicationName = "RESIZE"
            ini.KeyName = "width"
            Assert.Equal(800, ini.GetInteger(0))
            ini.KeyName = "COMMENT"
            Assert.Equal("南向き", ini.GetString(""))

            ' Only COMMENT is deleted, so Width in the same section can still be read.
            ini.DeleteKeyName()
            Assert.Equal("none", ini.GetString("none"))
            ini.KeyName = "Width"
            Assert.Equal(800, ini.GetInteger(0))
            ini.DeleteSectionName()
            Assert.Equal(1, ini.GetInteger(1))
        End Using
    End Sub

End Class
