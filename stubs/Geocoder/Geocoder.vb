' Geocoding stand-in for SASID: a small HTTP server on 127.0.0.1 that takes the place of the outside
' geocoding service that GMaps (GMaps) calls, which cannot be reached here. Start it with
'   mono Geocoder.exe [port]        (default port 8765)
' and point GMaps' setting BaseURL at http://127.0.0.1:<port>/maps/api/geocode/json?address=
' Each GET request's "address" parameter (as GMaps builds it: "street number, colonia, postal code,
' borough Ciudad de México, CDMX, Mexico") is matched against the table addresses.txt beside this
' program (tab-separated: street, number from, number to, colonia, postal code, borough, lat, lng).
' A row matches when all words of its street are in the part before the first comma; of those rows,
' the ones whose number range holds the number are kept if there are any, then the same with the
' colonia's words and then the postal code. Answer, in the shape GMaps reads:
'   {"status":"OK","results":[{"formatted_address":"...","geometry":{"location":{"lat":..,"lng":..}}},...]}
' "ZERO_RESULTS" (empty results) when no row matches, "INVALID_REQUEST" when there is no address.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

Public Class Server
    Private ReadOnly _rows As New List(Of String())
    Private ReadOnly _listener As New HttpListener

    Public Sub New(port As Integer)
        For Each line In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "addresses.txt"), Encoding.UTF8)
            If line.Trim() <> "" AndAlso Not line.StartsWith("#") Then _rows.Add(line.Split(ControlChars.Tab))
        Next
        _listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Start()
        _listener.Start()
        _listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Sub OnRequest(ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = _listener.EndGetContext(ar)
            _listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As Exception
            Return ' the listener was stopped
        End Try
        Dim body = Encoding.UTF8.GetBytes(Answer(ctx.Request.QueryString("address")))
        ctx.Response.ContentType = "application/json; charset=utf-8"
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.Close()
    End Sub

    Private Function Answer(address As String) As String
        If String.IsNullOrWhiteSpace(address) Then Return "{""status"":""INVALID_REQUEST"",""results"":[]}"
        Dim streetPart = Words(address.Split(","c)(0))
        Dim allWords = Words(address)
        Dim numbers = streetPart.Where(Function(w) w.All(AddressOf Char.IsDigit)).Select(Function(w) CLng(w)).ToList()
        Dim hits = _rows.Where(Function(r) Words(r(0)).All(AddressOf streetPart.Contains)).ToList()
        Dim narrowers As Func(Of String(), Boolean)() = {
            Function(r) numbers.Any(Function(n) n >= CLng(r(1)) AndAlso n <= CLng(r(2))),
            Function(r) Words(r(3)).All(AddressOf allWords.Contains),
            Function(r) allWords.Contains(r(4))}
        For Each keep In narrowers
            Dim kept = hits.Where(keep).ToList()
            If kept.Count > 0 Then hits = kept
        Next
        If hits.Count = 0 Then Return "{""status"":""ZERO_RESULTS"",""results"":[]}"
        Dim results = hits.Select(Function(r)
                                      Dim n = numbers.FirstOrDefault(Function(x) x >= CLng(r(1)) AndAlso x <= CLng(r(2)))
                                      Dim text = r(0) & " " & If(n > 0, n.ToString(), r(1) & "-" & r(2)) & ", " & r(3) & ", " & r(5) & ", " & r(4) & " Ciudad de México, CDMX, México"
                                      Return "{""formatted_address"":""" & text.Replace("\", "\\").Replace("""", "\""") &
                                             """,""geometry"":{""location"":{""lat"":" & r(6) & ",""lng"":" & r(7) & "}}}"
                                  End Function)
        Return "{""status"":""OK"",""results"":[" & String.Join(",", results) & "]}"
    End Function

    ' Lower-case words without accents, split at anything that is not a letter or digit.
    Private Shared Function Words(text As String) As List(Of String)
        Dim plain = New String(text.Normalize(NormalizationForm.FormD).Where(Function(c) CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark).ToArray()).ToLowerInvariant()
        Return plain.Split(plain.Where(Function(c) Not Char.IsLetterOrDigit(c)).Distinct().ToArray(), StringSplitOptions.RemoveEmptyEntries).ToList()
    End Function
End Class

Module Program
    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 8765)
        Dim server As New Server(port)
        server.Start()
        Console.WriteLine("Geocoding stand-in on http://127.0.0.1:" & port & "/ (Ctrl+C stops it)")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
