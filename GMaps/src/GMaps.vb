' Builds a street-address search URL, sends it as an HTTP GET and wraps the JSON reply in nested
' result classes. RequestDirection drives the flow: BuildURL encodes and joins the five fields,
' WebRequest fetches the body or returns a message starting with "Error", and JSON.factoryJSON
' parses it. GMRequest maps the reply's "status" to a validity flag and an error message and turns
' each "results" entry into a GMResult. GMResult reads the formatted address and coordinates out
' of its JSON object.
Imports System.IO
Imports System.Net
Public Class GMaps

    Private ReadOnly Property BaseURL As String
        Get
            Return My.Settings.BaseURL
        End Get
    End Property

    Private ReadOnly Property EndURL As String
        Get
            Return "+Ciudad+de+México,+CDMX,+Mexico"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when BuildURL rejects the input. Otherwise it returns a GMRequest, either
    ''' holding parsed results or carrying only an error message.
    ''' </summary>
    Public Function RequestDirection(ByVal calle As String, ByVal numero As String, ByVal colonia As String, ByVal cp As String, ByVal municipio As String) As GMRequest
        Dim finded As Boolean = False
        Dim oJSON As JSON.objectJSON = Nothing
        Dim response As String
        Dim oreturn As GMRequest = Nothing

        response = BuildURL(calle, numero, colonia, cp, municipio)
        ' In VB a String compared with Nothing is treated as "", so an empty URL also counts as
        ' not found.
        finded = response <> Nothing
        If finded Then
            response = WebRequest(response)
            ' Both failure strings that WebRequest produces begin with "Error", so this prefix
            ' test tells them apart from a response body.
            finded = Not Left(response, Len("Error")) = "Error"
            If finded Then
                oJSON = JSON.factoryJSON(response)
                If oJSON IsNot Nothing Then
                    oreturn = New GMRequest(oJSON)
                Else
                    oreturn = New GMRequest("Error general al procesar dirección")
                End If
            Else
                oreturn = New GMRequest(response)
            End If
        End If

        Return oreturn
    End Function

    ''' <summary>
    ''' Never throws. It returns the response body on HTTP 200 and a Spanish error text in every
    ''' other case.
    ''' </summary>
    Private Function WebRequest(ByVal URL As String) As String
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim reader As StreamReader
        Dim readerBuffer As String = ""

        'Proceso para crear la petición
        Try
            request = DirectCast(System.Net.WebRequest.Create(URL), HttpWebRequest)

            With request
                .Accept = "application/json"
                ' With redirects disabled, a 3xx reply reaches the status check below and is
                ' reported as an error instead of being followed.
                .AllowAutoRedirect = False
                .UserAgent = "http_requester/1.0"
                ' The timeout is in milliseconds, so 30000 is 30 seconds.
                .Timeout = 30000
                .Method = "GET"
            End With

            ' HttpWebRequest throws a WebException for error statuses such as 404 or 500, so those
            ' land in the Catch block rather than the Else branch.
            response = DirectCast(request.GetResponse(), HttpWebResponse)

            Using (response)
                With response
                    If .StatusCode = HttpStatusCode.OK Then
                        reader = New StreamReader(response.GetResponseStream())
                        Using (reader)
                            readerBuffer = reader.ReadToEnd()
                        End Using
                    Else
                        readerBuffer = "Error, no se obtuvo respuesta de la solicitud de búsqueda"
                    End If

                    .Close()
                End With
            End Using
        Catch exErr As Exception
            ' Creation failures, timeouts, network errors and exceptions for HTTP error statuses
            ' all end up here.
            readerBuffer = "Error, no se pudo generar la solicitud de búsqueda"
        End Try

        Return readerBuffer
    End Function

    ''' <summary>
    ''' Expects exactly five parts in the order street, number, neighbourhood, postal code,
    ''' municipality. Any other count, or any part that is Nothing or "", yields Nothing.
    ''' </summary>
    Private Function BuildURL(ParamArray Dir() As String) As String
        Dim burl As String = Nothing
        Dim validar As Boolean = False
        Dim i As Integer
        Dim upper As Integer

        'Validar los campos que no sean nulos o vacios, e ir concatenando los valores para la URL
        validar = False
        upper = UBound(Dir)
        ' UBound of a five-element array is 4.
        validar = upper = 4
        If validar Then
            For i = 0 To upper
                If Dir(i) = Nothing Then
                    validar = False
                    Exit For
                Else
                    ' URL-encoded: spaces become "+", the query-string form of a space, and "&", "#"
                    ' or "+" are escaped so they stay part of the address.
                    Dir(i) = WebUtility.UrlEncode(Dir(i))
                End If
            Next

        End If

        ' The first two parts are joined with "+" and the rest with ",+". For example, "Av Juarez"
        ' and "10" give "Av+Juarez+10,+" before the remaining fields, then EndURL is appended.
        If validar Then burl = BaseURL & Dir(0) & "+" & Dir(1) & ",+" & Dir(2) & ",+" & Dir(3) & ",+" & Dir(4) & EndURL
        If Not validar Then burl = Nothing

        Return burl
    End Function

    ''' <summary>
    ''' There are two ways to build it. The error constructor leaves the status index at -1, so
    ''' gmStatus reads "Error" and numberResults reads -1.
    ''' </summary>
    Public Class GMRequest
        Private _oJSON As JSON.objectJSON = Nothing
        Private _IndexStatus As Integer = -1
        Private _oResult() As GMResult = Nothing
        Private _valid As Boolean = False
        Private _erroMessage As String = Nothing

        Public Sub New(ByVal ErrorDescription As String)
            _valid = False
            ErrorMessage = ErrorDescription
        End Sub
        ''' <summary>
        ''' If oJSON is Nothing, the object stays invalid with no error message.
        ''' </summary>
        Public Sub New(ByRef oJSON As JSON.objectJSON)

            Dim indice As Integer
            Dim upper As Integer
            Dim i As Integer

            _oJSON = oJSON

            If Not _oJSON Is Nothing Then
                With _oJSON
                    'Analizar estado de la consulta
                    _IndexStatus = .IndexOfItem("status")
                    _valid = False

                    ' Only "OK" sets the valid flag. Every other status, including a missing one
                    ' ("Error"), leaves it False and sets a matching message.
                    Select Case gmStatus
                        Case "OK"
                            _valid = True
                        Case "ZERO_RESULTS"
                            ErrorMessage = "La búsqueda no obtuvo resultados"
                        Case "REQUEST_DENIED"
                            ErrorMessage = "Se rechazó la solicitud de búsqueda"
                        Case "INVALID_REQUEST"
                            ErrorMessage = "La solicitud no es válida"
                        Case Else
                            ErrorMessage = "No se pudo procesar la solicitud debido a un error"
                    End Select

                    'Crear objeto resultado del analisis de la consulta 
                    If gmValid Then

                        indice = .IndexOfItem("results")
                        If Not indice = -1 Then
                            ' An empty "results" array gives upper = -1, and ReDim then creates an
                            ' empty array. The request stays valid and numberResults returns 0.
                            upper = .Item(indice).jValue.jArray.Length - 1
                            ReDim _oResult(upper)
                            For i = 0 To upper
                                ' Entries without a "geometry" key are stored as Nothing, so the
                                ' array keeps one slot per entry and indexes still line up with
                                ' the reply.
                                _oResult(i) = factoryResult(.Item(indice).jValue.jArray(i).jObject)
                            Next
                        Else
                            _valid = False
                            ErrorMessage = "La búsqueda no obtuvo resultados"
                        End If

                    End If

                End With
            End If

        End Sub
        Public Property ErrorMessage As String
            Get
                Return _erroMessage
            End Get
            Private Set(value As String)
                _erroMessage = value
            End Set
        End Property

        ''' <summary>
        ''' Returns a GMResult only for a non-Nothing object that has "geometry". In every other
        ''' case it returns Nothing.
        ''' </summary>
        Private Function factoryResult(ByRef value As JSON.objectJSON) As GMResult
            Dim hasLocation As Integer
            Dim oResult As GMResult = Nothing

            If Not value Is Nothing Then
                hasLocation = value.IndexOfItem("geometry")
                If hasLocation > -1 Then
                    oResult = New GMResult(value)
                End If
            End If

            Return oResult
        End Function
        Public ReadOnly Property gmStatus As String
            Get
                ' Looks up the status through the index saved at construction rather than
                ' searching again.
                Return If(Not _IndexStatus = -1, _oJSON(_IndexStatus).jValue.jText, "Error")
            End Get
        End Property
        Public ReadOnly Property gmValid() As Boolean
            Get
                Return _valid
            End Get
        End Property
        ''' <summary>
        ''' Any out-of-range index, or a request with no results array, returns Nothing instead of
        ''' throwing.
        ''' </summary>
        Default Public ReadOnly Property Result(ByVal Indice As Integer) As GMResult
            Get
                Try
                    Return _oResult(Indice)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        Public ReadOnly Property numberResults() As Integer
            Get
                Try
                    ' When _oResult is Nothing, UBound throws and the property reports -1, which
                    ' separates "no array" from an empty array (0).
                    Return UBound(_oResult) + 1
                Catch ex As Exception
                    Return -1
                End Try
            End Get
        End Property

        Public Class GMResult
            Private _oValue As JSON.objectJSON = Nothing

            Public Sub New(ByRef value As JSON.objectJSON)
                _oValue = value
            End Sub
            Public ReadOnly Property formattedAddress As String
                Get
                    Try
                        Return _oValue("formatted_address").jValue.jText
                    Catch ex As Exception
                        Return "Error"
                    End Try
                End Get
            End Property
            ''' <summary>
            ''' Any missing key in the geometry/location path makes Location return Nothing. The
            ''' lookup here then throws, so the value falls back to 0.
            ''' </summary>
            Public ReadOnly Property Latitud As Double
                Get
                    Try
                        Return Location("lat").jValue.jNumber
                    Catch ex As Exception
                        Return 0
                    End Try
                End Get
            End Property
            Public ReadOnly Property Longitud As Double
                Get
                    Try
                        Return Location("lng").jValue.jNumber
                    Catch ex As Exception
                        Return 0
                    End Try
                End Get
            End Property

            ''' <summary>
            ''' Follows the path geometry → location inside the result object. It returns Nothing if
            ''' any step fails.
            ''' </summary>
            Private ReadOnly Property Location As JSON.objectJSON
                Get
                    Try
                        Return _oValue("geometry").jValue.jObject("location").jValue.jObject
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
            End Property
        End Class
    End Class
End Class
