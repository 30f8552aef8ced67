''' <summary>
''' Parses JSON text into a read-only tree of objects, named items and typed values. factoryJSON
''' takes the text between the outermost braces and hands it to an objectJSON, whose constructor
''' reads items one after another. Each item is a quoted name followed by a value whose kind is
''' chosen from its first character. A value holds a number, text, a bool word, a nested object
''' (parsed again through factoryJSON) or an array of values, so parsing recurses for nesting.
''' Throughout, the unread text is passed along as a remainder string that each reader shortens and
''' returns, and a missing or unrecognized piece ends the list being read.
''' </summary>
Public Class JSON
#Region "EstrucuraJSON"
    ''' <summary>
    ''' Exists so factoryJSON can instantiate the MustInherit objectJSON; it adds nothing to the
    ''' base constructor.
    ''' </summary>
    Private Class product : Inherits objectJSON
        Sub New(ByVal insideJSONData As String)
            MyBase.New(insideJSONData)
        End Sub
    End Class
    ''' <summary>
    ''' Text before the first "{" and after its matching "}" is ignored, since the remainder from
    ''' CanBeObjectJSON is discarded. Returns Nothing when no balanced brace pair is found, when the
    ''' braces are empty, or when no item could be read, so "{}" gives Nothing rather than an empty
    ''' object.
    ''' </summary>
    Public Shared Function factoryJSON(ByVal JSONData As String) As objectJSON
        Dim canBeObject As String, _
            objetoJSON As product = Nothing
        canBeObject = CanBeObjectJSON(JSONData)
        If canBeObject <> Nothing Then
            objetoJSON = New product(canBeObject)
            If objetoJSON.itemCount = 0 Then objetoJSON = Nothing
        Else
            objetoJSON = Nothing
        End If
        Return objetoJSON
    End Function
    ''' <summary>
    ''' Holds the items of one object in text order; they are fixed at construction and exposed only
    ''' through read-only indexers.
    ''' </summary>
    Public MustInherit Class objectJSON
        Private _Item() As itemJSON
        Sub New(ByVal insideJSONData As String)
            Dim ok As Boolean
            ' _Item stays Nothing when no item was read, and itemCount then reports 0.
            _Item = createsItemsJSON(insideJSONData, ok)
            If ok = False Then _Item = Nothing
        End Sub
        ''' <summary>
        ''' Reads one value from the start of texto and returns its content: the inner text for
        ''' arrays, objects and quoted text, or the word or digits for bool and number. itemType
        ''' receives the kind, and returnRemain the text after the value with one following comma
        ''' removed. Example: ': true,"b":1' skips to 'true', splits at the comma and returns "true"
        ''' as vBool with remain '"b":1'.
        ''' </summary>
        Public Shared Function extractValueItemJSON(texto As String, Optional ByRef itemType As valueJSON.jValueType = valueJSON.jValueType.vNull, Optional ByRef returnRemain As String = Nothing) As String
            Dim canBeJson As String = Nothing,
                iPos As Integer = 0
            iPos = posicionStartValueJSON(texto)
            If iPos > -1 Then
                texto = texto.Substring(iPos)
                Dim textoIni As String = Left(texto, 1)
                If textoIni = "[" Then
                    canBeJson = CanBeArrayJSON(texto, returnRemain)
                    itemType = valueJSON.jValueType.vArray
                Else
                    If textoIni = "{" Then
                        canBeJson = CanBeObjectJSON(texto, returnRemain)
                        itemType = valueJSON.jValueType.vObject
                    Else
                        If textoIni = Chr(34) Then
                            canBeJson = CanBeTextJSON(texto, returnRemain)
                            itemType = valueJSON.jValueType.vText
                        Else
                            ' Bool is tried before number; CanBeBoolJSON also accepts "null",
                            ' which is therefore typed vBool.
                            canBeJson = CanBeBoolJSON(texto, returnRemain)
                            If canBeJson <> Nothing Then
                                itemType = valueJSON.jValueType.vBool
                            Else
                                canBeJson = CanBeNumberJSON(texto, returnRemain)
                                If canBeJson <> Nothing Then
                                    itemType = valueJSON.jValueType.vNumber
                                Else
                                    itemType = valueJSON.jValueType.vNull
                                End If
                            End If
                        End If
                    End If
                End If
                ' An unrecognized value sets remain to Nothing, which ends the caller's loop over
                ' items or elements.
                If itemType = valueJSON.jValueType.vNull Then
                    returnRemain = Nothing
                ElseIf canBeJson = Nothing Then
                    If itemType = valueJSON.jValueType.vNumber Or
                       itemType = valueJSON.jValueType.vBool Then
                        returnRemain = Nothing
                    End If
                End If
                ' The next value must follow directly after a comma. Bool and number remainders
                ' start at the comma, and object, array and text remainders start right after
                ' their closer. Any other character there, a space included, sets remain to
                ' Nothing and ends the list.
                If itemType <> valueJSON.jValueType.vNull AndAlso returnRemain <> Nothing Then
                    If Left(returnRemain, 1) = "," Then
                        returnRemain = returnRemain.Substring(1)
                    Else
                        returnRemain = Nothing
                    End If
                End If
            Else
                canBeJson = Nothing
            End If

            Return canBeJson
        End Function
        ''' <summary>
        ''' Returns a 0-based offset for Substring. A leading ":" with the spaces after it, or " : ", is skipped.
        ''' Otherwise it skips spaces after an optional leading line feed, and the final decrement
        ''' turns Mid's 1-based position into an offset.
        ''' </summary>
        Private Shared Function posicionStartValueJSON(texto As String) As Integer
            Dim ini As Integer = -1
            ' Example: ':  5' advances past both spaces and returns 3, the offset of '5'.
            If Left(texto, 1) = ":" Then
                ini = 1
                While Mid(texto, ini + 1, 1) = " "
                    ini += 1
                End While
            Else
                If Left(texto, 3) = " : " Then
                    ini = 3
                End If
            End If
            If ini <= -1 Then
                ' Example: ' 7' starts at 1, skips the space to 2, and returns 1 after the
                ' decrement.
                ini = If(Left(texto, 1) = Chr(10), 2, 1)
                While Mid(texto, ini, 1) = " "
                    ini += 1
                End While
                ini -= 1
            End If
            Return ini
        End Function
        ''' <summary>
        ''' Reads one "name": value pair from the front of itemData and advances itemData ByRef to
        ''' the next pair, so createsItemsJSON can call it in a loop. The name is the first quoted
        ''' text, and value parsing starts right after its closing quote, where
        ''' posicionStartValueJSON skips the colon. With no quoted name it returns Nothing and sets
        ''' itemData to Nothing, which stops the loop.
        ''' </summary>
        Public Shared Function factoryItemJSON(ByRef itemData As String) As itemJSON
            Dim itemCantoBeJSON As String, _
                returnRemain As String = Nothing,
                itemJSON As itemJSON = Nothing,
                itemValueContent As String,
                itemValueType As valueJSON.jValueType
            itemCantoBeJSON = CanBeTextJSON(itemData, returnRemain)
            If itemCantoBeJSON <> Nothing Then
                itemData = returnRemain
                itemValueContent = extractValueItemJSON(itemData, itemValueType, returnRemain)
                ' An unrecognized value still yields an itemJSON, with a vNull value and no name;
                ' the Nothing remainder from extractValueItemJSON then ends the item list.
                itemJSON = New itemJSON(itemCantoBeJSON, itemValueType, itemValueContent)
                If itemJSON IsNot Nothing Then
                    itemData = returnRemain
                Else
                    itemData = Nothing
                End If
            Else
                itemJSON = Nothing
                returnRemain = Nothing
            End If
            itemData = returnRemain
            Return itemJSON
        End Function
        ''' <summary>
        ''' Linear, case-insensitive search (CompareMethod.Text) that returns the first matching
        ''' index, or -1 when nothing matches or there are no items.
        ''' </summary>
        Public Function IndexOfItem(ByVal name As String) As Integer
            Dim ret As Integer = -1
            For i As Integer = 0 To itemCount - 1
                If StrComp(name, Me(i).jName, CompareMethod.Text) = 0 Then
                    ret = i
                    Exit For
                End If
            Next
            Return ret
        End Function
        Default Public ReadOnly Property Item(ByVal Indice As Integer) As itemJSON
            Get
                Return _Item(Indice)
            End Get
        End Property
        ''' <summary>
        ''' Same case-insensitive first-match search as IndexOfItem, returning the item itself or
        ''' Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As itemJSON
            Get
                Dim ret As itemJSON = Nothing
                For i As Integer = 0 To itemCount - 1
                    If StrComp(name, Item(i).jName, CompareMethod.Text) = 0 Then Return _Item(i)
                Next
                Return ret
            End Get
        End Property
        ''' <summary>
        ''' UBound throws on a Nothing array, which is caught to report 0 items; otherwise the count
        ''' is the upper bound plus one.
        ''' </summary>
        Public ReadOnly Property itemCount As Integer
            Get
                Dim x As Integer
                Try
                    x = UBound(_Item)
                    x += 1
                Catch ex As Exception
                    x = 0
                End Try
                Return x
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Pairs a name with its parsed value; a Nothing name leaves both fields Nothing.
    ''' </summary>
    Public Class itemJSON
        Private _jName As String = Nothing,
                _jValue As valueJSON = Nothing
        Sub New(ByVal itemName As String, ByVal itemValueType As valueJSON.jValueType, ByVal itemContent As String)
            If itemName <> Nothing Then
                _jName = itemName
                _jValue = New valueJSON(itemValueType, itemContent)
                ' Clearing the name of a vNull value means name-based lookups in objectJSON do not
                ' match it by its text name, while jValue still holds the vNull value.
                If _jValue.jType = valueJSON.jValueType.vNull Then
                    _jName = Nothing
                End If
            End If
        End Sub
        Public ReadOnly Property jName As String
            Get
                Return _jName
            End Get
        End Property
        Public ReadOnly Property jValue As valueJSON
            Get
                Return _jValue
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Only the field that matches jType is filled; the others keep their defaults (Nothing, 0 or
    ''' jBoolType._null).
    ''' </summary>
    Public Class valueJSON
        Public Enum jValueType
            vNull = 0
            vArray
            vBool
            vNumber
            vObject
            vText
        End Enum
        Public Enum jBoolType
            _null = 0
            _true
            _false
        End Enum
        Private _jArray() As valueJSON = Nothing,
                _jBool As jBoolType = jBoolType._null,
                _jNumber As Double = 0,
                _jObject As objectJSON = Nothing,
                _jText As String = Nothing,
                _jType As jValueType = jValueType.vNull
        ''' <summary>
        ''' Passing vNull skips parsing, and a failed FillValue downgrades the type to vNull, so
        ''' jType tells whether the stored field was filled.
        ''' </summary>
        Sub New(ByVal itemValueType As jValueType, ByVal itemContent As String)
            If itemValueType <> jValueType.vNull Then
                _jType = itemValueType
                If FillValue(itemValueType, itemContent) = False Then
                    _jType = jValueType.vNull
                End If
            End If
        End Sub
        ''' <summary>
        ''' Converts content text already split out by extractValueItemJSON into the typed field and
        ''' reports success.
        ''' </summary>
        Private Function FillValue(ByVal itemValueType As jValueType, ByVal itemContent As String) As Boolean
            Dim ret As Boolean = False,
                arrBool() As String = {"null", "true", "false"}
            Select Case itemValueType
                Case jValueType.vArray
                    ' Array content is split into element values by createsValueJSON, which
                    ' recurses for nested arrays and objects.
                    _jArray = createsValueJSON(itemContent, ret)
                    If ret = False Then _jArray = Nothing
                Case jValueType.vBool
                    ' The loop index doubles as the jBoolType value, so arrBool's order of null,
                    ' true, false must match the enum's 0, 1, 2.
                    For j As Integer = 0 To 2
                        If StrComp(itemContent, arrBool(j), CompareMethod.Text) = 0 Then
                            _jBool = j
                            ret = True
                        End If
                    Next
                Case jValueType.vNumber
                    ' The same invariant-culture parse already accepted this text in
                    ' CanBeNumberJSON.
                    _jNumber = Double.Parse(itemContent, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
                    ret = True
                Case jValueType.vObject
                    ' extractValueItemJSON returned the text without its braces, so they are
                    ' restored for factoryJSON, which searches for them; an empty or unreadable
                    ' object fails here.
                    _jObject = factoryJSON("{" & itemContent & "}")
                    If _jObject IsNot Nothing Then
                        ret = True
                    End If
                Case jValueType.vText
                    ' Stored exactly as it appears between the quotes; backslash sequences are not
                    ' converted.
                    _jText = itemContent
                    ret = True
                Case Else
                    ret = False
            End Select
            Return ret
        End Function
        Public ReadOnly Property jArray As valueJSON()
            Get
                Return _jArray
            End Get
        End Property
        Public ReadOnly Property jBool As jBoolType
            Get
                Return _jBool
            End Get
        End Property
        Public ReadOnly Property jNumber As Double
            Get
                Return _jNumber
            End Get
        End Property
        Public ReadOnly Property jObject As objectJSON
            Get
                Return _jObject
            End Get
        End Property
        Public ReadOnly Property jText As String
            Get
                Return _jText
            End Get
        End Property
        Public ReadOnly Property jType As jValueType
            Get
                Return _jType
            End Get
        End Property
    End Class
#End Region
#Region "funciones"
    ''' <summary>
    ''' Finds the first OpenCh and the CloseCh that balances it. Returns the text between them and
    ''' sets ReturnRemain to what follows the closer. Example: "{a{b}c}x" gives "a{b}c" with remain
    ''' "x". Empty content returns Nothing but still skips past the pair. With no match it returns
    ''' Nothing and ReturnRemain is the whole text. Characters inside quoted text, and escaped
    ''' quotes, are not counted: the search runs on Busca, a copy where they are blanked.
    ''' </summary>
    Private Shared Function InsideChar(ByVal Texto As String, ByVal OpenCh As String, ByVal CloseCh As String, Optional ByRef ReturnRemain As String = Nothing) As String
        Dim retorno As String = Nothing,
                    Inicio As Integer = 1,
                    Cierre As Integer = Nothing,
                    qOpen As Integer = 0,
                    qClose As Integer = 0,
                    Open As Integer = 0,
                    Close As Integer = 0,
                    Marca As Char() = If(Texto, "").ToCharArray(),
                    EnTexto As Boolean = False
        ' The quote characters themselves stay visible in Busca so CanBeTextJSON can still find
        ' the pair; only what lies between quotes is blanked.
        For k As Integer = 0 To Marca.Length - 1
            If EnTexto AndAlso Marca(k) = "\"c AndAlso k + 1 < Marca.Length Then
                Marca(k) = "_"c
                k += 1
                Marca(k) = "_"c
            ElseIf Marca(k) = Chr(34) Then
                EnTexto = Not EnTexto
            ElseIf EnTexto Then
                Marca(k) = "_"c
            End If
        Next
        Dim Busca As New String(Marca)

        Do
            ' Inicio, Cierre, Open and Close are 1-based InStr positions: Open is just after the
            ' first opener and Close is at the latest closer.
            Inicio = InStr(Inicio, Busca, OpenCh)
            ' Each opener is paired with the next closer after the last one found. The scan ends
            ' when no opener is left, or when the next one lies at or beyond the latest closer and
            ' so outside the current group; equal counts then mean the group is balanced.
            If Inicio = 0 OrElse (Inicio >= Cierre And Open > 0) Then
                If qOpen = qClose AndAlso Open > 0 And Close > Open Then
                    ' Open - 1 as a 0-based start is the first content character, and the length
                    ' Close - Open excludes the closer; Substring(Close) starts just after it.
                    retorno = Texto.Substring(Open - 1, Close - Open)
                    ReturnRemain = Texto.Substring(Close)
                    Exit Do
                End If
                retorno = Nothing
                ' Example: for '{}x', Open and Close are both 2, so nothing is returned but remain
                ' becomes 'x'.
                If Open > 0 And Close = Open Then
                    ReturnRemain = Texto.Substring(Close)
                Else
                    ReturnRemain = Texto
                End If
                Exit Do
            End If
            qOpen += 1
            Inicio += 1
            If qOpen = 1 Then
                Open = Inicio
                ' Setting Cierre to Inicio - 1 makes the first closer search begin after the
                ' opener, so for quotes the opening quote is not matched as its own closer.
                Cierre = Inicio - 1
            End If
            Cierre = InStr(Cierre + 1, Busca, CloseCh)
            ' A missing closer leaves the text unconsumed, as with no opener at all.
            If Cierre = 0 Then
                retorno = Nothing
                ReturnRemain = Texto
                Exit Do
            End If
            qClose += 1
            Close = Cierre

        Loop
        Return retorno
    End Function
    Private Shared Function CanBeArrayJSON(ByVal Texto As String, Optional ByRef returnRemain As String = Nothing) As String
        Return InsideChar(Texto, "[", "]", returnRemain)
    End Function
    Private Shared Function CanBeBoolJSON(ByVal Texto As String, Optional ByRef returnRemain As String = Nothing) As String
        Dim retorno As String = Nothing,
            arrBool() As String = {"null", "true", "false"},
            isFound As Boolean = False,
            index As Integer = 0,
            sep As Integer = 0

        ' Bool and number text runs up to the first comma, or to the end when there is none. For
        ' the last value this relies on InsideChar having already removed the closing brace or
        ' bracket. Whitespace around the word, as a line break before the closer, is ignored.
        sep = InStr(Texto, ",")
        If sep > 0 Then
            retorno = Texto.Substring(0, sep - 1)
            returnRemain = Texto.Substring(sep - 1)
        Else
            retorno = Texto
            returnRemain = Nothing
        End If

        ' Matching ignores case and surrounding whitespace, and the lower-case word is returned,
        ' so ' TRUE' yields "true".
        For index = 0 To 2
            If StrComp(retorno.Trim(), arrBool(index), CompareMethod.Text) = 0 Then
                retorno = arrBool(index)
                isFound = True
                Exit For
            End If
        Next

        ' On no match both outputs are Nothing, so extractValueItemJSON goes on to the number
        ' test.
        If isFound = False Then
            retorno = Nothing
            returnRemain = Nothing
        End If


        Return retorno
    End Function
    Private Shared Function CanBeNumberJSON(ByVal Texto As String, Optional ByRef returnRemain As String = Nothing) As String
        Dim retorno As String = Nothing,
            returnDbl As Double = 0,
            returnOK As Boolean = False,
            sep As Integer = 0


        ' As in CanBeBoolJSON, the text up to the first comma is the candidate, and the remainder
        ' keeps the comma for extractValueItemJSON to strip.
        sep = InStr(Texto, ",")
        If sep > 0 Then
            retorno = Texto.Substring(0, sep - 1)
            returnRemain = Texto.Substring(sep - 1)
        Else
            retorno = Texto
            returnRemain = Nothing
        End If
        ' The String-to-Double conversion throws on text that is not numeric, and that is how a
        ' non-number is rejected. JSON numbers use a decimal point whatever the current culture.
        Try
            ' NumberStyles.Float allows a sign, a decimal point, an exponent and surrounding
            ' whitespace, but no thousands separators.
            returnDbl = Double.Parse(retorno, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
            returnOK = True
        Catch ex As Exception
            returnOK = False
        End Try
        If returnOK = False Then
            retorno = Nothing
            returnRemain = Nothing
        End If

        Return retorno
    End Function
    Private Shared Function CanBeObjectJSON(ByVal Texto As String, Optional ByRef returnRemain As String = Nothing) As String
        Return InsideChar(Texto, "{", "}", returnRemain)
    End Function
    Private Shared Function CanBeTextJSON(ByVal Texto As String, Optional ByRef returnRemain As String = Nothing) As String
        Return InsideChar(Texto, Chr(34), Chr(34), returnRemain)
    End Function
    ''' <summary>
    ''' Items are read until the text is used up or an item fails, and items read before a failure
    ''' are kept. ok is False only when no item was read.
    ''' </summary>
    Private Shared Function createsItemsJSON(ByVal insideJSONData As String, Optional ByRef ok As Boolean = False) As itemJSON()
        Dim x As Integer = -1,
            ret() As itemJSON = Nothing
        Do While insideJSONData <> Nothing
            x += 1
            ReDim Preserve ret(x)
            ' factoryItemJSON shortens insideJSONData ByRef. The loop ends when it becomes Nothing
            ' or empty, which happens after the last value or after anything unreadable.
            ret(x) = objectJSON.factoryItemJSON(insideJSONData)
            If ret(x) Is Nothing Then
                x -= 1
                If x = -1 Then
                    ret = Nothing
                    ok = False
                Else
                    ReDim Preserve ret(x)
                End If
            Else
                ok = True
            End If
        Loop
        Return ret
    End Function
    ''' <summary>
    ''' Splits array content into values. Example: '1, "a"' first yields vNumber "1" with remain '
    ''' "a"', then the leading space is skipped and vText "a" leaves an empty remainder, ending the
    ''' loop with two elements. An element that cannot be recognized is kept as a vNull value and
    ''' ends the array, because its remainder is Nothing.
    ''' </summary>
    Private Shared Function createsValueJSON(ByVal insideJSONData As String, Optional ByRef ok As Boolean = False) As valueJSON()
        Dim x As Integer = -1,
            ret() As valueJSON = Nothing,
            returnRemain As String = Nothing,
            itemContent As String, _
            itemValueType As valueJSON.jValueType
        Do While insideJSONData <> Nothing
            x += 1
            ReDim Preserve ret(x)
            itemContent = objectJSON.extractValueItemJSON(insideJSONData, itemValueType, returnRemain)
            insideJSONData = returnRemain
            ret(x) = New valueJSON(itemValueType, itemContent)
            If ret(x) Is Nothing Then
                x -= 1
                If x = -1 Then
                    ret = Nothing
                    ok = False
                Else
                    ReDim Preserve ret(x)
                End If
            Else
                ok = True
            End If
        Loop
        Return ret
    End Function
#End Region
End Class
