Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' Address search: GMaps against the geocoding stand-in (stubs/Geocoder) on a free port.
Public Class GMapsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own server, stopped in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly _server As Geocoder.Server

    Public Sub New()
        ' Port 0 lets the system pick a free port; the listener is stopped so the server can bind
        ' to it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        _server = New Geocoder.Server(port)
        _server.Start()
        ' GMaps' My.Settings is Friend: set its BaseURL on the settings object, as a .config would.
        Dim settings = CType(GetType(GMaps.GMaps).Assembly.GetType("GMaps.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        ' The URL ends in "address=", so the query text follows it.
        settings("BaseURL") = "http://127.0.0.1:" & port & "/maps/api/geocode/json?address="
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Stop()
    End Sub

    ''' <summary>
    ''' Every request uses the same municipality, "Cuauhtémoc".
    ''' </summary>
    Private Shared Function Ask(calle As String, numero As String, colonia As String, cp As String) As GMaps.GMaps.GMRequest
        Return New GMaps.GMaps().RequestDirection(calle, numero, colonia, cp, "Cuauhtémoc")
    End Function

    <Fact>
    Public Sub OneMatchGivesItsAddressAndPoint()
        Dim r = Ask("Madero", "10", "Centro", "06000")
        Assert.True(r.gmValid)
        Assert.Equal(1, r.numberResults)
        Assert.StartsWith("Madero 10, Centro", r(0).formattedAddress)
        Assert.Equal(19.4342, r(0).Latitud)
        Assert.Equal(-99.1375, r(0).Longitud)
    End Sub

    <Fact>
    Public Sub StreetOfSeveralRowsGivesOneResultEach()
        Dim r = Ask("Av. Insurgentes Sur", "9999", "Ninguna", "00000")
        ' One street answered by several rows gives one result each; indexes follow the service's
        ' order.
        Assert.Equal(4, r.numberResults)
        Assert.Equal(19.387, r(1).Latitud)
        Assert.Contains("Ciudad Universitaria", r(3).formattedAddress)
    End Sub

    ' "#" in an address part is sent encoded, not taken as the end of the query.
    <Fact>
    Public Sub HashInAddressPartReachesTheService()
        ' Unencoded, "#" would start a URL fragment and cut off the rest of the query.
        Assert.StartsWith("Madero 10, Centro", Ask("Madero", "#10", "Centro", "06000")(0).formattedAddress)
    End Sub

    <Fact>
    Public Sub NoMatchOrBlankField()
        Dim r = Ask("Calle Inexistente", "1", "Centro", "06000")
        Assert.False(r.gmValid)
        Assert.Equal("ZERO_RESULTS", r.gmStatus)
        Assert.Equal("La búsqueda no obtuvo resultados", r.ErrorMessage)
        ' A blank street gives Nothing rather than a failed request object.
        Assert.Null(Ask("", "1", "Centro", "06000"))
    End Sub

    <Fact>
    Public Sub ServiceDownGivesRequestError()
        ' Stopping the server first makes the request itself fail, which yields status "Error".
        _server.Stop()
        Dim r = Ask("Madero", "10", "Centro", "06000")
        Assert.False(r.gmValid)
        Assert.Equal("Error", r.gmStatus)
        Assert.Equal("Error, no se pudo generar la solicitud de búsqueda", r.ErrorMessage)
    End Sub

    <Fact>
    Public Sub FormListsSeveralResultsAndLoadsThePickedOne()
        Using f As New SASID_A.SASID_A
            f.Show()
            Application.DoEvents()
            ' Find with True searches nested controls; (0) throws if the name is absent.
            Dim c = Function(name As String) f.Controls.Find(name, True)(0)
            CType(c("CBox_SelOp"), ComboBox).SelectedIndex = 2
            c("Txt_Calle").Text = "Insurgentes Sur"
            c("Txt_Numero").Text = "9999"
            c("Txt_Colonia").Text = "Ninguna"
            c("Txt_CodigoPostal").Text = "00000"
            ' The results are asserted right after the click, so the search runs before
            ' PerformClick returns.
            CType(c("CB_Buscar"), Button).PerformClick()
            Dim results = CType(c("CBox_Results"), ComboBox)
            Assert.Equal(4, results.Items.Count)
            ' Picking a result moves the map's selected coordinate to that result's point.
            results.SelectedIndex = 1
            Dim site = CType(c("CDMX_MapV"), MapViewerLibrary.MapViewer).SelectedCoordinate
            Assert.Equal(19.387, site.Latitud)
            Assert.Equal(-99.176, site.Longitud)
            f.Close()
        End Using
    End Sub

    <Theory>
    <InlineData("{""status"":""ZERO_RESULTS"",""results"":[]}", "La búsqueda no obtuvo resultados")>
    <InlineData("{""status"":""REQUEST_DENIED""}", "Se rechazó la solicitud de búsqueda")>
    <InlineData("{""status"":""INVALID_REQUEST""}", "La solicitud no es válida")>
    <InlineData("{""status"":""OVER_QUERY_LIMIT""}", "No se pudo procesar la solicitud debido a un error")>
    <InlineData("{""results"":[1]}", "No se pudo procesar la solicitud debido a un error")>
    <InlineData("{""status"":""OK""}", "La búsqueda no obtuvo resultados")>
    Public Sub RequestStatusGivesItsMessage(text As String, message As String)
        ' The same parse-then-wrap path as a live request, without the network.
        Dim r As New GMaps.GMaps.GMRequest(GMaps.JSON.factoryJSON(text))
        Assert.False(r.gmValid)
        Assert.Equal(message, r.ErrorMessage)
    End Sub

    <Fact>
    Public Sub JsonReadsNestedObjectsArraysNumbersAndText()
        Dim o = GMaps.JSON.factoryJSON("{""a"":{""b"":{""c"":-1.5e2}},""arr"":[1,""x"",{""k"":true}],""t"":""C\/ Ju\u00e1rez, {1}"",""n"":2.25}")
        ' The exponent form is read too: -1.5e2 is -150.
        Assert.Equal(-150.0, o("a").jValue.jObject("b").jValue.jObject("c").jValue.jNumber)
        Dim arr = o("arr").jValue.jArray
        Assert.Equal(3, arr.Length)
        Assert.Equal(1.0, arr(0).jNumber)
        Assert.Equal("x", arr(1).jText)
        Assert.Equal(GMaps.JSON.valueJSON.jBoolType._true, arr(2).jObject("k").jValue.jBool)
        ' Escapes are kept as written (not decoded); commas and braces inside text don't end it.
        Assert.Equal("C\/ Ju\u00e1rez, {1}", o("t").jValue.jText)
        Assert.Equal(2.25, o("n").jValue.jNumber)
    End Sub

    ' Serializer output: a space after the colon, a line break before the closer, a brace or an
    ' escaped quote inside text.
    <Theory>
    <InlineData("{""k"": true, ""t"": ""x"", ""n"": 2}")>
    <InlineData("{""n"":2,""k"":true" & vbLf & "}")>
    <InlineData("{""t"":""a}b"",""k"":true,""n"":2}")>
    <InlineData("{""t"":""say \""hi\"""",""k"":true,""n"":2}")>
    Public Sub JsonReadsSerializerOutput(text As String)
        Dim o = GMaps.JSON.factoryJSON(text)
        Assert.Equal(2.0, o("n").jValue.jNumber)
        Assert.Equal(GMaps.JSON.valueJSON.jBoolType._true, o("k").jValue.jBool)
    End Sub

    <Fact>
    Public Sub JsonNumberIgnoresCommaDecimalCulture()
        ' es-ES uses a comma as its decimal separator; the Finally restores the thread's culture
        ' so later tests on it are unaffected.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
            Assert.Equal(19.4342, GMaps.JSON.factoryJSON("{""lat"":19.4342}")("lat").jValue.jNumber)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
