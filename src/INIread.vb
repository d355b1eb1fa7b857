Module INIread

    Function ReadIniValue(ByRef INIpath As String, ByRef KEY As String, ByRef Variable As String) As String
        ReadIniValue = ""

        Dim FileNumber As Int16 = FreeFile()
        Dim Line, Chk As String
        Dim SectionKey As Boolean

        ' KEY and Variable are ByRef, so a variable passed in comes back bracketed and lowercased.
        KEY = "[" & LCase(KEY) & "]"
        Variable = LCase(Variable)

        ' Make sure that the INI file exists
        FileOpen(FileNumber, INIpath, OpenMode.Binary)
        FileClose(FileNumber)

        ' Set the INI read only to archive
        SetAttr(INIpath, vbArchive)

        ' Open the INI file
        FileOpen(FileNumber, INIpath, OpenMode.Input)

        ' Go through each line until the section key is found
        Do While Not EOF(FileNumber)
            ' Matching ignores case, but the section line must be exactly "[key]". Any line
            ' containing "[" ends the section.
            Line = LineInput(FileNumber)
            Chk = LCase(Line)

            ' If that is not the section name
            If InStr(Chk, "[") Then SectionKey = False

            ' If that is the section name
            If Chk = KEY Then SectionKey = True

            ' If the variable was found
            If InStr(Chk, "[") = 0 And SectionKey = True Then

                ' If the current variable name is the variable we want
                If InStr(Chk, Variable & "=") = 1 Then
                    ' The first match wins and the value keeps its case. The name must start the
                    ' line with no space before "=". For example, "ModEnableKey=F8" is read from
                    ' position 14, giving "F8".
                    ReadIniValue = Mid(Line, 1 + Len(Variable & "="))
                    FileClose(FileNumber)
                    Exit Function
                End If
            End If
        Loop

        ' Close the INI
        FileClose(FileNumber)

    End Function

End Module
