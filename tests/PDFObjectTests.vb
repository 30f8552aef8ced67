Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports PDFObject
Imports Xunit

Public Class PDFObjectTests
    ''' <summary>
    ''' Builds a page the way Export.WriteToPDF does (header, paragraph, bordered table, image,
    ''' footer), writes it with Writer and reads the file back: header, objects at the offsets the
    ''' xref table gives, trailer, and startxref pointing at "xref".
    ''' </summary>
    <Fact>
    Public Sub WriterWritesPdfThatReadsBack()
        Dim doc As New objFile
        Dim par As New objFile.parrafo(Properties.ParagAligne.Center)
        Dim txt As New objFile.fuente(Properties.TextFont.Helvetica, 12)
        doc.AddPage(Properties.PageSize.Letter, 3, 3, 2, 2)
        doc.setHeaderFooterLimits(1.2, 1.2)
        doc.AddHeader("SASID", par, txt)
        doc.AddParagraph("Espectro de diseño", par, txt)
        Dim tbl As New objFile.table(par, txt, par)
        tbl.Columns.AddColumn()
        tbl.Cells(1, 1).AddTexto("Latitud")
        tbl.Cells(1, 2).AddTexto("19.4326")
        tbl.Rows(0).Bordes.Inferior = True
        doc.AddTable(tbl)
        Dim img As New Bitmap(40, 20)
        img.SetResolution(96, 96) ' Mono leaves a new Bitmap at 0 dpi, which AddImage divides by
        doc.AddImage(img, par, 2)
        doc.AddFooter("1/1", par, txt)
        Dim file As String = Path.Combine(Path.GetTempPath(), "PDFObjectTests.pdf")
        Assert.True(New Writer().writeToFile(doc, file))

        Dim s As String = Encoding.ASCII.GetString(IO.File.ReadAllBytes(file))
        Assert.StartsWith("%PDF-1.4" & vbCrLf, s)
        Dim m As Match = Regex.Match(s, "trailer\r\n<< /Size (\d+)\r\n/Root 1 0 R\r\n>>\r\nstartxref\r\n(\d+)\r\n%%EOF$")
        Assert.True(m.Success)
        Dim size As Integer = CInt(m.Groups(1).Value)
        Assert.Equal(doc.numObj + 1, size)
        Dim xref As Integer = CInt(m.Groups(2).Value)
        Dim rows() As String = s.Substring(xref).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal("xref", rows(0))
        Assert.Equal("0 " & size, rows(1))
        Assert.Equal("0000000000 65535 f", rows(2))
        For i As Integer = 1 To size - 1
            Assert.Matches("^\d{10} 00000 n$", rows(2 + i))
            Assert.StartsWith(i & " 0 obj" & vbCrLf, s.Substring(CInt(rows(2 + i).Substring(0, 10))))
        Next
        Assert.Contains("1 0 obj" & vbCrLf & "<< /Type /Catalog" & vbCrLf & "/Pages 2 0 R", s)
        Assert.Contains("/Type /Pages" & vbCrLf & "/Kids [3 0 R" & vbCrLf & "]" & vbCrLf & "/Count 1", s)
    End Sub

    ' AddImage and AddTable report success; an image given no size is drawn at the point size that
    ' the layout reserves for it (40 x 20 px at 96 dpi = 30 x 15 points), not at its pixel size.
    <Fact>
    Public Sub AddImageAndAddTableReportSuccessAndUnsizedImageKeepsItsPointSize()
        Dim doc As New objFile
        Dim par As New objFile.parrafo(Properties.ParagAligne.Left)
        doc.AddPage(Properties.PageSize.Letter, 3, 3, 2, 2)
        doc.AddParagraph("Mapa", par, New objFile.fuente(Properties.TextFont.Helvetica, 12))
        Assert.True(doc.AddTable(New objFile.table(par, New objFile.fuente(Properties.TextFont.Helvetica, 12), par)))
        Dim img As New Bitmap(40, 20)
        img.SetResolution(96, 96)
        Assert.True(doc.AddImage(img, par))
        Dim file As String = Path.Combine(Path.GetTempPath(), "PDFObjectTests-img.pdf")
        Assert.True(New Writer().writeToFile(doc, file))
        Assert.Contains(vbCrLf & "30 0 0 15 0 0 cm" & vbCrLf, Encoding.ASCII.GetString(IO.File.ReadAllBytes(file)))
    End Sub

    ' A word wider than the panel takes a line of its own instead of wrapping forever.
    <Fact>
    Public Sub ParagraphPutsOverwideWordOnItsOwnLine()
        Dim doc As New objFile
        doc.AddPage(Properties.PageSize.Letter, 3, 3, 2, 2)
        Dim word As New String("W"c, 60)
        Dim t As New Threading.Thread(Sub() doc.AddParagraph(word & " fin", New objFile.parrafo, New objFile.fuente(Properties.TextFont.Helvetica, 12))) With {.IsBackground = True}
        t.Start()
        Assert.True(t.Join(30000))
        Dim file As String = Path.Combine(Path.GetTempPath(), "PDFObjectTests-wrap.pdf")
        Assert.True(New Writer().writeToFile(doc, file))
        Dim s As String = Encoding.ASCII.GetString(IO.File.ReadAllBytes(file))
        Assert.Contains("(" & word & " ) Tj", s)
        Assert.Contains("(fin) Tj", s)
    End Sub

    <Fact>
    Public Sub WriterReportsFileThatCannotBeMade()
        Assert.False(New Writer().writeToFile(New objFile, Path.Combine(Path.GetTempPath(), "no-such-dir-sasid", "x.pdf")))
    End Sub
End Class
