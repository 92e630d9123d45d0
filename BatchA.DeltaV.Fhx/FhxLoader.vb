Imports System.IO
Imports System.Text
Imports BatchA.DeltaV.Fhx.Model

Public Class FhxLoader

    ''' <summary>
    ''' Reads an FHX export and returns one FhxObject per top-level block that has a NAME or TAG,
    ''' in file order. Braces count only in code, not inside "..." strings or /* */ comments.
    ''' </summary>
    Public Shared Function Load(ByVal filePath As String) As FhxDocument
        ' ReadAllLines honours a byte-order mark, so UTF-16 exports read correctly, and it drops
        ' the line breaks that the loop below puts back as Lf.
        Dim lines = File.ReadAllLines(filePath)
        Dim document As New FhxDocument() With {.FilePath = filePath, .SourceLines = lines}

        ' These states carry over from line to line, so strings, comments and blocks can span
        ' lines; depth counts only braces met in code.
        Dim depth = 0
        Dim inString = False
        Dim inComment = False
        ' openLine is where the open string or comment began and blockLine where the open block
        ' began, both zero-based and reported one-based in the end-of-file errors.
        Dim openLine = 0
        Dim blockLine = 0
        ' The top-level block from its keyword to its closing brace, with its header's NAME and TAG.
        Dim current As FhxObject = Nothing
        Dim name As String = Nothing
        Dim tag As String = Nothing
        Dim word As New StringBuilder()
        ' The attribute name while the last code character is its "=", and the one of the open string.
        Dim key As String = Nothing
        Dim stringKey As String = Nothing
        Dim value As New StringBuilder()

        For lineIndex = 0 To lines.Length - 1
            Dim line = lines(lineIndex)
            ' Stays true until the line's first word or non-whitespace code character, so only the
            ' first word on a line can start an object.
            Dim atLineStart = True
            Dim i = 0
            ' The position past the last character stands for the line break.
            Do While i <= line.Length
                Dim c = If(i < line.Length, line(i), ControlChars.Lf)
                Dim nextChar = If(i + 1 < line.Length, line(i + 1), ControlChars.Lf)

                If inComment Then
                    If c = "*"c AndAlso nextChar = "/"c Then
                        inComment = False
                        i += 1
                    End If
                ElseIf inString Then
                    ' A backslash keeps the next character as it is, so \" neither closes the
                    ' string nor keeps the backslash; at a line end it keeps the line break.
                    If c = "\"c Then
                        i += 1
                        value.Append(nextChar)
                    ElseIf c = """"c Then
                        inString = False
                        ' A value is kept only inside an object and only when its quote followed
                        ' attr= directly; NAME and TAG values at any depth never reach
                        ' AttributeValues, and only the header's ones, at depth 0, name the
                        ' object.
                        If current IsNot Nothing AndAlso stringKey IsNot Nothing Then
                            Select Case stringKey
                                Case "NAME"
                                    If depth = 0 Then name = value.ToString()
                                Case "TAG"
                                    If depth = 0 Then tag = value.ToString()
                                Case Else
                                    If depth = 0 AndAlso stringKey = "CATEGORY" Then current.Category = value.ToString()
                                    current.AttributeValues.Add(value.ToString())
                            End Select
                        End If
                    Else
                        ' At the line-end position c is Lf, so a multi-line string keeps its line
                        ' breaks.
                        value.Append(c)
                    End If
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                    word.Append(c)
                Else
                    If word.Length > 0 Then
                        Dim keyword = word.ToString()
                        ' An object starts at an all-capitals word (digits and underscores
                        ' allowed) that is first on its line, at depth 0, with no object open;
                        ' SCHEMA starts one, a lowercase user does not.
                        If atLineStart AndAlso depth = 0 AndAlso current Is Nothing AndAlso Char.IsUpper(keyword(0)) AndAlso Not keyword.Any(AddressOf Char.IsLower) Then
                            current = New FhxObject() With {.ObjectType = keyword, .SourceFilePath = filePath, .StartLine = lineIndex}
                            name = Nothing
                            tag = Nothing
                            blockLine = lineIndex
                        End If
                        atLineStart = False
                    End If

                    ' Only a word ended directly by = is an attribute: NAME="A" keeps A, while
                    ' NAME = "A" keeps nothing, because the space resets key.
                    Dim attribute = If(c = "="c AndAlso word.Length > 0, word.ToString(), Nothing)
                    word.Clear()

                    If c = """"c Then
                        inString = True
                        openLine = lineIndex
                        stringKey = key
                        value.Clear()
                    ElseIf c = "/"c AndAlso nextChar = "*"c Then
                        inComment = True
                        openLine = lineIndex
                        i += 1
                    ElseIf c = "{"c Then
                        ' A block opened with no object keyword still counts toward depth, and
                        ' blockLine points an unclosed one's error at its brace.
                        If depth = 0 AndAlso current Is Nothing Then blockLine = lineIndex
                        depth += 1
                    ElseIf c = "}"c Then
                        If depth = 0 Then
                            Throw New InvalidDataException($"{filePath}, line {lineIndex + 1}: '}}' has no open block.")
                        End If
                        depth -= 1
                        ' Closing back to depth 0 ends the object; the identifier prefers NAME
                        ' over TAG, and a block with neither, like SCHEMA, is dropped.
                        If depth = 0 AndAlso current IsNot Nothing Then
                            current.EndLine = lineIndex
                            current.Identifier = If(name, tag)
                            If current.Identifier IsNot Nothing Then document.Objects.Add(current)
                            current = Nothing
                        End If
                    End If

                    key = attribute
                    If Not Char.IsWhiteSpace(c) Then atLineStart = False
                End If

                i += 1
            Loop
        Next

        If inString OrElse inComment Then
            Throw New InvalidDataException($"{filePath}, line {openLine + 1}: the file ends inside a {If(inString, "string", "comment")}.")
        End If
        ' An object whose keyword is never followed by a brace also leaves current set and ends up
        ' here.
        If depth > 0 OrElse current IsNot Nothing Then
            Throw New InvalidDataException($"{filePath}, line {blockLine + 1}: the file ends inside a block.")
        End If

        Return document
    End Function

End Class
