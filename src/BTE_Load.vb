' Parses a line-based text file into a list of key/value rows, where each data line holds values
' that follow bracketed markers such as [name] and [model]. The constructor stores the marker list
' and the file path, then parses the whole file at once. The default indexer hands back one Line
' for each accepted data line, and each Line maps a marker name without brackets to its value.
Imports System.Windows.Forms

Public Class BTEFormatReader

    Private parms As String()
    Private filePath As String
    Private lines As New List(Of Line)

    Public ReadOnly Property Count As Integer
        Get
            Return lines.Count
        End Get
    End Property

    Public Sub New(file As String, parms As String())
        Me.parms = parms
        filePath = file
        ' Parsing happens here, so any I/O error or malformed line throws out of the constructor
        ' and no reader is returned.
        readFile()
    End Sub

    Private Sub readFile()

        Using reader As New System.IO.StreamReader(filePath)
            Dim currentLine As String
            Dim columns As String()

            Dim line As Line
            Dim formattedInput As String

            Do
                currentLine = reader.ReadLine
                If currentLine Is Nothing Then Exit Do 'If EOF Then Exit
                line = New Line

                ' Lines beginning with a semicolon produce no Line, but a blank line is still
                ' parsed and yields a Line whose first key maps to an empty string.
                If currentLine.StartsWith(";") Then 'if comment
                    'skip
                Else
                    'Read the current line in the file
                    formattedInput = currentLine
                    'Replace occurance of CR & LF with blank
                    formattedInput = currentLine.Replace(Environment.NewLine, "")
                    'Remove extra occurance of our parameters
                    For i As Integer = 0 To parms.Length - 1
                        ' For example, with parms {"[name]","[model]"}, the text
                        ' "[name]Adder[model]adder" first loses its leading marker to become
                        ' "Adder[model]adder", and each later marker then becomes a comma, giving
                        ' "Adder,adder".
                        If i = 0 Then
                            formattedInput = formattedInput.Replace(parms(0), "") 'In first step, remove parms[0]
                        End If
                        formattedInput = formattedInput.Replace(parms(i), ",")
                    Next

                    'Put the current line values in to our columns variable
                    columns = formattedInput.Split(",")

                    'parms array should allways have same number of rows as correct columns array
                    For j As Integer = 0 To columns.Length - 1
                        ' Column j takes its key from parms(j) with the brackets stripped, so
                        ' values are matched to markers by position, not by which marker came
                        ' before them. A line must therefore split into no more columns than there
                        ' are markers, and a comma inside a value adds a column.
                        Dim tmp As String = parms(j).Replace("[", "")
                        tmp = tmp.Replace("]", "")
                        line.AddParameter(tmp, columns(j))
                    Next

                    lines.Add(line)

                End If
            Loop

        End Using
    End Sub

    Default Public ReadOnly Property Line(ByVal index As Integer) As Line
        Get
            Return lines(index)
        End Get
    End Property

End Class

Public Class Line
    Private row As Dictionary(Of String, String)

    Public Sub New()
        row = New Dictionary(Of String, String)
    End Sub

    ''' <summary>
    ''' Any lookup failure, such as a key that was never added, is caught and returned as an empty
    ''' string instead of being thrown.
    ''' </summary>
    Default Public ReadOnly Property Parameter(key As String) As String
        Get
            Try
                Return row.Item(key).ToString
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Dictionary.Add throws when the key is already present; readFile adds each stripped marker
    ''' name at most once per line as long as the markers differ.
    ''' </summary>
    Public Sub AddParameter(ByVal parameter As String, ByVal value As String)
        row.Add(parameter, value)
    End Sub

    Public ReadOnly Property ParameterCount As Integer
        Get
            Return Me.row.Count
        End Get
    End Property

    Public Sub ClearAllParameters()
        Me.row.Clear()
    End Sub

    Public Sub RemoveParameter(ByVal parameter As String)
        Me.row.Remove(parameter)
    End Sub

End Class
