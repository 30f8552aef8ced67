Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Public Class Writer

    ''' <summary>
    ''' Writes header, objects, cross-reference table, trailer and end marker in that order,
    ''' tracking the byte offset of each. Object i of PDFfile is numbered i + 1, matching
    ''' refTable(i + 1). Returns False when there are no objects or the header, an object, the
    ''' table, trailer or end marker writes nothing; the file keeps what was already written.
    ''' </summary>
    Private Function mainWrite(ByRef PDFfile As objFile, ByRef ioFile As FileStream) As Boolean
        'Writes to file all products of a pdf file object

        Dim filePos As Integer = -1
        Dim msgWrite As Integer
        Dim refPos As Integer
        Dim objCount As Integer

        'Writes header
        filePos = writeHeader(ioFile)
        ' The header is 10 bytes, "%PDF-1.4" plus CRLF, so filePos becomes the offset of the
        ' first object.
        mainWrite = filePos > 1

        If mainWrite Then objCount = PDFfile.numObj 'Counts obj added in file
        mainWrite = objCount > 0
        If mainWrite Then

            'Creates cross reference table
            Dim refTable(objCount) As Integer


            'Writes obj content and creates reference table
            For i As Integer = 0 To (objCount - 1)

                ' Offsets are byte counts, valid because writeText emits one byte per
                ' character. Entry 0 stays for the free-list head.
                refTable(i + 1) = filePos
                msgWrite = writeObjContent(PDFfile.objPDF(i), ioFile)
                mainWrite = mainWrite And msgWrite > 0
                filePos = filePos + msgWrite

            Next i


            If mainWrite Then 'begin cross reference table
                ' startxref must point at the first byte of "xref".
                refPos = filePos ' assigns xRef Position

                msgWrite = writeCrossRefTable(refTable, ioFile)
                mainWrite = msgWrite > 0
                filePos += msgWrite

            End If

            If mainWrite Then 'begin trailer Segment
                ' /Size counts entry 0 as well: objCount + 1.
                msgWrite = writeTrailer(refTable.Length, ioFile)
                mainWrite = msgWrite > 0
                filePos += msgWrite


            End If

        End If

        If mainWrite Then mainWrite = writeFooter(refPos, ioFile) > 0

    End Function

    ''' <summary>
    ''' CRLF, two bytes, counted in every offset.
    ''' </summary>
    Public Shared ReadOnly Property nwLine() As String
        Get
            Return Chr(13) & Chr(10)
        End Get
    End Property

    Private Function writeCrossRefTable(ByRef MTable As Integer(), ByRef ioFile As FileStream) As Integer
        Dim offsetText As String
        Dim crossRefSize As Integer = MTable.Length

        If crossRefSize > 0 Then



            'Writes header segment
            writeCrossRefTable += writeText("xref" & nwLine, ioFile)

            'Writes first line
            writeCrossRefTable += writeText("0 " & crossRefSize & nwLine, ioFile)
            ' Each entry is exactly 20 bytes: 10-digit offset, 5-digit generation, type and
            ' CRLF. Entry 0 is the free-list head with generation 65535.
            writeCrossRefTable += writeText(StrDup(10, "0") & " 65535 f" & nwLine, ioFile)


            'Write lines
            For i As Integer = 1 To crossRefSize - 1

                offsetText = MTable(i)

                ' Offset 10 becomes "0000000010 00000 n".
                If offsetText.Length < 10 Then offsetText = StrDup(10 - offsetText.Length, "0") & offsetText

                writeCrossRefTable += writeText(offsetText & " 00000 n" & nwLine, ioFile)

            Next i

            writeCrossRefTable += writeText(nwLine, ioFile)

        Else

            writeCrossRefTable = 0

        End If

    End Function

    Private Function writeFooter(ByVal xrefPos As Integer, ByRef ioFile As FileStream) As Integer

        ' Returns 0 for a position below 9, leaving the file without an end marker.
        If xrefPos >= 9 Then writeFooter = writeText("startxref" & nwLine & xrefPos & nwLine & "%%EOF", ioFile)

    End Function

    Private Function writeHeader(ByRef ioFile As FileStream) As Integer
        'Writes header
        Return writeText("%PDF-1.4" & nwLine, ioFile)

    End Function

    Private Function writeObjContent(ByRef objItem As objFile.obj, ByRef ioFile As FileStream) As Integer

        If Not objItem Is Nothing Then

            With objItem

                If Not .UseStream Then
                    writeObjContent = writeText(.castToString & nwLine & nwLine, ioFile)
                Else
                    writeObjContent = .StreamToFile(ioFile)
                End If

            End With

        End If


    End Function

    ''' <summary>
    ''' ASCIIEncoding gives one byte per character, non-ASCII as ?, which keeps byte offsets
    ''' equal to character counts. Returns 0 on any exception.
    ''' </summary>
    Private Function writeText(ByVal asciiText As String, ByRef ioFile As FileStream) As Integer

        Dim MyEnc As New ASCIIEncoding
        Dim MyByteArrayEsc As Byte()

        Try
            MyByteArrayEsc = MyEnc.GetBytes(asciiText)
            writeText = MyByteArrayEsc.Length
            ioFile.Write(MyByteArrayEsc, 0, writeText)
        Catch ex As Exception
            writeText = 0
        End Try

    End Function

    Public Function writeToFile(ByRef objPDF As objFile, ByVal InFilePath As String) As Boolean
        Dim ioFile As FileStream = Nothing

        Try
            ' FileMode.Create replaces any existing file.
            ioFile = New FileStream(InFilePath, FileMode.Create)
            If Not ioFile Is Nothing Then

                writeToFile = mainWrite(objPDF, ioFile)

                ioFile.Close()

                ioFile = Nothing
            End If
        Catch ex As Exception
            If Not ioFile Is Nothing Then
                ioFile.Close()
                ioFile = Nothing
            End If
            writeToFile = False
        End Try
    End Function

    Private Function writeTrailer(ByVal crossRefTableSize As Integer, ByRef ioFile As FileStream) As Integer

        If crossRefTableSize > 1 Then

            'Writes header segment
            writeTrailer += writeText("trailer" & nwLine, ioFile)
            writeTrailer += writeText("<< /Size " & crossRefTableSize & nwLine, ioFile)
            ' Root is object 1, so PDFfile(0) must be the catalog.
            writeTrailer += writeText("/Root 1 0 R" & nwLine & ">>" & nwLine, ioFile)

        End If

    End Function

End Class
