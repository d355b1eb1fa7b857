' The rules of the record and INI readers that the jobs rest on.
Public Class ReaderTests

    ''' <summary>
    ''' Writes the text to a fresh temp file and returns its path.
    ''' </summary>
    Private Shared Function FileOf(text As String) As String
        Dim name As String = Path.GetTempFileName()
        File.WriteAllText(name, text)
        Return name
    End Function

    <Fact>
    Public Sub RecordReaderRules()
        ' A record line starting with ";" still counts but yields an empty name, and the blank
        ' line is skipped, giving a count of 2; an unknown key reads as "".
        Dim reader As New AddOnCarSpawner.BTEFormatReader(FileOf(";[name]Comment[model]no" & vbLf & vbLf & "[name]Adder[model]adder" & vbLf), {"[name]", "[model]"})
        Assert.Equal(2, reader.Count)
        Assert.Equal("", reader(0).Parameter("name"))
        Assert.Equal("Adder", reader(1).Parameter("name"))
        Assert.Equal("adder", reader(1).Parameter("model"))
        Assert.Equal("", reader(1).Parameter("colour"))
        ' A comma inside a value is expected to throw IndexOutOfRangeException.
        Assert.Throws(Of IndexOutOfRangeException)(Function() New AddOnCarSpawner.BTEFormatReader(FileOf("[name]A,B[model]c"), {"[name]", "[model]"}))
    End Sub

    <Fact>
    Public Sub IniReaderRules()
        Dim ini As String = FileOf("[other]" & vbLf & "key=other" & vbLf & "[OPTIONS]" & vbLf & "Key=First" & vbLf & "key=second" & vbLf &
                                   "note=[x]" & vbLf & "late=yes" & vbLf)
        ' Section and key match without regard to case, and the first matching key wins.
        Assert.Equal("First", AddOnCarSpawner.ReadIniValue(ini, "options", "KEY"))
        ' A key after a value holding brackets is expected not to be found.
        Assert.Equal("", AddOnCarSpawner.ReadIniValue(ini, "OPTIONS", "late"))
        Assert.Equal("", AddOnCarSpawner.ReadIniValue(ini, "OPTIONS", "absent"))
    End Sub

End Class
