''' <summary>
''' Path-text helpers with no shared state: one cuts a full name at its last \ or /, two scan text
''' for characters that System.IO.Path reports as invalid. Both scans return one code: -1 valid, 0
''' Nothing or empty, otherwise the 1-based position of the earliest invalid character.
''' </summary>
Friend Module Op_File

    ''' <summary>
    ''' Splits at the last separator, either \ or /. For "C:\a\b.txt" the folder is "C:\a\" and the
    ''' file is "b.txt"; for "C:\a\" the file is empty. Returns False, with both outputs Nothing, for
    ''' empty input or input with no separator.
    ''' </summary>
    Public Function SplitFolderAndFile(ByVal fullName As String, ByRef out_folder As String, ByRef out_file As String) As Boolean
        Dim OK As Boolean = True
        out_folder = Nothing
        out_file = Nothing

        OK = (fullName <> vbNullString)
        If OK Then
            Dim X As Integer = fullName.LastIndexOfAny({"\"c, "/"c})
            OK = (X >= 0)
            If OK Then
                out_file = fullName.Substring(X + 1)
            End If
        End If

        If OK Then
            ' The folder is what remains once the file part is removed by length, so it keeps the
            ' separator at its end.
            out_folder = fullName.Substring(0, Len(fullName) - Len(out_file))
        End If
        Return OK
    End Function

    Public Function ValidFileName(ByVal file As String) As Integer
        Dim Check As Integer = -1

        If (file = vbNullString) Then Check = 0

        If Check = -1 Then
            Dim Chars() As Char = System.IO.Path.GetInvalidFileNameChars
            Dim Pos As Integer
            For Each myChar As Char In Chars
                ' InStr is 1-based, so any hit is above 0, and Math.Min keeps the earliest one; on
                ' Windows "ab?c" gives 3 because ? is invalid in file names.
                Pos = Strings.InStr(file, myChar, CompareMethod.Binary)
                If Pos > 0 Then
                    If Check < 0 Then
                        Check = Pos
                    Else
                        Check = Math.Min(Check, Pos)
                    End If
                End If
            Next
        End If

        Return Check
    End Function

    ''' <summary>
    ''' folder is ByRef: the caller's variable gets a trailing \ only when the result is -1 and
    ''' addBackSlash is True, and a name already ending in \ is left as is.
    ''' </summary>
    Public Function ValidFolderName(ByRef folder As String, Optional ByVal addBackSlash As Boolean = False) As Integer
        Dim Check As Integer = -1

        If (folder = vbNullString) Then Check = 0

        If Check = -1 Then
            Dim Chars() As Char = System.IO.Path.GetInvalidPathChars
            Dim Pos As Integer
            For Each myChar As Char In Chars
                Pos = Strings.InStr(folder, myChar, CompareMethod.Binary)
                If Pos > 0 Then
                    If Check < 0 Then
                        Check = Pos
                    Else
                        Check = Math.Min(Check, Pos)
                    End If
                End If
            Next
        End If

        If Check = -1 Then
            If addBackSlash AndAlso Right(folder, 1) <> "\" Then folder = folder & "\"
        End If

        Return Check
    End Function


End Module
