Imports System.Drawing
Imports System.IO
Imports PDFObject.Writer

''' <summary>
''' Builds the PDF as an in-memory list of objects numbered in creation order. Paragraphs, images
''' and tables on the current page share one layout state: a cursor (_pos) and a pending gap
''' (_remainEspaciado).
''' </summary>
Public Class objFile
    Private _objPDF() As obj                'contiene el conjunto de objetos que conforman al archivo PDF
    Private _pagestree As obj               'contiene la referencia al objeto base Pages
    Private _content As obj                 'contiene la referencia a un objeto que almacena texto y recurso
    Private _newPage As obj                 'referencia al objeto que se colocara como parent del siguiente objeto contenedor de texto
    Private _nObj As Integer                'indica el numero actual de objetos que se han creado
    ''' <summary>
    ''' _pos(0) is the horizontal offset from the left margin where writing continues. _pos(1) is
    ''' the vertical space already used below the top margin.
    ''' </summary>
    Private _pos(1) As Integer              'indica la ultima posicion sobre la hoja
    ''' <summary>
    ''' Space-after left by the previous block. The next block uses the larger of this and its own
    ''' space-before, instead of adding the two.
    ''' </summary>
    Private _remainEspaciado As Integer     'indica el espaciado remanente que se tiene que dejar por sobre al siguiente parrafo de texto

    'crear los objetos obligatorios de todo el pdf
    Public Sub New()
        FindFontFamilyNumber()
        ' Starting at -1 makes the first AddOneObject use index 0 and object number 1. The catalog
        ' is created before the pages tree so it can be passed as that tree's parent. This puts
        ' Pages in the catalog's children, which is where bodyCatalog looks for it.
        _nObj = -1
        _pagestree = CreatePages(CreateCatalog())
    End Sub

    'crear un nuevo objeto que se pegue en la lista de objetos de pdf
    Private Function AddOneObject(ByVal setObjType As obj.tipo, Optional ByRef setObjParent As obj = Nothing, Optional ByVal setContentType As pdfContent.tipo = pdfContent.tipo.texto) As obj
        ' The object number is always index + 1. _nObj is bumped first and numObj returns _nObj +
        ' 1, so the catalog is number 1 at index 0. Numbers are never reused, and DeleteLastObject
        ' removes only the last entry to keep them contiguous.
        _nObj += 1
        ReDim Preserve _objPDF(_nObj)
        _objPDF(_nObj) = New obj(numObj, setObjType, setObjParent, setContentType)
        Return _objPDF(_nObj)
    End Function

    Public Function AddFooter(ByVal TextToProcess As String, ByVal paragraphProp As parrafo, ByVal fontProp As fuente) As Boolean
        Return addHeaderFooter(TextToProcess, paragraphProp, fontProp, False)
    End Function
    ''' <summary>
    ''' Writes header or footer rows into a new text container on the current page. Header rows hang
    ''' below HeaderUpperLimit, measured from the page top. Footer rows start at FooterDownerLimit,
    ''' measured up from the page bottom. This method itself does not assign _pos.
    ''' </summary>
    Private Function addHeaderFooter(ByVal TextToProcess As String, ByVal paragraphProp As parrafo, ByVal fontProp As fuente, Optional ByVal IsHeader As Boolean = True) As Boolean
        Dim result As Boolean = True
        Dim _containerHeight As Integer             'indica el alto del renglon del panel
        Dim _IniPos(1, 1) As Integer                'indica a la subrutina el espacio de panel disponible para generar texto
        Dim _textos() As String                     'indica la partición horizontal del texto
        Dim _positionFirst() As Boolean             'indica si se delimita una nueva linea para el renglon en el bloque de textos
        Dim _lineBreak() As Boolean                 'indica si el renglón requiere una nueva linea para colocar su texto
        Dim _lineEnd() As Boolean
        Dim _newX() As Integer                      'indica la posición horizontal en la que se requiere iniciar el renglón
        Dim _posY() As Integer                      'indica la posicion independiente del texto respecto al panel
        Dim _descenderSize As Integer               'indica el tamaño de los caracteres descendentes
        Dim _renglones As Integer                   'indica el numero de renglones declarados
        Dim i As Integer

        'obtener el container para escribir el texto dentro de un header/footer
        _content = AddOneObject(obj.tipo.content, _newPage, pdfContent.tipo.texto)

        'revisar los limites que pueden ser usados por el header/footer sobre la hoja
        With _content.Parent
            _IniPos(0, 0) = .Panel.margen_left  'el limite derecho que puede usar el renglon
            _IniPos(0, 1) = .objPage.HeaderUpperLimit 'el limite superior que puede usar el renglon
            _IniPos(1, 0) = _IniPos(0, 0)       'la posici+on final del renglon en la que empezara la creación de la siguiente sección de texto
            ' PDF y is counted up from the bottom, so a header limit is subtracted from the page
            ' height and a footer limit is used as is. Example: page height 792 and
            ' HeaderUpperLimit 36 give a starting y of 756.
            _IniPos(1, 1) = If(IsHeader, .Panel.sizeHeight - _IniPos(0, 1), .objPage.FooterDownerLimit) 'la posicion final del renglon en la que empezara la creación de la siguiente sección de texto
        End With

        'particionar el texto para colocarse dentro del header/footer
        ReDim _textos(1)
        ReDim _positionFirst(1)
        ReDim _lineBreak(1)
        ReDim _lineEnd(1)
        ReDim _newX(1)
        _posY = processTextInPanel(TextToProcess, paragraphProp, fontProp, _content.Parent.Panel, _pos(0), _pos(1), _textos, _lineBreak, _positionFirst, _lineEnd, _newX, _descenderSize)
        _renglones = _textos.Length - 1
        ' Row heights follow the same rule as AddParagraph, with one difference. The first row
        ' uses this paragraph's space-before alone, with no pending gap from the body.
        For i = 0 To _renglones
            'revisar el alto requerido por el renglon que se va a crear
            _containerHeight = fontProp.tamaño
            If _positionFirst(i) Then
                _containerHeight += paragraphProp.Espaciado(True)
            Else
                Select Case paragraphProp.Interlineado
                    Case Properties.ParagInterline.Exacto
                        _containerHeight += paragraphProp.InterExacto
                    Case Properties.ParagInterline.Sencillo
                        _containerHeight = CInt(1.15 * _containerHeight)
                End Select
            End If
            'crear el texto que va a ser colocado en el header/footer
            If IsHeader Then
                ' Header rows pass the row height as the first drop, so the first baseline sits
                ' one row below the limit. Footer rows pass 0, so their first baseline is on the
                ' limit itself, and later rows move down through TL and T*.
                AddText(_textos(i), fontProp.Fuente, fontProp.tamaño, _containerHeight, _newX(i), _containerHeight, _IniPos, pdfText.tipoPosicion.EnNuevaLínea)
            Else
                AddText(_textos(i), fontProp.Fuente, fontProp.tamaño, _containerHeight, _newX(i), 0, _IniPos, pdfText.tipoPosicion.EnNuevaLínea)
            End If
        Next

        'liberar al container de la tarea de escribir cosas
        _content.reUseMe = False

        ' The container was marked not reusable just above. The next body text therefore opens its
        ' own container instead of landing in the header or footer stream.
        Return result
    End Function
    Public Function AddHeader(ByVal TextToProcess As String, ByVal paragraphProp As parrafo, ByVal fontProp As fuente) As Boolean
        Return addHeaderFooter(TextToProcess, paragraphProp, fontProp, True)
    End Function
    Public Function AddImage(ByRef imagen As Bitmap, ByVal paragraphProp As parrafo, Optional ByVal Height_cm As Single = -1, Optional ByVal Width_cm As Single = -1) As Boolean
        Dim result As Boolean = True
        Dim _sizeHeight As Integer
        Dim _posY As Integer
        Dim _sizeWidth As Integer
        Dim _posX As Integer
        Dim newImage As obj

        'validar que se tiene toda la información requerida para generar al imagen
        If imagen Is Nothing OrElse paragraphProp Is Nothing Then
            ' Returns False at once when the bitmap or the paragraph is missing, before any object
            ' is created.
            Return False
        End If

        'crear el objeto de imagen
        newImage = AddOneObject(obj.tipo.contentImage, _newPage)
        ' newImage was created with the current page as parent, which puts it in that page's
        ' children. bodyPage then lists it under /XObject with its "Im" name, the same name the Do
        ' operator uses.
        newImage.SetImage(imagen)

        'determinar el tamaño real de la imagen para trabajar con ella
        With imagen
            ' Natural size in points: pixels × 72 / dpi, rounded by CInt. Example: 1000 px wide at
            ' 96 dpi gives 750.
            _sizeWidth = CInt(.Width * 72 / .HorizontalResolution)
            _sizeHeight = CInt(.Height * 72 / .VerticalResolution)
        End With

        'alinear URL-Conslita la alinacion la realiza solo con base a lo colocado en el p[arafo]

        'ajustar el tamaño de la imagen objetivo de salida
        If Height_cm > 0 Then
            ' A height was given. With a width as well, both sides are set exactly and the aspect
            ' ratio can change. Otherwise the width is scaled from the natural size to keep the
            ' ratio. Example: 750 × 500 points with Height_cm 5 gives 750 × 5 / 500 = 7.5 cm of
            ' width before conversion.
            If Width_cm > 0 Then
                _sizeWidth = centimetersToUnits(Width_cm)
            Else
                ' This must run before _sizeHeight is overwritten two lines below, because it
                ' needs the natural height.
                _sizeWidth = centimetersToUnits(_sizeWidth * Height_cm / _sizeHeight)
            End If
            _sizeHeight = centimetersToUnits(Height_cm)
        Else
            ' Only a width was given, so the height is scaled to keep the ratio. With neither
            ' size, the natural point size from above stays.
            If Width_cm > 0 Then
                ' The height is derived before _sizeWidth is replaced, because the ratio needs the
                ' natural width.
                _sizeHeight = centimetersToUnits(_sizeHeight * Width_cm / _sizeWidth)
                _sizeWidth = centimetersToUnits(Width_cm)
            End If
        End If
        'prepar4ar el container para almacenar a la imagen
        With _content.Parent.Panel
            ' _content must already exist at this point, because its page supplies the panel size
            ' and margins. Images are placed by their lower-left corner, so _posY is the bottom
            ' edge. It is the page height minus the image height, the space used below the top
            ' margin, the top margin itself, and the larger of the pending space-after and this
            ' paragraph's space-before. Example: 792 - 200 - 100 - 57 - 6 = 429.
            _posY = .sizeHeight - _sizeHeight - _pos(1) - .margen_Up - Math.Max(_remainEspaciado, paragraphProp.Espaciado)
            Select Case paragraphProp.Alineacion
                ' Justified is treated as left. Every branch leaves _pos(0) at the image's right
                ' edge, measured from the left margin.
                Case Properties.ParagAligne.Left, Properties.ParagAligne.Justify
                    _posX = .margen_left
                    _pos(0) = _sizeWidth
                Case Properties.ParagAligne.Center
                    ' Example: a boundary width of 442 and an image 200 wide give an offset of 121
                    ' from the left margin.
                    _posX = CInt((.boundaryWidth - _sizeWidth) / 2) + .margen_left
                    _pos(0) = _sizeWidth + _posX - _content.Parent.Panel.margen_left
                Case Properties.ParagAligne.Right
                    _posX = .boundaryWidth - _sizeWidth + .margen_left
                    _pos(0) = _sizeWidth + _posX - _content.Parent.Panel.margen_left
            End Select
        End With
        'crear el container para almacener a la imagen con parent de pagina
        _content = AddOneObject(obj.tipo.content, _content.Parent, pdfContent.tipo.imagen)
        ' The image gets its own container of type imagen under the same page. Because it replaces
        ' _content, the next AddText finds a non-text container and opens a new text one. The
        ' image is drawn at the point size laid out above, also when no size was given.
        _content.AddImage(newImage, _posX, _posY, _sizeHeight, _sizeWidth)
        With _content.Parent.Panel
            ' The used space now reaches the image's bottom edge. Continuing the example: 792 -
            ' 429 - 57 = 306. The space-after kept next is collapsed with the following block's
            ' space-before.
            _pos(1) = .sizeHeight - _posY - .margen_Up
        End With
        'preparar el siguiente objeto para registrar espaciados
        _remainEspaciado = paragraphProp.Espaciado(False)

        Return result
    End Function
    ''' <summary>
    ''' Opens a new page under the pages tree and makes it the current page. Size and margins (cm:
    ''' left, right, top, bottom) are set once on the page; writing starts again at its top-left.
    ''' </summary>
    Public Sub AddPage(ByVal tamaño As Properties.PageSize, ByVal m_izq As Single, ByVal m_der As Single, ByVal m_sup As Single, ByVal m_inf As Single)
        _newPage = AddOneObject(obj.tipo.page, _pagestree)
        _newPage.objPage.PageSize(m_izq, m_der, m_sup, m_inf) = tamaño
        ' The next text opens its own container on this page instead of the previous page's one.
        _content = Nothing
        _pos(0) = 0
        _pos(1) = 0
        _remainEspaciado = 0
    End Sub
    Public Function AddParagraph(ByVal TextToProcess As String, ByVal paragraphProp As parrafo, ByVal fontProp As fuente, Optional ByVal ErrMesage As String = Nothing) As Boolean
        Dim result As Boolean = True
        Dim _containerHeight As Integer             'indica el alto del renglon del panel
        Dim _IniPos(1, 1) As Integer                'indica a la subrutina el espacio de panel disponible para generar texto
        Dim _textos() As String                     'indica la partición horizontal del texto
        Dim _positionFirst() As Boolean             'indica si se delimita una nueva linea para el renglon en el bloque de textos
        Dim _lineBreak() As Boolean                 'indica si el renglón requiere una nueva linea para colocar su texto
        Dim _lineEnd() As Boolean
        Dim _newX() As Integer                      'indica la posición horizontal en la que se requiere iniciar el renglón
        Dim _posY() As Integer                      'indica la posicion independiente del texto respecto al panel
        Dim _descenderSize As Integer               'indica el tamaño de los caracteres descendentes
        Dim _renglones As Integer                   'indica el numero de renglones declarados
        Dim i As Integer
        Dim tipoPosicionTexto As pdfText.tipoPosicion 'indica el tipo de posicionamiento para el texto colocado

        'considerar que se requiere generar un nuev con9tainer de texto para almacenar texto en al hoja
        If _content Is Nothing Then
            ' A container is opened only when there is none. Otherwise AddText decides whether the
            ' current one can be reused.
            _content = AddOneObject(obj.tipo.content, _newPage, pdfContent.tipo.texto)
        End If

        'crear el campo para procesar el texto y colocarlo en el panel con base a los tamaños y posiciones disponibles en el campo de trabajo
        With _content.Parent.Panel
            _IniPos(0, 0) = .margen_left            'establecer la posición más a la izquierda en la que se puede incluir texto
            _IniPos(0, 1) = .margen_Up              'establecer la posición de la parte superior en la que se puede incluir texto
            ' The horizontal cursor continues where the previous block stopped. This lets rows
            ' placed EnLinea carry on along that same line.
            _IniPos(1, 0) = _pos(0) + .margen_left 'establecer la posición de escritura horizontal continua en la que se empezara a generar texto
            ' Vertical start in PDF y: page height minus the used space minus the top margin.
            ' Example: 792 - 306 - 57 = 429.
            _IniPos(1, 1) = .sizeHeight - _pos(1) - .margen_Up  'establecer la posición de escritura vertical continua en la que se empezara a generar texto
        End With
        'revisar el espacio inicial para colocar al texto delimitado por al panel
        _pos(0) = 0
        ' _pos(0) was cleared just above, while _IniPos(1,0) already holds the old offset. The
        ' loop below indexes every parallel array together up to the length of _textos.
        ' processTextInPanel must therefore leave each of them at least that long.
        ReDim _textos(1)
        ReDim _positionFirst(1)
        ReDim _lineBreak(1)
        ReDim _lineEnd(1)
        ReDim _newX(1)
        _posY = processTextInPanel(TextToProcess, paragraphProp, fontProp, _content.Parent.Panel, _pos(0), _pos(1), _textos, _lineBreak, _positionFirst, _lineEnd, _newX, _descenderSize)
        ' The second value returned becomes the vertical offset that the next block starts from.
        _pos(1) = _posY(1)

        'generar al texto dentro del marco asignado al panel
        _renglones = _textos.Length - 1
        For i = 0 To _renglones
            'revisar el alto requerido por el renglon que se va a crear
            _containerHeight = fontProp.tamaño
            If _positionFirst(i) Then
                ' Only the first row of a block carries the gap above it. That gap is the larger
                ' of this paragraph's space-before and the previous block's space-after. Example:
                ' size 10, space-before 4 and pending 6 give a row height of 16.
                _containerHeight += Math.Max(paragraphProp.Espaciado(True), _remainEspaciado)
            Else
                ' Later rows depend on the interline type. Exacto adds InterExacto to the font
                ' size. Sencillo takes 1.15 × size rounded by CInt, so 12 gives 13.8, which
                ' becomes 14. Any other type keeps the bare font size.
                Select Case paragraphProp.Interlineado
                    Case Properties.ParagInterline.Exacto
                        _containerHeight += paragraphProp.InterExacto
                    Case Properties.ParagInterline.Sencillo
                        _containerHeight = CInt(1.15 * _containerHeight)
                End Select
            End If
            'revisar si el renglon de texto corresponde a un render end line o end independiente
            If _lineBreak(i) Then
                ' A row flagged in _lineBreak continues on the current line, and all other rows
                ' start a new one. The row height is then passed both as the line height used by
                ' TL and as the downward move of the y cursor.
                tipoPosicionTexto = pdfText.tipoPosicion.EnLinea
            Else
                tipoPosicionTexto = pdfText.tipoPosicion.EnNuevaLínea
            End If
            'generar el texto ingresado al panel dentro del rectangulo indicado como validos
            AddText(_textos(i), fontProp.Fuente, fontProp.tamaño, _containerHeight, _newX(i), _containerHeight, _IniPos, tipoPosicionTexto)
        Next

        'actualizar las propiedades de posición dentro del panel para la siguiente escritura
        _pos(0) = _IniPos(1, 0) - _content.Parent.Panel.margen_left
        ' Cursor x was saved relative to the left margin so the next paragraph can continue the
        ' last line. The pending gap adds the descender excess to space-after. Example:
        ' space-after 6, descender size 12 and font size 10 give 8. A descender size below the
        ' font size shrinks the gap.
        _remainEspaciado = paragraphProp.Espaciado(False) + (_descenderSize - fontProp.tamaño) 'considerar margen inferior para alojar la parte descendente del texto

        ' Always returns True.
        Return result
    End Function
    Public Function AddTable(ByRef theTable As table) As Boolean
        Dim result As Boolean = True
        Dim _objDraw As obj
        Dim _iniPos(1, 1) As Integer
        Dim _renglones As Integer
        Dim _renglonesAncho As Integer
        Dim _columns As Integer
        Dim _renglonesAlto As Integer
        Dim i As Integer
        Dim ic As Integer

        ' A Nothing table returns False and changes nothing.
        If Not theTable Is Nothing Then
            With theTable
                'definit los margines de los renglones
                Dim _panelColumnas As Integer = 0
                _objDraw = Nothing
                ' Each table gets a fresh text container on the current page for its cell texts.
                _content = AddOneObject(obj.tipo.content, _newPage, pdfContent.tipo.texto)
                With _content.Parent.Panel
                    _iniPos(0, 0) = .margen_left
                    _iniPos(0, 1) = .margen_Up
                    _iniPos(1, 0) = .margen_left
                    ' Table top in PDF y: page height minus the used space, minus the top margin,
                    ' minus the larger of the pending space-after and the table paragraph's
                    ' space-before.
                    _iniPos(1, 1) = .sizeHeight - _pos(1) - .margen_Up - Math.Max(_remainEspaciado, theTable.Parafo.Espaciado)
                End With
                'calcular el ancho en el panel que ocupan las culomnas
                _columns = .Columns.Count - 1
                For i = 0 To _columns
                    ' The table width is the sum of the column widths, and each column is already
                    ' as wide as its widest cell.
                    _panelColumnas += .Columns(i).Width
                Next
                'determinar el incio horizontal del renglon para de acuerdo a la centralización
                Select Case .Parafo.Alineacion
                    ' Example: boundary width 442, table width 300 and left margin 85 give a left
                    ' edge of 71 + 85 = 156. Left and any other alignment keep the left margin.
                    Case Properties.ParagAligne.Center
                        _iniPos(0, 0) = CInt((_content.Parent.Panel.boundaryWidth - _panelColumnas) / 2) + _iniPos(1, 0)
                    Case Properties.ParagAligne.Right
                        _iniPos(0, 0) = _content.Parent.Panel.boundaryWidth - _panelColumnas + _iniPos(1, 0)
                End Select
                'crear las celdas en el panel y colocarles el contenido
                _iniPos(1, 0) = _iniPos(0, 0)
                ' Cell cursor. _iniPos(1,0) walks right across a row, and _iniPos(1,1) is the top
                ' of the current row in PDF y. _iniPos(0,0) stays fixed as the table's left edge.
                _renglones = .Rows.Count - 1
                _columns = .Columns.Count
                For i = 0 To _renglones
                    'revisar el renglon
                    With .Rows(i)
                        ' The row height is read once per row, before its cells, and equals the
                        ' tallest cell in that row.
                        _renglonesAlto = .Height
                        'revisar las columnas
                        _renglonesAncho = .cellsCount - 1
                        ' A row lists its cells in column order, because a new column appends one
                        ' cell to the end of every row. So cellsItem(ic) sits under column ic. Its
                        ' text is placed Independiente at cell x + PosX and row top - PosY. That
                        ' path leaves the container's cursor alone and does not use the line
                        ' height.
                        For ic = 0 To _renglonesAncho
                            'revisar la celda
                            With .cellsItem(ic)
                                'colocar el texto
                                AddText(.Texto, .Fuente, .FuenteTamaño, .LineHeight, _iniPos(1, 0) + .PosX, _iniPos(1, 1) - .PosY, _iniPos, pdfText.tipoPosicion.Independiente)
                                'colocar los bordes
                                If .Bordes.HasBordes Then
                                    ' Each bordered cell gets its own drawing container, so every
                                    ' bordered cell adds one object to the file. The text
                                    ' container in _content is not replaced, so the next cell's
                                    ' text still goes into it.
                                    _objDraw = AddOneObject(obj.tipo.content, _content.Parent, pdfContent.tipo.dibujo)
                                    If .Bordes.Superior Then
                                        ' Edges in PDF y: the top edge is at the row top and the
                                        ' bottom edge is at row top minus the cell height. The
                                        ' right edge is at x plus the cell width.
                                        _objDraw.AddLine(_iniPos(1, 0), _iniPos(1, 1), _iniPos(1, 0) + .Width, _iniPos(1, 1))
                                    End If
                                    If .Bordes.Derecha Then
                                        _objDraw.AddLine(_iniPos(1, 0) + .Width, _iniPos(1, 1), _iniPos(1, 0) + .Width, _iniPos(1, 1) - .Height)
                                    End If
                                    If .Bordes.Inferior Then
                                        _objDraw.AddLine(_iniPos(1, 0), _iniPos(1, 1) - .Height, _iniPos(1, 0) + .Width, _iniPos(1, 1) - .Height)
                                    End If
                                    If .Bordes.Izquierda Then
                                        _objDraw.AddLine(_iniPos(1, 0), _iniPos(1, 1), _iniPos(1, 0), _iniPos(1, 1) - .Height)
                                    End If
                                End If
                            End With
                            ' The cursor advances by the cell's width, which is its column's
                            ' width, so cells in one column line up across rows.
                            _iniPos(1, 0) += .cellsItem(ic).Width
                        Next
                    End With
                    ' Next row: back to the table's left edge, then down by this row's height.
                    _iniPos(1, 0) = _iniPos(0, 0)
                    _iniPos(1, 1) -= _renglonesAlto
                Next
            End With
            'liberar al container de texto para agregar nuevo texto
            _content.reUseMe = False
            'actualizar el espacio de posiciones
            With _content.Parent.Panel
                ' The next block starts at the left margin below the table. The table's
                ' space-after becomes the pending gap.
                _pos(0) = 0
                ' Used space runs down to the table's bottom y. Example: 792 - 57 - 500 = 235.
                _pos(1) = .sizeHeight - .margen_Up - _iniPos(1, 1)
                _remainEspaciado = theTable.Parafo.Espaciado(False)
            End With
        Else
            result = False
        End If

        Return result
    End Function
    Private Sub AddText(ByVal Texto As String, ByVal withFont As Properties.TextFont, ByVal sizeFont As Integer, ByVal lineHeight As Integer, ByVal positionX As Integer, ByVal positionY As Integer, ByRef IniPos(,) As Integer, Optional ByVal posicionTexto As pdfText.tipoPosicion = pdfText.tipoPosicion.EnLinea)
        Dim _linkFont As Boolean = False
        Dim _indexFont As obj = Nothing
        Dim _indexCurrent As obj
        Dim _indexResource As obj

        'revisar si por el contenedor actual se tiene un container valido que se pueda usar (con id solo de texto
        If Not _content Is Nothing Then
            'revisar que el container actual sea un potencial container de texto
            Dim _indexReusable As Integer
            ' OrElse matters here. objContentType reads the payload of a content object and fails
            ' on other types, so it is only evaluated once objType is content.
            If _content.objType <> obj.tipo.content OrElse _content.objContentType <> pdfContent.tipo.texto Then
                _indexReusable = 1
            Else
                If _content.reUseMe Then
                    _indexReusable = 0
                Else
                    _indexReusable = 1
                End If
            End If
            ' A new text container is created under the same page whenever the current one is an
            ' image or drawing container, or was marked not reusable. With no container at all,
            ' the new one goes under the current page _newPage.
            If _indexReusable <> 0 Then
                'en caso de no existir el texto, generar uno que se pueda usar y ligar el texto
                _content = AddOneObject(obj.tipo.content, _content.Parent, pdfContent.tipo.texto)
            End If
        Else
            'generar un nuevo container licito de texto
            _content = AddOneObject(obj.tipo.content, _newPage, pdfContent.tipo.texto)
        End If
        _indexCurrent = _content
        If _indexCurrent.UseStream Then
            'revisar si se tiene algun objeto font que contenga al font deseado por el container de texto
            ' The whole object list is scanned, so one font object per TextFont serves every page.
            ' When several match, the last one wins.
            For Each _indexResource In _objPDF       'revisar la lista completa de objetos activos en la tabla
                If _indexResource.objType = obj.tipo.font AndAlso _indexResource.objFont = withFont Then
                    _indexFont = _indexResource
                    _linkFont = True
                End If
            Next
            'UUUUPS...! Se requiere accesar al recurso de font desde la página
            If _linkFont Then
                'enlazar recurso con el de la página
                _indexCurrent.Parent.LinkFont(_indexFont)
            Else
                'crear el nuevo recurso y enlazarlo a la página
                _indexFont = AddOneObject(obj.tipo.font, Nothing, pdfContent.tipo.texto)
                ' A new font object has no parent. It reaches a page's /Resources only through
                ' LinkFont.
                _indexFont.SetFont(withFont)
                _indexCurrent.Parent.LinkFont(_indexFont)
            End If
            ' IniPos is passed by reference, so the caller's cursor moves with each row placed.
            _indexCurrent.AddText(Texto, _indexFont, sizeFont, lineHeight, positionX, positionY, IniPos, posicionTexto)
        End If
    End Sub

    'crear los objetos obligatorios para el PDF
    Private Function CreateCatalog() As obj
        Return AddOneObject(obj.tipo.catalog)
    End Function
    Private Function CreatePages(ByRef catalogParent As obj) As obj
        Return AddOneObject(obj.tipo.pages, catalogParent)
    End Function
    Public ReadOnly Property CurrentPageBoundaryHeight() As Integer
        Get
            Return _newPage.Panel.boundaryHeight
        End Get
    End Property
    Public ReadOnly Property CurrentPageBoundaryWidth() As Integer
        Get
            Return _newPage.Panel.boundaryWidth
        End Get
    End Property
    Private Sub DeleteLastObject()
        ' Only the last object can be removed, because numbers equal index + 1. Removing the only
        ' object leaves an empty array, since ReDim with an upper bound of -1 gives zero elements.
        If _nObj >= 0 Then
            _objPDF(_nObj) = Nothing
            _nObj -= 1
            ReDim Preserve _objPDF(_nObj)
        End If
    End Sub
    Public Sub setHeaderFooterLimits(ByVal headerUpper_cm As Single, ByVal footerLowest_cm As Single)
        ' Without a current page the call does nothing.
        If Not _newPage Is Nothing Then
            With _newPage.objPage
                .HeaderUpperLimit_cm(headerUpper_cm)
                .FooterDownerlimit_cm(footerLowest_cm)
            End With
        End If
    End Sub


    'retornar valores encapsulados
    Public ReadOnly Property numObj() As Integer
        Get
            ' Count of objects so far. Inside AddOneObject it is read after the increment, so it
            ' equals the new object's number.
            Return _nObj + 1
        End Get
    End Property
    Public ReadOnly Property objPDF() As obj()
        Get
            Return _objPDF
        End Get
    End Property
    Public ReadOnly Property objPDF(ByVal Indice As Integer) As obj
        Get
            Dim extracted As obj
            ' An index out of range yields Nothing instead of an exception.
            Try
                extracted = _objPDF(Indice)
            Catch ex As Exception
                extracted = Nothing
            End Try
            Return extracted
        End Get
    End Property


    'hacer una clases para poder almacenar los diferentes objetos que se perfila a situar dentro del panel
    Public Class obj
        ''' <summary>
        ''' One PDF indirect object. Only the members that match its tipo are filled: a page gets
        ''' objPage and objPanel, content gets objContent, contentImage gets objContentImage and an
        ''' "Im" name, and a font gets an "F" name.
        ''' </summary>
        Private Structure content
            Public objNumber As Integer                 'indica el número de serie del objeto creado
            Public objType As tipo                      'indica el tipo de objeto
            Public objParent As obj                     'indica el objeto padre de enlace
            Public objChild() As obj                    'indica el conjunto de objetos hijo que se han generado de la recursión de la clase
            Public objPage As pdfPage                   'indica el control encapsulado del objeto cuando se trata de un objeto de pagina
            Public objContent As pdfContent             'indica el objeto que se almacena en un objeto de content
            Public objContentImage As pdfContentImage   'indica el objeto que se almacena en un objeto de imagen
            Public objPanel As pdfPanel                 'indica sobre el potrero de texto que se alimentará
            Public objName As String                    'indica el nombre que se compone para identificar a object contenido 
            Public objFont As Properties.TextFont       'indica la fuente base para el sistema
            Public reuse As Boolean                     'indica que se puede usar el contnido del objeto para futuras revisiones
        End Structure
        Public Enum tipo
            catalog = 0
            pages = 1
            page = 2
            content = 3
            contentImage = 4
            font = 5
        End Enum

        ''' <summary>
        ''' Generation number written in every "n 0 obj" and "n 0 R". Objects are never regenerated,
        ''' so it stays 0.
        ''' </summary>
        Private Const _genNumber As Integer = 0   'siempre se generara convertida con base a numeros constantes
        Private _content As content             'contiene la información de context generado para la clase

        'definir el objeto dependiendo el tipo de elemento contenido y/o base dentro del archivo
        Public Sub New(ByVal setObjectNumber As Integer, ByVal setObjType As tipo, Optional ByRef setParent As obj = Nothing, Optional ByVal setContentTipo As pdfContent.tipo = pdfContent.tipo.texto)
            With _content
                .objNumber = setObjectNumber        'definir el numero de objeto del campo
                .objType = setObjType               'definir el tipo de objeto que se esta creando
                If Not setParent Is Nothing Then
                    .objParent = setParent          'definir el objeto de anidacion que se tienen para pegar
                    ' The parent is stored before SetChildre is called, because SetChildre only
                    ' accepts an object whose Parent is already this object. Swapping the two
                    ' lines would leave the child out of the parent's list, and bodyPage or
                    ' bodyPages would never reference it.
                    .objParent.SetChildre(Me)       'enlazar la información de ambos objetos
                Else
                    .objParent = Nothing            'agregar información al objeto padre del campo que se esta creando
                End If
                .reuse = True                       'indicar el estado de uso permitido de un objeto
                .objPage = Nothing                  'indicar que no se tiene relacionado el objeto con base a su página
                .objContent = Nothing               'indicar que no se tine objeto de contenido
                .objPanel = Nothing                 'indicar que no se tiene objeto de panel activo

                'definir lo que va a ser contenido dentro del objeto que se va a crear
                Select Case setObjType
                    Case obj.tipo.content
                        ' The payload is built after the parent link, so pdfContent receives the
                        ' parent already set.
                        .objContent = New pdfContent(Me, .objParent, setContentTipo)
                    Case obj.tipo.contentImage
                        .objContentImage = New pdfContentImage(Me, .objParent)
                        ' Names are the object number with a prefix, so they are unique across the
                        ' file. Example: font object 7 is "F7", used both as the resource key on
                        ' its page and in "/F7 10 Tf".
                        _content.objName = "Im" & setObjectNumber
                    Case obj.tipo.font
                        .objName = "F" & setObjectNumber
                    ' The page wrapper is created before the panel, because the panel takes its
                    ' height and width from it.
                    Case obj.tipo.page
                        'crear el campo virtual del objeto actual (sede o icition)
                        .objPage = New pdfPage(Me)
                        'crear el campo con el que cuneta al objeto actual
                        .objPanel = New pdfPanel(Me, .objPage.PageHeight, .objPage.pageWidth)
                End Select
            End With
        End Sub
        'determinar la definición de las líneas que deben ser incluidas en el panel i las coordenadas
        Public Sub AddLine(ByVal posIniX As Integer, ByVal posIniY As Integer, ByVal posFinX As Integer, ByVal posFinY As Integer)
            If _content.objType = obj.tipo.content AndAlso Not _content.objContent Is Nothing Then
                _content.objContent.AddLine(posIniX, posIniY, posFinX, posFinY)
            End If
        End Sub
        Public Sub AddImage(ByRef imageObj As obj, ByVal posX As Integer, ByVal posY As Integer)
            ' Images are accepted only by content objects created with tipo imagen, and other
            ' calls are ignored.
            If _content.objType = obj.tipo.content AndAlso _content.objContent.IsType = pdfContent.tipo.imagen Then
                _content.objContent.AddImage(imageObj, posX, posY)
            End If
        End Sub
        Public Sub AddImage(ByRef imageObj As obj, ByVal posX As Integer, ByVal posY As Integer, ByVal sizeHeight As Integer, ByVal sizeWidth As Integer)
            If _content.objType = obj.tipo.content AndAlso _content.objContent.IsType = pdfContent.tipo.imagen Then
                _content.objContent.AddImage(imageObj, posX, posY, sizeHeight, sizeWidth)
            End If
        End Sub
        Public Sub AddText(ByVal texto As String, ByVal objFont As obj, ByVal fontSize As Integer, ByVal lineHeight As Integer, ByVal positionX As Integer, ByVal positionY As Integer, ByRef IniPos(,) As Integer, Optional ByVal posicionTexto As pdfText.tipoPosicion = pdfText.tipoPosicion.EnLinea)
            'crear el campo indicado por el elemento tipo content (que se podra alimentar con la clase creada)
            If _content.objType = obj.tipo.content AndAlso Not _content.objContent Is Nothing Then
                _content.objContent.AddText(texto, objFont, fontSize, lineHeight, positionX, positionY, IniPos, posicionTexto)
            End If
        End Sub
        'definir la estructura del texto del objeto catalog que se deberia apoyar en alguna clase para el programa
        Private Function bodyCatalog() As String
            Dim result As String = "<< "
            Dim element As obj

            result &= "/Type /Catalog" & nwLine 'agregar la descripcion del objeto creado
            ' ChildrenLength is -1 with no children, and then the catalog gets no /Pages entry.
            ' Only the first Pages child is referenced.
            If ChildrenLength > 0 Then   'revisar si la pagina tiene un hijo objeto de pages
                For Each element In Children
                    If element.objType = obj.tipo.pages Then
                        result &= "/Pages " & element.objIdentifier & " R" & nwLine
                        Exit For
                    End If
                Next
            End If
            result &= ">>" & nwLine
            Return result
        End Function
        'definir la estructura del texto del objeto Fuente que se asignarían en el pdf
        Private Function bodyFont() As String
            Dim result As String = "<< "

            result &= "/Type /Font" & nwLine
            result &= "/Subtype /Type1" & nwLine
            result &= "/Name /" & Name & nwLine
            result &= "/BaseFont /" & FontToName(_content.objFont) & nwLine
            result &= "/Encoding /" & FontEncoding(_content.objFont) & nwLine
            result &= ">>" & nwLine

            Return result
        End Function
        'definir la estructura del camp­o de page que se requiere para tener al documento pdf bien estructurado con las variables requeridas
        Private Function bodyPage() As String
            Dim Result As String = "<< "
            Dim _strRecursoFont As String = Nothing
            Dim _strRecursoImage As String = Nothing
            Dim _indexCurrent As obj
            Dim _indexResource As obj

            Result &= "/Type /Page" & nwLine

            Result &= "/Parent " & Parent.objIdentifier & " R" & nwLine
            ' The PageSize getter ignores its margin arguments and returns the stored size, and
            ' /MediaBox is built from that size.
            Result &= "/MediaBox [" & pageSizeRectangel(objPage.PageSize(3, 3, 2, 2)) & "]" & nwLine 'agregar el tamaño de la página
            ' Every content child is listed in creation order. This is the order the streams are
            ' painted, so later text, images and lines draw over earlier ones.
            Result &= "/Contents ["      'mostrar los content libres
            For Each _indexCurrent In Children
                With _indexCurrent
                    If .objType = obj.tipo.content Then
                        Result = Result & .objIdentifier & " R" & nwLine
                    End If
                End With
            Next
            Result &= "]" & nwLine

            'revisar a los recursos con base a lo contenido en la hoja para poder generar la variable de Resource
            For Each _indexResource In Children
                With _indexResource
                    Select Case .objType
                        Case obj.tipo.font
                            _strRecursoFont &= "/" & .Name & " " & .objIdentifier & " R" & nwLine
                        Case obj.tipo.contentImage
                            _strRecursoImage &= "/" & .Name & " " & .objIdentifier & " R" & nwLine
                    End Select
                End With
            Next
            ' Comparing a String with Nothing also treats an empty string as Nothing. /Resources
            ' is written only when the page has at least one font or image child.
            If _strRecursoFont <> Nothing Or _strRecursoImage <> Nothing Then
                Result &= "/Resources << "
                If _strRecursoFont <> Nothing Then
                    Result &= "/Font << " & _strRecursoFont & ">>" & nwLine
                End If
                If _strRecursoImage <> Nothing Then
                    Result &= "/XObject << " & _strRecursoImage & ">>" & nwLine
                End If
                Result &= ">>" & nwLine
            End If
            Result &= ">>" & nwLine

            Return Result
        End Function
        'definir la estructura del texto del control de pages de pdf
        Private Function bodyPages() As String
            Dim result As String
            Dim countPages As Integer = 0

            result = "<< "
            result &= "/Type /Pages" & nwLine

            ' /Count counts exactly the page children written into /Kids, so the two always agree.
            result &= "/Kids ["             'concentrar las pages en el header de pages
            If ChildrenLength > 0 Then
                For Each element As obj In Children
                    If element.objType = obj.tipo.page Then
                        countPages += 1 'revisar cuantas page posee el control de pages
                        result &= element.objIdentifier & " R" & nwLine
                    End If
                Next
            End If
            result &= "]" & nwLine
            result &= "/Count " & countPages & nwLine 'indicar al numero de paginas que tiene el control
            result &= ">>" & nwLine

            Return result
        End Function
        'cstear al documento a una cadena en el que este listo para almacenarlo en el archivo directamente
        Public Function castToString() As String
            Dim result As String = Nothing

            result = objIdentifier & " obj" & nwLine
            ' Only catalog, pages, page and font objects produce a dictionary here. Content and
            ' image objects are written as streams through StreamToFile.
            Select Case objType         'definir la bode del objeto con base a lo requerido por el usuario
                Case obj.tipo.catalog
                    result &= bodyCatalog()
                Case obj.tipo.pages
                    result &= bodyPages()
                Case obj.tipo.page
                    result &= bodyPage()
                Case obj.tipo.font
                    result &= bodyFont()
            End Select
            result &= "endobj"

            Return result
        End Function
        'retornar un children
        Default Public ReadOnly Property Child(ByVal Indice As Integer) As obj
            Get
                Dim extracted As obj
                Try
                    ' A missing child or an index out of range gives Nothing rather than an
                    ' exception.
                    extracted = _content.objChild(Indice)
                Catch ex As Exception
                    extracted = Nothing
                End Try
                Return extracted
            End Get
        End Property
        Public ReadOnly Property Children() As obj()
            Get
                Return _content.objChild
            End Get
        End Property
        Public ReadOnly Property ChildrenLength() As Integer
            Get
                Dim lenght As Integer
                Try
                    ' Returns -1, not 0, when the child array has never been created. Callers test
                    ' for > 0 or rely on this -1.
                    lenght = _content.objChild.Length
                Catch ex As Exception
                    lenght = -1
                End Try
                Return lenght
            End Get
        End Property
        'concentrar la salida de la información que contiene la imangen sobre el pdf
        Public ReadOnly Property Image() As pdfImagen
            Get
                Select Case objType
                    Case obj.tipo.contentImage
                        Return _content.objContentImage.Imagen
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property
        'enlazar un objeto font con el object de content como usable
        Public Sub LinkFont(ByRef usingFont As obj)
            ' Only a page accepts a font. ChildrenLength is -1 for a page with no children, so the
            ' index ends at -1 and nothing is linked. With n children it becomes n, the slot for
            ' appending. In AddText the text container was already created with this page as
            ' parent, so the page has a child by then.
            Dim _indexlastchildFont As Integer = ChildrenLength - 1
            Dim _indexChild As obj

            'revisar si el ojbeto al que se requiere enlazar la fuente corresponde a un object de content
            If _content.objType = obj.tipo.page AndAlso usingFont.objType = obj.tipo.font Then
                'revisar si los hijos de la página corresponde a una fuente
                _indexlastchildFont += 1
                If _indexlastchildFont > 0 Then
                    For Each _indexChild In _content.objChild
                        ' Fonts are matched by Name, which is unique per object number. Setting
                        ' the index to -1 blocks the append below, so one font never appears twice
                        ' under the same page.
                        If _indexChild.objType = tipo.font Then
                            'UPS...! se va a evaluar que la pila de los resources ya incluyen la fuente requerida
                            If _indexChild.Name = usingFont.Name Then
                                'ENCONTRE AL FANTASMA QUE YA SE TIENE INCLUIDO EN LA PÁGINA....¡!
                                _indexlastchildFont = -1
                            End If
                        End If
                    Next
                End If
                If _indexlastchildFont > -1 Then
                    ReDim Preserve _content.objChild(_indexlastchildFont)
                    _content.objChild(_indexlastchildFont) = usingFont
                End If
            End If
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return _content.objName
            End Get
        End Property
        Public ReadOnly Property objContentType() As pdfContent.tipo
            Get
                ' Valid only for content objects. For any other type objContent is Nothing and
                ' reading this fails.
                Return _content.objContent.IsType
            End Get
        End Property
        Public ReadOnly Property objFont() As Properties.TextFont
            Get
                Return _content.objFont
            End Get
        End Property
        Public ReadOnly Property objIdentifier() As String
            Get
                Return _content.objNumber & " " & _genNumber
            End Get
        End Property
        Public ReadOnly Property objPage() As pdfPage
            Get
                Return _content.objPage
            End Get
        End Property
        Public ReadOnly Property objNumber() As Integer
            Get
                Return _content.objNumber
            End Get
        End Property
        Public ReadOnly Property objType() As tipo
            Get
                Return _content.objType
            End Get
        End Property
        Public ReadOnly Property Parent() As obj
            Get
                Return _content.objParent
            End Get
        End Property
        Public ReadOnly Property Panel() As pdfPanel
            Get
                Return _content.objPanel
            End Get
        End Property
        Public Property reUseMe() As Boolean
            Get
                Return _content.reuse
            End Get
            Set(ByVal value As Boolean)
                _content.reuse = value
            End Set
        End Property
        'desglosar children
        Public Sub SetChildre(ByRef value As obj)
            Dim actLength As Integer = ChildrenLength 'obtener el tamaño actual del árbol de objetos que estan anidados al objeto
            If Not value Is Nothing Then
                If value.Parent Is Me Then
                    'generar el un nuevo espacio vacio en el arreglo de la clase
                    actLength += 1
                    If actLength = 0 Then
                        ReDim _content.objChild(0)
                    Else
                        actLength -= 1
                        ReDim Preserve _content.objChild(actLength)
                    End If
                    'pegar la información de la clase en el campo vacío que se acabo de crear
                    _content.objChild(actLength) = value
                End If
            End If
        End Sub
        'establer el objeto que contendrá el padre de un  conjunto
        Public Sub SetFont(ByVal withFont As Properties.TextFont)
            ' The font can be set once, and only on a font object whose font is still Null.
            If _content.objType = obj.tipo.font AndAlso _content.objFont = Properties.TextFont.Null Then
                _content.objFont = withFont
            End If
        End Sub
        'tomar de una imagen los bytes a cargar en el contenedor de imagenes
        Public Sub SetImage(ByVal imagen As Bitmap)
            If _content.objType = obj.tipo.contentImage AndAlso Not _content.objContentImage Is Nothing Then
                _content.objContentImage.AddImage(imagen)
            End If
        End Sub
        'especificar el enlace que se tiene para colocar el archivo de salida en uno que se tiene en disco
        Public Function StreamToFile(ByRef ioFile As FileStream) As Integer
            ' Returns the bytes written. Catalog, pages, page and font objects write nothing here
            ' and return 0.
            If UseStream Then
                If _content.objType = obj.tipo.content Then
                    Return _content.objContent.castToFile(ioFile)
                Else
                    Return _content.objContentImage.castToFile(ioFile)
                End If
            Else
                Return 0
            End If
        End Function
        'indicar si el objeto se basa en el uso de stream (varios metodos que por ahora solo la usan como un extra que no se indica)
        Public ReadOnly Property UseStream() As Boolean
            Get
                Return _content.objType = obj.tipo.content Or _content.objType = obj.tipo.contentImage
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Payload of a content object: a text list, a single placed image, or line drawings. The kind
    ''' is chosen once by tipo and never changes.
    ''' </summary>
    Public Class pdfContent
        Public Enum tipo
            texto = 0
            imagen = 1
            dibujo = 2
        End Enum
        Private textos() As pdfText 'indica objeto de texto disponible para setear la ubicación actual de texto
        Private _objImage As obj    'indica al objeto de imagen que se pasara al objeto
        Private _imagePos(,) As Integer 'indica la posición dentro del cuadrado delimitador en que se colocara a la imagen agregada
        Private _containerObject As obj 'indica al objeto de contenido donde se alojara a la actual clase
        Private _parent As obj          'relaciona al objeto que es padre de la clase que se esta tratando
        Private _tipo As tipo           'indica el tipo de contenido que se va a agregar dentro de la lista de objetos licitos

        Private _draw() As dibujo       'indica al conjunto de objetos de dibujo que se van incluir en la lista

        Public Sub New(ByRef containerObject As obj, ByRef hasParent As obj, ByVal setTipo As tipo)
            _containerObject = containerObject
            _parent = hasParent
            _tipo = setTipo
            Select Case setTipo
                Case tipo.texto
                    _objImage = Nothing
                    _imagePos = Nothing
                    _draw = Nothing
                Case tipo.imagen
                    textos = Nothing
                    _draw = Nothing
                Case tipo.dibujo
                    _objImage = Nothing
                    _imagePos = Nothing
                    textos = Nothing
            End Select
        End Sub
        'agregar un texto que se debe agregar a la lista
        Public Sub AddImage(ByRef imageObject As obj, ByVal posX As Integer, ByVal posY As Integer, Optional ByVal sizeHeight As Integer = -1, Optional ByVal sizeWidth As Integer = -1)
            ' A container holds a single image. Once _objImage is set, further calls are ignored,
            ' and anything that is not an image object is rejected.
            If IsType = tipo.imagen AndAlso _objImage Is Nothing AndAlso imageObject.objType = obj.tipo.contentImage Then
                _objImage = imageObject
                ' Translation is pushed before scaling, so castToFileImage writes the translate cm
                ' first and the scale cm second. The scale then applies only to the image's unit
                ' square, and its lower-left corner lands on (posX, posY) at sizeWidth ×
                ' sizeHeight. In the other order the offsets would be scaled too.
                SetTranslateion(posX, posY)
                With _objImage.Image
                    ' Sizes below 1, including the -1 default, fall back to the image's pixel
                    ' width and height. An unsized image is therefore drawn at one unit per pixel.
                    If sizeHeight < 1 Then
                        sizeHeight = .Height
                    End If
                    If sizeWidth < 1 Then
                        sizeWidth = .Width
                    End If
                    SetScaling(sizeWidth, sizeHeight)
                End With
            End If
        End Sub
        'procesar un grupo de lineas para poder ser visualizados dentro de un objeto
        Public Sub AddLine(ByVal posIni_X As Integer, ByVal posIni_Y As Integer, ByVal posFin_X As Integer, ByVal posFin_Y As Integer)
            ' Ignored unless this is a drawing container. Each call appends one segment in page
            ' coordinates, and the segments are written in the order added.
            If IsType = tipo.dibujo Then
                Dim _lengthDraw As Integer
                Try
                    If Not _draw Is Nothing Then
                        _lengthDraw = _draw.Length
                    Else
                        _lengthDraw = 0
                    End If
                Catch ex As Exception
                    _lengthDraw = 0
                End Try
                If _lengthDraw > -1 Then
                    'agregar un nuevo campo virtual dentro del objeto de dibujo
                    If _lengthDraw = 0 Then
                        ReDim _draw(_lengthDraw)
                    Else
                        ReDim Preserve _draw(_lengthDraw)
                    End If
                    _draw(_lengthDraw) = New dibujo(posIni_X, posIni_Y, posFin_X, posFin_Y)
                End If
            End If
        End Sub
        'agregar un texto que se debe agregar a la lista
        Public Sub AddText(ByVal texto As String, ByVal objFont As obj, ByVal fontSize As Integer, ByVal lineHeight As Integer, ByVal positionX As Integer, ByVal positionY As Integer, ByRef IniPos(,) As Integer, Optional ByVal posicionTexto As pdfText.tipoPosicion = pdfText.tipoPosicion.EnLinea)
            If IsType = tipo.texto Then
                Dim _lengthTexto As Integer
                'revisar que al longitud actual del campo de textos es valida
                Try
                    If Not textos Is Nothing Then
                        _lengthTexto = textos.Length
                    Else
                        _lengthTexto = 0
                    End If
                Catch ex As Exception
                    _lengthTexto = 0
                End Try
                If _lengthTexto > -1 Then
                    'agregar un nuevo campo virtual dentro del objeto de texto
                    If _lengthTexto = 0 Then
                        ReDim textos(_lengthTexto)
                        'preparar al texto para establecer las posiciones iniciales para el contenedor
                        If Not posicionTexto = pdfText.tipoPosicion.Independiente Then
                            If posicionTexto = pdfText.tipoPosicion.EnLinea Then
                                positionX += IniPos(1, 0)
                            Else
                                positionX += IniPos(0, 0)
                            End If
                            positionY = IniPos(1, 1) - positionY
                            IniPos(1, 0) = positionX
                            IniPos(1, 1) = positionY
                        End If
                    Else
                        ReDim Preserve textos(_lengthTexto)
                        'actualizar las coordenadas tomando como base al renglon actual de texto
                        If Not posicionTexto = pdfText.tipoPosicion.Independiente Then
                            positionX += IniPos(0, 0) - IniPos(1, 0)
                            IniPos(1, 0) += positionX
                            IniPos(1, 1) -= positionY
                        End If
                    End If
                    ' startPosition is true only for the first text in the container. It makes
                    ' pdfText reset the text matrix before its Td.
                    textos(_lengthTexto) = New pdfText(texto, objFont, fontSize, lineHeight, positionX, positionY, posicionTexto, _lengthTexto = 0)
                End If
            End If
        End Sub
        'convertir la información de la clase en una salida de bytes
        Public Function castToFile(ByRef ioFile As FileStream) As Integer
            ' Any other tipo writes nothing and returns 0.
            Select Case IsType
                Case pdfContent.tipo.texto
                    Return castToFileText(ioFile)
                Case pdfContent.tipo.imagen
                    Return castToFileImage(ioFile)
                Case pdfContent.tipo.dibujo
                    Return castToFileDraw(ioFile)
                Case Else
                    Return 0
            End Select
        End Function
        'convertir la información de tipo line en bytes
        Private Function castToFileDraw(ByRef ioFile As FileStream) As Integer
            Dim result As String = Nothing
            Dim mainStream As New pdfStreamer
            Dim drawStream As New pdfStreamer
            If Not _draw Is Nothing Then
                For Each _indeDraw As dibujo In _draw
                    drawStream.WriteToStream(_indeDraw.castToString)
                Next
            End If
            With _containerObject
                result &= .objIdentifier() & " obj" & nwLine
                If .UseStream Then
                    ' The line commands were buffered in drawStream first because /Length has to
                    ' appear in the dictionary before the stream data.
                    result &= "<< /Length " & CStr(drawStream.ByteLength - 1) & " >>" & nwLine
                End If
                result &= "stream" & nwLine
                mainStream.WriteToStream(result)        'agregar al límite del objeto recereado
                'escribir la información de los commandos que se iran aecucatando 
                mainStream.Write(drawStream.Bytes)
                result = "endstream" & nwLine
                result &= "endobj" & nwLine & nwLine
                mainStream.WriteToStream(result)
            End With
            Return mainStream.subCopyTo(ioFile)
        End Function
        'convertir la información de tipo imagen en bytes
        Private Function castToFileImage(ByRef ioFile As FileStream) As Integer
            Dim result As String = Nothing
            Dim mainstream As New pdfStreamer
            Dim imagemapStream As New pdfStreamer
            With imagemapStream
                ' q and Q save and restore the graphics state. The cm matrices that place this
                ' image therefore do not carry into later content streams.
                .WriteToStream("q" & nwLine)
                For _indePos As Integer = 0 To ImagePropertiesCount() - 1
                    For _indaxis As Integer = 0 To 5
                        .WriteToStream(_imagePos(_indaxis, _indePos).ToString & " ")
                    Next
                    .WriteToStream("cm" & nwLine)
                Next
                .WriteToStream("/" & _objImage.Name() & " Do" & nwLine)
                .WriteToStream("Q" & nwLine)
                With _containerObject
                    result &= .objIdentifier() & " obj" & nwLine
                    If .UseStream Then
                        result = result & "<< /Length " & CStr(imagemapStream.ByteLength - 1) & " >>" & nwLine
                    End If
                    result &= "stream" & nwLine
                    mainstream.WriteToStream(result)        'agregar al límite del objeto recereado
                    'escribir los datos del area de content dentro del archivo
                    mainstream.Write(imagemapStream.Bytes)
                    result = "endstream" & nwLine
                    result &= "endobj" & nwLine & nwLine
                    mainstream.WriteToStream(result)
                End With
            End With
            Return mainstream.subCopyTo(ioFile)
        End Function
        'convertir la información de tipo texto en bytes
        Private Function castToFileText(ByRef ioFile As FileStream) As Integer
            Dim result As String = Nothing
            Dim mainStream As New pdfStreamer
            Dim textStream As New pdfStreamer

            ' The text body is built in its own buffer so its byte length is known before the
            ' dictionary with /Length is written. All texts of the container share one BT ... ET
            ' block.
            textStream.WriteToStream("BT" & nwLine) 'delimitar a los conntent de texto
            'escribir la lista de textos relacionadas con el objeto
            If Not textos Is Nothing Then
                For Each _indexText As pdfText In textos
                    textStream.WriteToStream(_indexText.castToString)
                Next
            End If
            textStream.WriteToStream("ET" & nwLine) 'delimitar a los conntent de texto

            'generar la definicón de la structura que se va a colocar dentro del container de objetos
            With _containerObject
                result &= .objIdentifier() & " obj" & nwLine
                If .UseStream Then
                    result &= "<< /Length " & CStr(textStream.ByteLength - 1) & " >>" & nwLine
                End If
                result &= "stream" & nwLine
                mainStream.WriteToStream(result)        'agregar al límite del objeto recereado
                'escribir los datos del area de content dentro del archivo
                mainStream.Write(textStream.Bytes)
                result = "endstream" & nwLine
                result &= "endobj" & nwLine & nwLine
                mainStream.WriteToStream(result)
            End With
            Return mainStream.subCopyTo(ioFile)
        End Function
        Public ReadOnly Property IsType() As tipo
            Get
                Return _tipo
            End Get
        End Property
        'incluir el control de translacion que involucra a la imagen
        Public Sub SetTranslateion(ByVal X As Integer, ByVal Y As Integer)
            If IsType = tipo.imagen Then
                ' Each transform is one column of _imagePos holding a b c d e f, written as "a b c
                ' d e f cm". The list grows in the second dimension because ReDim Preserve can
                ' only resize the last dimension of an array.
                Dim _lengthTranslate As Integer = ImagePropertiesCount()
                If _lengthTranslate = 0 Then
                    ReDim _imagePos(5, _lengthTranslate)
                Else
                    ReDim Preserve _imagePos(5, _lengthTranslate)
                End If
                _imagePos(0, _lengthTranslate) = 1
                _imagePos(1, _lengthTranslate) = 0
                _imagePos(2, _lengthTranslate) = 0
                _imagePos(3, _lengthTranslate) = 1
                _imagePos(4, _lengthTranslate) = X
                _imagePos(5, _lengthTranslate) = Y
            End If
        End Sub
        'incluir el control de escalacion que involucra a la imagen
        Public Sub SetScaling(ByVal ScalX As Integer, ByVal ScalY As Integer)
            If IsType() = tipo.imagen Then
                Dim _lengthScaling As Integer = ImagePropertiesCount()
                If _lengthScaling = 0 Then
                    ReDim _imagePos(5, _lengthScaling)
                Else
                    ReDim Preserve _imagePos(5, _lengthScaling)
                End If
                _imagePos(0, _lengthScaling) = ScalX
                _imagePos(1, _lengthScaling) = 0
                _imagePos(2, _lengthScaling) = 0
                _imagePos(3, _lengthScaling) = ScalY
                _imagePos(4, _lengthScaling) = 0
                _imagePos(5, _lengthScaling) = 0
            End If
        End Sub
        'incluir el control de rotacion que involucra a la imagen
        Public Sub SetRotation(ByVal cosTeta As Integer, ByVal senTeta As Integer)
            ' cos and sin are Integers, so only -1, 0 and 1 are meaningful and only quarter turns
            ' can be expressed. Example: 0 and 1 give "0 1 -1 0 0 0 cm", a 90° turn.
            If IsType() = tipo.imagen Then
                Dim _lengthRotation As Integer = ImagePropertiesCount()
                If _lengthRotation = 0 Then
                    ReDim _imagePos(5, _lengthRotation)
                Else
                    ReDim Preserve _imagePos(5, _lengthRotation)
                End If
                _imagePos(0, _lengthRotation) = cosTeta
                _imagePos(1, _lengthRotation) = senTeta
                _imagePos(2, _lengthRotation) = 0 - senTeta
                _imagePos(3, _lengthRotation) = cosTeta
                _imagePos(4, _lengthRotation) = 0
                _imagePos(5, _lengthRotation) = 0
            End If
        End Sub
        'retorna el numero de propiedades que tiene la imagen que se va a incluir en el cont3ent que se esta controlando
        Private ReadOnly Property ImagePropertiesCount() As Integer
            Get
                Dim Result As Integer 'asignar al té4rmino de la asignación el valor deseado
                Try
                    ' UBound throws on a Nothing array, which is reported as zero transforms.
                    Result = UBound(_imagePos, 2) + 1
                Catch ex As Exception
                    Result = 0
                End Try
                Return Result
            End Get
        End Property

        'clase que almacena la información de un conjunto de instrucciones que se tienen para el manejo de lineas dentro del PDf
        Public Class dibujo
            Private _pIniX As Integer
            Private _pIniY As Integer
            Private _pFinX As Integer
            Private _pFinY As Integer

            Public Sub New(ByVal posIni_X As Integer, ByVal posIni_Y As Integer, ByVal posFin_X As Integer, ByVal posFin_Y As Integer)
                _pIniX = posIni_X
                _pIniY = posIni_Y
                _pFinX = posFin_X
                _pFinY = posFin_Y
            End Sub
            ''' <summary>
            ''' Each segment is its own path: move to the start, line to the end, set a 0.5 line
            ''' width, stroke.
            ''' </summary>
            Public Function castToString() As String
                Dim result As String = Nothing

                'agregar el punto inicial por el que se va a jalar al objeto de draw
                result = _pIniX & " " & _pIniY & " m" & nwLine
                'indicar las coordenadas por las que se tiene qye jalar al objeto de draw
                result &= _pFinX & " " & _pFinY & " l" & nwLine
                'agregar el ancho de la linea que se va a crear
                result &= "0.5 w" & nwLine
                'colocar la salida para crear al lazo
                result &= "S" & nwLine

                Return result
            End Function
        End Class
    End Class
    Public Class pdfContentImage
        Private _imagen As pdfImagen
        Private _containerObject As obj
        Private _parent As obj

        Public Sub New(ByRef containerObject As obj, ByRef hasParent As obj)
            _containerObject = containerObject
            _parent = hasParent
        End Sub
        'agregar una imagen a la propiedad
        Public Sub AddImage(ByRef imagen As Bitmap)
            _imagen = New pdfImagen(imagen)
        End Sub
        'convertir la información de la clase hacia al archivo de salida
        Public Function castToFile(ByRef ioFile As FileStream) As Integer
            Dim result As String = Nothing
            Dim mainStream As New pdfStreamer

            With _containerObject
                result &= .objIdentifier() & " obj" & nwLine
                result &= "<< /Type /XObject" & nwLine
                result &= "/Subtype /Image" & nwLine
                result &= "/Width " & _imagen.Width & nwLine
                result &= "/Height " & _imagen.Height & nwLine
                result &= "/ColorSpace /DeviceRGB" & nwLine
                result &= "/BitsPerComponent 8" & nwLine
                ' /Length is the byte count of the JPEG held in pdfImagen, the same bytes written
                ' below, and DCTDecode matches that JPEG encoding. /Width and /Height are pixel
                ' counts, not the point size used for placement. The dictionary always declares
                ' DeviceRGB at 8 bits.
                result &= "/Length " & _imagen.Length & nwLine
                result &= "/Filter /DCTDecode" & nwLine
                result &= ">>" & nwLine
                result &= "stream" & nwLine
                mainStream.WriteToStream(result)        'agregar al límite del objeto recereado
                'escribir los datos del area de content dentro del archivo
                mainStream.Write(_imagen.Bytes)
                ' The newline before endstream falls outside the counted /Length, and PDF accepts
                ' an end-of-line marker in that position.
                result = nwLine & "endstream" & nwLine
                result &= "endobj" & nwLine & nwLine
                mainStream.WriteToStream(result)
            End With

            Return mainStream.subCopyTo(ioFile)
        End Function
        Public ReadOnly Property Imagen() As pdfImagen
            Get
                Return _imagen
            End Get
        End Property

    End Class
    'adicionar la información de page que se esta manejando
    Public Class pdfPage
        Private objPageSize As Properties.PageSize = Properties.PageSize.Null 'indicar el tamaño de la hoja que esta en control
        Private _parent As obj 'indica al objeto padre de la clase
        Private _headerUpper As Integer                 'indica hasta donde se puede utilizar el panel con base al header
        ''' <summary>
        ''' Backs FooterDownerLimit.
        ''' </summary>
        Private _footerUpper As Integer                 'indica hasta donde se puede utilizar el panel con base al footer

        'asignar al objeto padre
        Public Sub New(ByRef parent As obj)
            _parent = parent
        End Sub
        'enalzar propiedades
        Public Property FooterDownerLimit() As Integer
            Get
                Return _footerUpper
            End Get
            Set(ByVal value As Integer)
                _footerUpper = value
            End Set
        End Property
        Public Sub FooterDownerlimit_cm(ByVal limit As Single)
            FooterDownerLimit = centimetersToUnits(limit)
        End Sub
        Public Property HeaderUpperLimit() As Integer
            Get
                Return _headerUpper
            End Get
            Set(ByVal value As Integer)
                _headerUpper = value
            End Set
        End Property
        Public Sub HeaderUpperLimit_cm(ByVal limit As Single)
            HeaderUpperLimit = centimetersToUnits(limit)
        End Sub
        'permitir el enlazamiento de información
        Public Property [PageSize](Optional ByVal m_izq As Single = 3, Optional ByVal m_der As Single = 3, Optional ByVal m_sup As Single = 2, Optional ByVal m_inf As Single = 2) As Properties.PageSize
            Get
                Return objPageSize
            End Get
            Set(ByVal value As Properties.PageSize)
                ' Only the first assignment takes effect, so panel size and margins are set once
                ' per page. The size is stored before PageHeight and pageWidth are read, because
                ' both derive from it. Margins default to 3, 3, 2 and 2 cm for left, right, top
                ' and bottom.
                If objPageSize = Properties.PageSize.Null Then
                    objPageSize = value     'definir el tamaño de la hoja que va a generar la losa
                    With _parent.Panel      'definir los limites del panel sobre la base generada
                        .sizeHeight = PageHeight
                        .sizeWidth = pageWidth
                        .SetMargen_cm(m_izq, m_der, m_sup, m_inf)
                        ' The cursor returns to the top-left of the new size.
                        .ResetPos()
                    End With
                End If
            End Set
        End Property
        'establecer las coordenadas de la hoja
        Public ReadOnly Property PageHeight() As Integer
            Get
                Dim result As Integer = 0
                Dim _page As String = pageSizeRectangel(objPageSize)
                Dim _dimensiones() As String

                ' The size string is split on spaces and must give exactly four parts. Height is
                ' the fourth part and width the third. An empty string, another part count or a
                ' non-integer gives 0.
                If _page <> Nothing Then
                    _dimensiones = Split(_page)
                    If _dimensiones.Length = 4 Then
                        Try
                            result = CInt(_dimensiones(3))
                        Catch ex As Exception
                            result = 0
                        End Try
                    End If
                End If

                Return result
            End Get
        End Property
        Public ReadOnly Property pageWidth() As Integer
            Get
                Dim result As Integer = 0
                Dim _page As String = pageSizeRectangel(objPageSize)
                Dim _dimensiones() As String

                If _page <> Nothing Then
                    _dimensiones = Split(_page)
                    If _dimensiones.Length = 4 Then
                        Try
                            result = CInt(_dimensiones(2))
                        Catch ex As Exception
                            result = 0
                        End Try
                    End If
                End If

                Return result
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Page area and margins in PDF units, with y measured up from the bottom.
    ''' </summary>
    Public Class pdfPanel
        Private _parent As obj          'indica al objeto de pdf que se esta manejando para colocar el panel
        Private _posX As Integer        'indica la posicion horizontal en que se tiene posicionado el texto dentro del panel
        Private _posY As Integer        'indica la posición vertical en que se tiene posicionado el texto dentro del panel
        Private _margLeft As Integer    'sangria del panel
        Private _margRight As Integer   'limite tissular derecho del panel
        Private _margUp As Integer      'limite tissular superior del panel
        Private _margDown As Integer    'limite tissular inferior del panel
        Private _sizeHeight As Integer  'tamaño de la altura del papel que se esta manejando
        Private _sizeWidth As Integer   'tamaño de la anchura del papel que se esta manejando

        'asignar al situar en que se tiene que asignar el campo virtual para agregar notación en el pdf
        Public Sub New(ByRef parentPanel As obj, ByVal Height As Integer, ByVal Width As Integer)
            _parent = parentPanel
            _sizeHeight = Height
            _sizeWidth = Width
            ResetPos()
        End Sub
        'enlazar las propiedades de margines de acuerdo a lo colocado por el objeto
        Public ReadOnly Property margen_left() As Integer
            Get
                Return _margLeft
            End Get
        End Property
        Public ReadOnly Property margen_Right() As Integer
            Get
                Return _margRight
            End Get
        End Property
        Public ReadOnly Property margen_Up() As Integer
            Get
                Return _margUp
            End Get
        End Property
        Public ReadOnly Property margen_Down() As Integer
            Get
                Return _margDown
            End Get
        End Property
        Public Property PosX() As Integer
            Get
                Return _posX
            End Get
            Set(ByVal value As Integer)
                _posX = value
            End Set
        End Property
        Public Property PosY() As Integer
            Get
                Return _posY
            End Get
            Set(ByVal value As Integer)
                _posY = value
            End Set
        End Property
        'resetear las coordenadas de panel para iniciar a manejarlo desde la parte superior izquierda del panel
        Public Sub ResetPos()
            ' Start at the top-left. y is set to the full height because PDF y grows upward.
            _posX = 0
            _posY = _sizeHeight
        End Sub
        Public Sub ResetPos(ByVal InX As Boolean)
            If InX Then
                _posX = 0
            Else
                _posY = _sizeHeight
            End If
        End Sub
        'definir el margen del panel
        Public Sub SetMargen(ByVal Left As Integer, ByVal Right As Integer, ByVal Up As Integer, ByVal Down As Integer)
            _margLeft = Left
            _margRight = Right
            _margUp = Up
            _margDown = Down
        End Sub
        Public Sub SetMargen_cm(ByVal Left As Single, ByVal Right As Single, ByVal Up As Single, ByVal Down As Single)
            SetMargen(centimetersToUnits(Left), centimetersToUnits(Right), centimetersToUnits(Up), centimetersToUnits(Down))
        End Sub
        'setear el tamaño del panel principal
        Public Property sizeHeight() As Integer
            Get
                Return _sizeHeight
            End Get
            Set(ByVal value As Integer)
                _sizeHeight = value
            End Set
        End Property
        Public Property sizeWidth() As Integer
            Get
                Return _sizeWidth
            End Get
            Set(ByVal value As Integer)
                _sizeWidth = value
            End Set
        End Property
        'indicar las propiedades del panel para el sitio donde se tiene que subir texto
        Public ReadOnly Property boundaryHeight() As Integer
            Get
                ' Usable area inside the margins. Example: a width of 612 with left and right
                ' margins of 85 gives 442.
                Return sizeHeight - margen_Up - margen_Down
            End Get
        End Property
        Public ReadOnly Property boundaryWidth() As Integer
            Get
                Return sizeWidth - margen_left - margen_Right
            End Get
        End Property
    End Class
    'indicar propiedades de control del flujo de salida para el manejo de memoria de datos para el flujo de salida
    Public Class pdfStreamer
        ''' <summary>
        ''' Buffers one object in memory so the length of its stream is known before anything
        ''' reaches the file. subCopyTo then copies the whole buffer at once.
        ''' </summary>
        Private _memStrem As New MemoryStream

        'obtener un arreglo de bytes equivalente al objeto que se tiene
        Public ReadOnly Property Bytes() As Byte()
            Get
                Return _memStrem.ToArray
            End Get
        End Property
        'obtener el total de bytes que se tienen en el arreglo
        Public ReadOnly Property ByteLength() As Long
            Get
                Return _memStrem.Length
            End Get
        End Property
        'copiar el subtotal de la memoria hacia al dispositivo de escritura que se esta manejando
        Public Function subCopyTo(ByRef ioFile As FileStream) As Integer
            ' Returns the number of bytes in the buffer after copying it, or 0 when writing to the
            ' file throws.
            Try
                _memStrem.WriteTo(ioFile)
                Return CInt(_memStrem.Length)
            Catch ex As Exception
                Return 0
            End Try
        End Function
        'convertir el contenido de texto a un fsistema de bytes registrado en la memoria
        Public Sub WriteToStream(ByRef Texto As String)

            ' Text is written as UTF-8, so a non-ASCII character takes more than one byte. Stream
            ' lengths therefore come from ByteLength, never from string lengths. GetBytes adds no
            ' byte order mark.
            Dim unicode As New System.Text.UTF8Encoding
            Dim _bytes() As Byte
            Dim _bytesBuffer As Integer

            ' Any failure, such as a Nothing string, writes nothing and is swallowed without
            ' reaching the caller.
            Try
                'codificar un bloque de texto para almacenarse dentro del archivo
                _bytes = unicode.GetBytes(Texto)
                _bytesBuffer = _bytes.Length
                _memStrem.Write(_bytes, 0, _bytesBuffer)
            Catch ex As Exception
                _bytesBuffer = 0
            End Try
        End Sub
        'convertir un arreglo de datos a disposición de escritura para colocarlo directamente como un bloque en el archivo principal de escritura
        Public Sub Write(ByRef dataByte() As Byte)
            Try
                _memStrem.Write(dataByte, 0, dataByte.Length)
            Catch ex As Exception

            End Try
        End Sub
    End Class
    'indica la clase de objeto de imagen que se genera sobre al objeto a agregar
    Public Class pdfImagen
        Private _height As Integer                   'indica el alto en pixeles que tiene la imagen
        Private _width As Integer                   'indica el ancho en pixeles de la imagen
        Private _verticalresolution As Single       'indica el número de pixeles que se encuentran disponibles por pulgada del dispositivo
        Private _horizontalresolution As Single     'indica el número de pixeles que se encuentran disponibles por pulgada del dispositivo
        Private _holder As MemoryStream             'contiene la info

        'obtener las propiedades de la imagen que se desea colocar dentro del container
        Public Sub New(ByRef imagen As Bitmap)
            With imagen
                _height = .Height
                _width = .Width
                _verticalresolution = .VerticalResolution
                _horizontalresolution = .HorizontalResolution
                _holder = New MemoryStream 'generar el campo de la memoria de la imagen
                ' The bitmap is encoded as JPEG once, here. Later changes to the Bitmap do not
                ' reach the PDF, and Bytes and Length always describe these encoded bytes.
                .Save(_holder, Imaging.ImageFormat.Jpeg)
            End With
        End Sub
        'convertir el campo de imagen a un archivo dentro del sistema de archivos
        Public Function Bytes() As Byte()
            Return _holder.ToArray
        End Function
        'escribir la información de la imagen sobre el objeto de iotilizando como intermediario para la clase
        Public Function castToFile(ByRef ioFile As FileStream) As Integer
            _holder.WriteTo(ioFile)
            Return CInt(Length)
        End Function
        'altura de la foto
        Public ReadOnly Property Height() As Integer
            Get
                Return _height
            End Get
        End Property
        'alto de la foto en puntos
        Public ReadOnly Property HeightPnt() As Integer
            Get
                ' Pixels to points at 72 per inch. Example: 1200 px at 300 dpi gives 288.
                Return CInt(Height * 72 / VerticalResolution)
            End Get
        End Property
        'resolucion horizontal de la imagen
        Public ReadOnly Property HorizontalResolution() As Single
            Get
                Return _horizontalresolution
            End Get
        End Property
        'tamaño del contnt que se genera
        Public ReadOnly Property Length() As Long
            Get
                Return _holder.Length()
            End Get
        End Property
        'resolucion vertical de la imagen
        Public ReadOnly Property VerticalResolution() As Single
            Get
                Return _verticalresolution
            End Get
        End Property
        'ancho de la imagen
        Public ReadOnly Property Width() As Integer
            Get
                Return _width
            End Get
        End Property
        Public ReadOnly Property WidthPnt() As Integer
            Get
                Return CInt(Width * 72 / HorizontalResolution)
            End Get
        End Property
    End Class
    'colocar las propiedades especificas de las  propiedades de texto que se requieren para la cadena de texto
    Public Class pdfText
        ''' <summary>
        ''' One text-showing step inside a BT block: font selection, positioning, then Tj.
        ''' </summary>
        Private _objfont As obj                 'indica el objeto que contiene la fuente a utilizar
        Private _fontSize As Integer = 1        'indica las propiedades de fuente bajo las que se esta generando el texto dentro del pdf
        Private _posTexto As tipoPosicion = tipoPosicion.EnLinea 'indica que posición dentro del panel se tiene para colocar el texto
        Private _texto As String = Nothing      'contiene el texto a utilizar dentro del pdf
        Private _startPosition As Boolean = False 'indica si el texto dentro del pdf representa una posición inicial del buffer de texto
        Private _lineheight As Integer          'indica el alto del renglon que se esta generando cuando se trata de un texto no independiente
        Private _xpos As Integer = 0            'indica la posicion "X" dentro del pdf para el texto
        Private _ypos As Integer = 0            'indica la posicion "Y" dentro del pdf para el texto

        'indicar el tipo de posicion para realizar la conversión dentro del panel que esta asignado
        Public Enum tipoPosicion
            EnLinea = 0             'indica que se inserta en la parte actual de renglon
            EnNuevaLínea = 1        'indica que se representa como un renglon independiente a los anteriores y que atenderian a logica de bloque
            Independiente = 2       'indica que se tiene que colocar un punto solicitado por el usuario
        End Enum

        'asignar la información que se tiene para crear la instrucción de texto
        Public Sub New(ByVal texto As String, ByVal objfont As obj, ByVal fontSize As Integer, ByVal lineheight As Integer, ByVal xPos As Integer, ByVal yPos As Integer, Optional ByVal posicionTexto As tipoPosicion = tipoPosicion.EnLinea, Optional ByVal startPosition As Boolean = False)
            _texto = texto
            _objfont = objfont
            _fontSize = fontSize
            _posTexto = posicionTexto
            _startPosition = startPosition
            _lineheight = lineheight
            _xpos = xPos
            _ypos = yPos
        End Sub
        'convertir el objeto a una cadena que se integra en el archivo
        Public Function castToString() As String
            Dim result As String

            'colocar la fuente solicitada
            result = "/" & _objfont.Name & " " & _fontSize & " Tf" & nwLine
            'definir el movimiento de coordenadas dentro del texto para la colocación del separador
            Select Case _posTexto
                ' Independiente writes an absolute Tm, so its position does not depend on earlier
                ' texts in the same block.
                Case tipoPosicion.Independiente
                    result &= "1 0 0 1 " & _xpos & " " & _ypos & " Tm" & nwLine
                Case Else
                    ' For the first text, the matrix is reset to identity so the following Td
                    ' lands on the absolute point.
                    If _startPosition Then
                        result &= "1 0 0 1 0 0 Tm" & nwLine
                        result &= _xpos & " " & _ypos & " Td" & nwLine
                    Else
                        ' A new line sets the leading to the row height, and T* then moves the
                        ' line start down by it.
                        If _posTexto = tipoPosicion.EnNuevaLínea Then
                            ' Example: a line height of 14 writes "14 TL" then "T*", 14 units
                            ' lower.
                            result &= _lineheight & " TL" & nwLine
                            result &= "T*" & nwLine
                        End If
                        ' A zero shift is omitted. A non-first EnLinea text with x 0 gets no
                        ' positioning at all and continues right after the previous glyphs, since
                        ' Tj advances the text position.
                        If Not _xpos = 0 Then
                            result &= _xpos & " 0 Td" & nwLine
                        End If
                    End If
            End Select
            'colocar el texto solicitado dentro del instructivo
            If Not _texto = Nothing Then
                ' Nothing and an empty string both compare equal to Nothing here. Either one
                ' writes an empty Tj, while the positioning above is still emitted.
                result &= "(" & Properties.TextValidChar(_texto) & ") Tj" & nwLine
            Else
                result &= "() Tj" & nwLine
            End If 'texto del mensaje a colocar

            Return result
        End Function
    End Class
    'clase estandar que se tiene que presentar para el manejo de cualquier clase que pretenda crear dentro del archivo
    Public Class parrafo
        Private _aligne As Properties.ParagAligne = Properties.ParagAligne.Left     'indica el tipo de alineación que se requiere para el texto
        Private _interline As Properties.ParagInterline = Properties.ParagInterline.Sencillo    'indica el interlineado que se pretende lleve el archivo
        Private _interExcato As Integer = 0         'indica el espaciado que se pretende tenga el documento
        Private _sangriaIzq As Integer = 0          'indica la sangria izquierda que se tiene para el documento
        Private _espacioSup As Integer = 0          'indica el espaciado superior que se tiene para el parrafo
        Private _espacioInf As Integer = 0          'indica el espaciado inferior que se tiene para el parrafo

        'establecer la alineación querida para el texto colocado sobre el pdf
        Public Sub New()
        End Sub
        Public Sub New(ByVal conAlineacion As Properties.ParagAligne)
            Alineacion = conAlineacion
        End Sub
        Public Property Alineacion() As Properties.ParagAligne
            Get
                Return _aligne
            End Get
            Set(ByVal value As Properties.ParagAligne)
                _aligne = value
            End Set
        End Property
        'indicar el tipo de espaciado que se pide para la colocación de separación superior o inferior del texto
        Public Property Espaciado(Optional ByVal Superior As Boolean = True) As Integer
            Get
                If Superior Then
                    Return _espacioSup
                Else
                    Return _espacioInf
                End If
            End Get
            Set(ByVal value As Integer)
                ' Negative values are ignored and the previous spacing is kept.
                If value >= 0 Then
                    If Superior Then
                        _espacioSup = value
                    Else
                        _espacioInf = value
                    End If
                End If
            End Set
        End Property
        'asignar el valor del espaciado que se pide para el documento
        Public Property InterExacto() As Integer
            Get
                Return _interExcato
            End Get
            Set(ByVal value As Integer)
                ' Zero and negative values are ignored.
                If value > 0 Then
                    _interExcato = value
                End If
            End Set
        End Property
        'indicar le tipo de interlineado que se requiere para el texto colocado
        Public Property Interlineado(Optional ByVal conExacto As Integer = 1) As Properties.ParagInterline
            Get
                Return _interline
            End Get
            Set(ByVal value As Properties.ParagInterline)
                ' Setting the interline type also sets InterExacto from conExacto, which defaults
                ' to 1. An exact spacing set earlier is replaced unless it is passed again.
                _interline = value
                InterExacto = conExacto
            End Set
        End Property
        'indicar la sangria izquierda que se tiene para la línea de texto
        Public Property Sangria(Optional ByVal Derecha As Boolean = False) As Integer
            Get
                ' There is no right indent: it reads as 0 and writes are dropped.
                If Derecha Then
                    Return 0
                Else
                    Return _sangriaIzq
                End If
            End Get
            Set(ByVal value As Integer)
                If Derecha Then
                Else
                    _sangriaIzq = value
                End If
            End Set
        End Property
    End Class
    'definir las propiedades de fuente que se requieren para el texto del documento
    Public Class fuente
        Private _fuente As Properties.TextFont = Properties.TextFont.Helvetica  'indica la fuente que se mandara a utilizar en el documento
        Private _tamaño As Integer = 10                                         'indica el tamaño de la fuente en puntos que se esta utilizando para el texto

        'asignar segun lo indicado por la clase
        Public Sub New(ByVal confuente As Properties.TextFont, ByVal contamaño As Integer)
            Me.Fuente = confuente
            Me.tamaño = contamaño
        End Sub
        Public Property Fuente() As Properties.TextFont
            Get
                Return _fuente
            End Get
            Set(ByVal value As Properties.TextFont)
                ' Null is rejected, which keeps Helvetica or the previous font.
                If value <> Properties.TextFont.Null Then
                    _fuente = value
                End If
            End Set
        End Property
        Public Property tamaño() As Integer
            Get
                Return _tamaño
            End Get
            Set(ByVal value As Integer)
                ' Sizes below 1 are ignored, which keeps 10 or the previous size.
                If value >= 1 Then
                    _tamaño = value
                End If
            End Set
        End Property
    End Class
    'colocar la clase de creación de tablas dnetro de la clase 
    Public Class table
        ''' <summary>
        ''' A table keeps one flat list of cells. Each row and each column stores the indexes of its
        ''' cells in that list. A cell's width is its column's width and its height is its row's
        ''' height.
        ''' </summary>
        Private _rows As RenglonesHidden = Nothing          'indica el control de renglones que se esta manejando dentro de la tabla
        Private _columns As ColumnasHidden = Nothing        'indic ccon respect al control total de columnas que se han especificado para la tabla
        Private _cells As CeldasHidden = Nothing            'indica la aglutinacion de celdas disponibles para el usio de la tabla en el documento
        Private _parafo As parrafo                          'indica el parrafo de fuentes que se inlcuyen para la tabla

        'agregar un renglon y una colunma por alguna
        Public Sub New(ByVal parafo As parrafo, ByVal fuenteBase As fuente, ByVal parrafoBase As parrafo)
            ' All three collections must exist before AddColumn and AddRow, because those create
            ' cells and register them with the other axis. The first column is added while there
            ' are no rows, so it gets no cells. The first row then creates the single cell, which
            ' gives a 1 × 1 table.
            _columns = New ColumnasHidden(Me)       'generar el campo nuevo
            _rows = New RenglonesHidden(Me)         'generar el control de renglones
            _cells = New CeldasHidden(Me, fuenteBase, parrafoBase)        'generar el control de celdas
            _parafo = parafo
            Me.Columns.AddColumn()      'generar una columna
            Me.Rows.AddRow()            'generar un renglon
        End Sub

        'agregar culumnas a la retencion indicada
        Private Function AddedRow() As Integer()
            Dim result() As Integer = Nothing  'indica el resultado de la agregación de
            Dim _lastColumnIndex As Integer

            ' Called after the new row is appended, so Rows.Count is at least 1. Creates one cell
            ' per existing column in column order, registers each with its column, and returns the
            ' indexes for the row. Returns Nothing when there are no columns.
            If Not Rows Is Nothing AndAlso Not Columns Is Nothing Then
                If Rows.Count > 0 Then
                    _lastColumnIndex = Columns.Count
                    If _lastColumnIndex > 0 Then
                        _lastColumnIndex -= 1
                        ReDim result(_lastColumnIndex)
                        For i As Integer = 0 To _lastColumnIndex
                            result(i) = HiddedCeldas.AddCelda()
                            HidedColumns(i).setChildren(result(i))
                        Next
                    End If
                End If
            End If

            Return result
        End Function
        'agregar columnas a la retencion indicda
        Private Function AddedColumn() As Integer()
            Dim result() As Integer = Nothing  'indica la cantidad ultima de renglon ingresadoo
            Dim _lastRowIndex As Integer

            ' Mirror of AddedRow: one new cell per existing row, registered with that row and
            ' returned for the new column. Returns Nothing when there are no rows.
            If Not Columns Is Nothing AndAlso Not Rows Is Nothing Then
                If Columns.Count > 0 Then
                    _lastRowIndex = Rows.Count
                    If _lastRowIndex > 0 Then
                        _lastRowIndex -= 1
                        ReDim result(_lastRowIndex)
                        For i As Integer = 0 To _lastRowIndex
                            result(i) = HiddedCeldas.AddCelda()
                            HidedRows(i).setChildren(result(i))
                        Next
                    End If
                End If
            End If

            Return result
        End Function
        'indicar el control de celdas visible
        Public ReadOnly Property Cells() As Celdas
            Get
                If Not HiddedCeldas Is Nothing Then
                    Return HiddedCeldas.Celdas
                Else
                    Return Nothing
                End If
            End Get
        End Property
        'indica la retención rectangular de columnas visibles
        Public ReadOnly Property Columns() As Columnas
            Get
                If Not HidedColumns Is Nothing Then
                    Return HidedColumns.Columnas
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Private ReadOnly Property HiddedCeldas() As CeldasHidden
            Get
                Return _cells
            End Get
        End Property
        'indica la retencion de columnas dentro de la tabla
        Private ReadOnly Property HidedColumns() As ColumnasHidden
            Get
                Return _columns
            End Get
        End Property
        'indica el control del listado de renglones que se han agregado para conformar la tbla
        Private ReadOnly Property HidedRows() As RenglonesHidden
            Get
                Return _rows
            End Get
        End Property
        Public ReadOnly Property Parafo() As parrafo
            Get
                Return _parafo
            End Get
        End Property
        'indica el acceso que se tiene a los renglones
        Public ReadOnly Property Rows() As Renglones
            Get
                If Not HidedRows Is Nothing Then
                    Return HidedRows.Renglones
                Else
                    Return Nothing
                End If
            End Get
        End Property

        'clase publica para el manejo de renglones que son visibles dentro de la tabla
        Public Class Columnas
            Private _parent As ColumnasHidden 'indica al objeto padre de jerarquia que se tiene para el control de columnas

            'definir el padre como base de las columnas
            Public Sub New(ByRef parent As ColumnasHidden)
                _parent = parent
            End Sub
            'agregar una nueva columna al conjunto de columnas
            Public Sub AddColumn()
                Parent.AddColumn()
            End Sub
            'revisar la cantidad de columnas 
            Public ReadOnly Property Count() As Integer
                Get
                    Return Parent.Count
                End Get
            End Property
            'revisar la informacion retenida por un indice
            Default Public ReadOnly Property Item(ByVal indice As Integer) As column
                Get
                    Return Parent.Item(indice)
                End Get
            End Property

            'definir la clase a la que se asigna el controlo que se tiene para indicar la permisibilidad de usop de celdas
            Private ReadOnly Property Parent() As ColumnasHidden
                Get
                    Return _parent
                End Get
            End Property

            'indicar la clase publica que se utiliza para el acceso a las columnas dentro de la tabla que se esta recreando
            Public Class column
                Private _parent As ColumnasHidden.columnHidden 'retiene la información de la columna padre que se esta definiendo

                Public Sub New(ByRef parent As ColumnasHidden.columnHidden)
                    _parent = parent
                End Sub
                'obtener el numero de celdas que se tienen para contener el objeto
                Public ReadOnly Property cellsCount() As Integer
                    Get
                        Return Parent.cellsCount
                    End Get
                End Property
                'retornar las celdas hijos de la columna
                Default Public ReadOnly Property cellsItem(ByVal Indice As Integer) As Celdas.cell
                    Get
                        Return Parent.cellsItem(Indice)
                    End Get
                End Property
                'asignar al objeto padre de la clase
                Private ReadOnly Property Parent() As ColumnasHidden.columnHidden
                    Get
                        Return _parent
                    End Get
                End Property
                'indica el ancho de la columna
                Public Property Width() As Integer
                    Get
                        Return Parent.Width
                    End Get
                    Set(ByVal value As Integer)
                        Parent.Width = value
                    End Set
                End Property
                Public ReadOnly Property Height() As Integer
                    Get
                        Return Parent.Height
                    End Get
                End Property
            End Class
        End Class
        'indicar la clase que maneja el control de las clases que se tienen que unicializar al control
        Public Class ColumnasHidden
            Private _columnVisible As Columnas              'indica el control de las columnas visibles dentro d ela tabla
            Private _columna() As columnHidden              'indica la informacion que reside del variable de columas virtuales de la tabla
            Private _parent As table                        'indica al proceso padre que esta generando el modelo de la tabla


            'inicializar a las clases del origen de información que se requiere para el control de columnas
            Public Sub New(ByRef parent As table)
                _parent = parent
                _columnVisible = New Columnas(Me)
            End Sub
            'agregar una columna ala lista de objetos retenidos
            Public Sub AddColumn()
                ' The column is appended before AddedColumn runs. A Nothing result leaves the new
                ' column without cells.
                Dim _index As Integer = Count()
                Dim _celdas() As Integer        'determinar las celdas que se generaron para la colocación de celdas dentro de la tabla

                'crear el objeto contenedor de la columna
                If _index = 0 Then
                    ReDim _columna(_index)
                Else
                    ReDim Preserve _columna(_index)
                End If
                _columna(_index) = New columnHidden(Me)
                'generar las nuevas celdas que van a pertenecer al renglon
                _celdas = _parent.AddedColumn()
                _columna(_index).setChildren(_celdas)
            End Sub
            'exhibir las instrucciones de visibilidad de la clase
            Public ReadOnly Property Columnas() As Columnas
                Get
                    Return _columnVisible
                End Get
            End Property
            'revisar la cantidad de informacion retenida
            Public ReadOnly Property Count() As Integer
                Get
                    Dim LastValue As Integer
                    Try
                        If Not _columna Is Nothing Then
                            LastValue = _columna.Length
                        Else
                            LastValue = 0
                        End If
                    Catch ex As Exception
                        LastValue = 0
                    End Try
                    Return LastValue
                End Get
            End Property
            'obtener la altura de una clase que se tiene por celda
            Public Function getCeldaWidth(ByVal indice As Integer) As Integer
                ' Width of the column that owns the given flat cell index, or 0 if no column owns
                ' it.
                Dim _width As Integer 'ancho de la celda
                'recorrer el listado de renglones que se han generado en la parte virtual
                For i As Integer = 0 To Count - 1
                    If _columna(i).cellIsChild(indice) Then
                        _width = _columna(i).Width
                        Exit For
                    End If
                Next
                Return _width
            End Function
            'asignar al ancho de la celda el valor más alto que se requiera
            Public Sub setCeldaWidth(ByVal indice As Integer, ByVal cellWidth As Integer)
                For i As Integer = 0 To Count - 1
                    With _columna(i)
                        If .cellIsChild(indice) Then
                            ' Widths only grow, so a column ends up as wide as its widest cell.
                            If cellWidth > .Width Then
                                .Width = cellWidth  'asignar los valores que sean mayores
                            End If
                            Exit For
                        End If
                    End With
                Next
            End Sub
            'obtener la información virtualizada contenida en la clase
            Default Public ReadOnly Property HidedItem(ByVal indice As Integer) As columnHidden
                Get
                    Dim expropiated As columnHidden
                    Try
                        expropiated = _columna(indice)
                    Catch ex As Exception
                        expropiated = Nothing
                    End Try
                    Return expropiated
                End Get
            End Property
            'obtener el objeto formateado de las columnas validando que se tienen para su posible uso
            Public ReadOnly Property Item(ByVal indice As Integer) As Columnas.column
                Get
                    Dim expropiated As Columnas.column
                    Try
                        expropiated = HidedItem(indice).Column
                    Catch ex As Exception
                        expropiated = Nothing
                    End Try
                    Return expropiated
                End Get
            End Property
            'obtener la informacion de las columnas 
            Private ReadOnly Property Parent() As table
                Get
                    Return _parent
                End Get
            End Property

            'definir las propiedades de la columna que se esta desarrollando
            Public Class columnHidden
                Private _columnVisible As Columnas.column 'indica al control del objeto columning que se puede utilizar para la creacion de salida
                Private _listChildren() As Integer        'indica las celdas que pertenecen a una columna dentro del arreglo de columnas visibles
                Private _width As Integer               'indica el ancho que se esta utilizando para la colocación de las celdas que pertenecen a una columna dentro de la tabla
                Private _parent As ColumnasHidden       'indica a la clase padre que se esta generando en el modelo de la tabla


                'crear la clase de columning con su objeto padre
                Public Sub New(ByRef parent As ColumnasHidden)
                    _columnVisible = New Columnas.column(Me)
                    _parent = parent
                End Sub
                'inlcuir los hijos de la clase
                Public Function getChildren() As Integer()
                    If Not _listChildren Is Nothing Then
                        Return _listChildren
                    Else
                        Return Nothing
                    End If
                End Function
                'disponer los hijos que s ehan genrado para el objeto
                Public Sub setChildren(ParamArray indices() As Integer)
                    Dim _length As Integer = cellsCount()   'obtener el largo virtual de la celda
                    Dim _newceldas As Integer               'almacena la cantidad de nuevas celdas que se van a procesar en el objeto
                    Dim i As Integer

                    'agregar un nuevo campo a la matriz para poder definir el control 
                    Try
                        If Not indices Is Nothing Then
                            _newceldas = indices.Length - 1
                        Else
                            _newceldas = -1
                        End If
                    Catch ex As Exception
                        _newceldas = -1
                    End Try
                    ' New indexes are appended after the existing ones, and a Nothing or empty
                    ' array adds nothing.
                    If _newceldas > -1 Then
                        If _length = 0 Then
                            ReDim _listChildren(_length + _newceldas) 'generar el nuevo espacio de memoria para no perder los valores retenidos
                        Else
                            ReDim Preserve _listChildren(_length + _newceldas) 'generar el nuevo espacio de memoria para no perder los valores retenidos
                        End If
                        'almacenar los valores de hijos que se estan asignando al objeto
                        For i = 0 To _newceldas
                            _listChildren(_length + i) = indices(i)
                        Next
                    End If
                End Sub
                'revisar la retencion de celdas que se maneja dentro de la clase
                Public ReadOnly Property cellsCount() As Integer
                    Get
                        Dim LastValue As Integer
                        Try
                            If Not _listChildren Is Nothing Then
                                LastValue = _listChildren.Length
                            Else
                                LastValue = 0
                            End If
                        Catch ex As Exception
                            LastValue = 0
                        End Try
                        Return LastValue
                    End Get
                End Property
                'obtener los objetos llamados a manera información
                Default Public ReadOnly Property cellsItem(ByVal Indice As Integer) As Celdas.cell
                    Get
                        ' Indice is a position within this column, mapped here to the flat cell
                        ' index.
                        Return Parent.Parent.Cells.Item(_listChildren(Indice))
                    End Get
                End Property
                'obtener el objeto informativo de la columna de colocación
                Public ReadOnly Property Column() As Columnas.column
                    Get
                        Return _columnVisible
                    End Get
                End Property
                'revisar que una celda indicada sea el hijjo de la columna que se esta evaluando
                Public Function cellIsChild(ByVal indice As Integer) As Boolean
                    Dim result As Boolean = False 'permitir retener al campojo generado

                    'revisar la coincidencia que se tiene entre las celdas que se tienen registradas y la informacion con la que se cuenta
                    For i As Integer = 0 To cellsCount() - 1
                        If _listChildren(i) = indice Then
                            result = True
                            Exit For
                        End If
                    Next
                    Return result
                End Function
                'obtener la referencia de la clase padre que se esta consultando para obtener la informacion
                Private ReadOnly Property Parent() As ColumnasHidden
                    Get
                        Return _parent
                    End Get
                End Property
                'colocar la informacion de la celda para que pueda ser leida posteriormente
                Public Property Width() As Integer
                    Get
                        Return _width
                    End Get
                    Set(ByVal value As Integer)
                        _width = value
                    End Set
                End Property
                Public ReadOnly Property Height() As Integer
                    Get
                        Try
                            Dim result As Integer 'acumular el alto de los renglones que contienen a la columna

                            With Parent.Parent.HidedRows 'obtener la informacion de los renglones para pasar la información
                                ' A column's height is the sum of all row heights, which is the
                                ' full table height.
                                For i As Integer = 0 To .Count - 1
                                    result += .Item(i).Height
                                Next
                            End With

                            Return result
                        Catch ex As Exception
                            Return 0
                        End Try
                    End Get
                End Property
            End Class
        End Class
        Public Class Renglones
            Private _parent As RenglonesHidden   'indica la clase padre que se esta procesando

            'definir el renglon padre como base de las intrucciones pretendidas
            Public Sub New(ByRef parent As RenglonesHidden)
                _parent = parent
            End Sub
            'agregar renglones a la plantilla
            Public Sub AddRow()
                Parent.AddRow()
            End Sub
            'revisar la retencion de renglones que se esta generando
            Public ReadOnly Property Count() As Integer
                Get
                    Return Parent.Count
                End Get
            End Property
            'obtener la informacion de un renglon con base a lo determinado por instrucciones
            Default Public ReadOnly Property Item(ByVal indice As Integer) As row
                Get
                    Return Parent.Item(indice)
                End Get
            End Property
            'obtener la información base con la que se cuenta para la estructura de los renglones
            Private ReadOnly Property Parent() As RenglonesHidden
                Get
                    Return _parent
                End Get
            End Property

            'generar la clase de acceso para el renglon repetible pretendido
            Public Class row
                Private _parent As RenglonesHidden.rowHidden 'indica la agrupación padre que se esta reflejando como un renglon
                Private _bordes As borde                    'indica la información de bordes que se etnegan para la clase

                'definir la información de renglones que se tiene por default para la generación de infformacieon
                Public Sub New(ByRef parent As RenglonesHidden.rowHidden)
                    _parent = parent
                    _bordes = New borde(Me)
                End Sub
                'definir la informacion que se debe desprender sobre la funcionalidad que se tienen porada renglon
                Public ReadOnly Property Bordes() As borde
                    Get
                        Return _bordes
                    End Get
                End Property
                'indica el número de celdas que se va a colocar sobre al renglón formado
                Public ReadOnly Property cellsCount() As Integer
                    Get
                        Return Parent.cellsCount
                    End Get
                End Property
                'definir el objeto de celdas puesto para llamar a la retención de objetos
                Default Public ReadOnly Property cellsItem(ByVal indice As Integer) As Celdas.cell
                    Get
                        Return Parent.cellsItem(indice)
                    End Get
                End Property
                'colocar las propiedades que se soliciten para la altural de renglon
                Public Property Height() As Integer
                    Get
                        Return Parent.Height
                    End Get
                    Set(ByVal value As Integer)
                        Parent.Height = value
                    End Set
                End Property
                'referencia a la clase padre de información que se esta generando o utilizando para el acceso de información
                Private ReadOnly Property Parent() As RenglonesHidden.rowHidden
                    Get
                        Return _parent
                    End Get
                End Property

                'Revisar con el objeto de crear una redundancia en el ancho de los bordes con que se cuenta
                Public Class borde
                    Private _parent As row 'determinar el objeto de acceso con el que se cuenta para obtener la informacion

                    'obtener la informacion de los bordes que se tienen disponibles
                    Public Sub New(ByRef parent As row)
                        _parent = parent
                    End Sub
                    'referencia a la clase del objeto padre
                    Private ReadOnly Property Parent() As row
                        Get
                            Return _parent
                        End Get
                    End Property
                    'definir el estado de visualización del border inferior de la clase
                    Public Property Inferior() As Boolean
                        Get
                            ' A row counts as bordered only if every one of its cells is, and with
                            ' no cells the getter returns True. The setter applies the value to
                            ' all cells.
                            Dim _lastCellIndex As Integer = Parent.cellsCount - 1
                            Dim _result As Boolean = True
                            For i As Integer = 0 To _lastCellIndex
                                If Not Parent.cellsItem(i).Bordes.Inferior Then
                                    _result = False
                                    Exit For
                                End If
                            Next
                            Return _result
                        End Get
                        Set(ByVal value As Boolean)
                            Dim _lastCellIndex As Integer = Parent.cellsCount - 1
                            For i As Integer = 0 To _lastCellIndex
                                Parent.cellsItem(i).Bordes.Inferior = value
                            Next
                        End Set
                    End Property
                    'definir el estado del superior de la tabla
                    Public Property Superior() As Boolean
                        Get
                            Dim _lastCellIndex As Integer = Parent.cellsCount - 1
                            Dim _result As Boolean = True
                            For i As Integer = 0 To _lastCellIndex
                                If Not Parent.cellsItem(i).Bordes.Superior Then
                                    _result = False
                                    Exit For
                                End If
                            Next
                            Return _result
                        End Get
                        Set(ByVal value As Boolean)
                            Dim _lastCellIndex As Integer = Parent.cellsCount - 1
                            For i As Integer = 0 To _lastCellIndex
                                Parent.cellsItem(i).Bordes.Superior = value
                            Next
                        End Set
                    End Property
                End Class
            End Class
        End Class
        Public Class RenglonesHidden
            Private _renglonVisible As Renglones            'indica el control de lo que se puede visibilizar dentro del panel que se tiene
            Private _renglon() As rowHidden                 'indica la información de los renglones que se tienen virtualmente incluidos
            Private _parent As table                        'identifica a la tabla padre que se esta generando como estructura

            'definir las propiedades por default sobre la generacion de la clase de renglones
            Public Sub New(ByRef parent As table)
                _parent = parent
                _renglonVisible = New Renglones(Me)
            End Sub
            'agregar un renglon en el contenedor de renglones que se tiene virtualizado
            Public Sub AddRow()
                ' The row is appended before AddedRow runs, because AddedRow only creates cells
                ' when Rows.Count is above zero.
                Dim _index As Integer = Count()
                Dim _celdas() As Integer        'determinar las celdas que se generaron para la colocación de celdas dentro de la tabla

                'crear el objeto contenedor del renglon
                If _index = 0 Then
                    ReDim _renglon(_index)
                Else
                    ReDim Preserve _renglon(_index)
                End If
                _renglon(_index) = New rowHidden(Me)
                'generar las nuevas celdas que van a pertenecer al renglon
                _celdas = _parent.AddedRow()
                _renglon(_index).setChildren(_celdas)
            End Sub
            'revisar la cantidad de renglones virtuales que se encuentran declarados dentro de la plantilla
            Public ReadOnly Property Count() As Integer
                Get
                    Dim LastValue As Integer
                    Try
                        If Not _renglon Is Nothing Then
                            LastValue = _renglon.Length
                        Else
                            LastValue = 0
                        End If
                    Catch ex As Exception
                        LastValue = 0
                    End Try
                    Return LastValue
                End Get
            End Property
            'obtener la altura de una clase que se tiene por celda
            Public Function getCeldaHeight(ByVal indice As Integer) As Integer
                Dim _height As Integer 'alto de celda

                'recorrer el listado de renglones que se han generado en la parte virtual
                For i As Integer = 0 To Count - 1
                    If _renglon(i).cellIsChild(indice) Then
                        _height = _renglon(i).Height
                        Exit For
                    End If
                Next
                Return _height
            End Function
            'asignar al alto de la celda el valor más alto que se requiera
            Public Sub setCeldaHeight(ByVal indice As Integer, ByVal cellHeight As Integer)
                For i As Integer = 0 To Count - 1
                    With _renglon(i)
                        If .cellIsChild(indice) Then
                            ' Heights only grow, so a row ends up as tall as its tallest cell.
                            If cellHeight > .Height Then
                                .Height = cellHeight  'asignar los valores que sean mayores
                            End If
                            Exit For
                        End If
                    End With
                Next
            End Sub
            'obtener la información virtual en base a una propiedad/item ingresado al objeto
            Default Public ReadOnly Property HidedItem(ByVal indice As Integer) As rowHidden
                Get
                    Dim expropiated As rowHidden
                    Try
                        expropiated = _renglon(indice)
                    Catch ex As Exception
                        expropiated = Nothing
                    End Try
                    Return expropiated
                End Get
            End Property
            'retornar el renglon generado con el dato que se esta asignado
            Public ReadOnly Property Item(ByVal indice As Integer) As Renglones.row
                Get
                    Dim expropiated As Renglones.row
                    Try
                        expropiated = HidedItem(indice).Row
                    Catch ex As Exception
                        expropiated = Nothing
                    End Try
                    Return expropiated
                End Get
            End Property
            'definir la retreiva del objeto padre
            Private ReadOnly Property Parent() As table
                Get
                    Return _parent
                End Get
            End Property
            'retornar el objeto del padre que se esta definiendo
            Public ReadOnly Property Renglones() As Renglones
                Get
                    Return _renglonVisible
                End Get
            End Property

            'definir las propiedades del renglon que se esta generando
            Public Class rowHidden
                Private _rowVisible As Renglones.row        'indica el objeto de renglon que se puede visualizar como parte de la tabla
                Private _listChildren() As Integer        'indica la información de las celdas que pertenecen al renglon bajo control
                Private _height As Integer               'indica el alto del renglon para el que se esta generando la plantilla
                Private _parent As RenglonesHidden       'indica a la clase padre del renglon que se esta generando

                'determinar los puntos default del objeto renglon
                Public Sub New(ByRef parent As RenglonesHidden)
                    _rowVisible = New Renglones.row(Me)
                    _parent = parent
                End Sub
                'obtener los hijos del renglon seleccionado
                Public Function getChildren() As Integer()
                    If Not _listChildren Is Nothing Then
                        Return _listChildren
                    Else
                        Return Nothing
                    End If
                End Function
                'disponer los hijos que s ehan genrado para el objeto
                Public Sub setChildren(ParamArray indices() As Integer)
                    Dim _length As Integer = cellsCount()   'obtener el largo virtual de la celda
                    Dim _newceldas As Integer               'almacena la cantidad de nuevas celdas que se van a procesar en el objeto
                    Dim i As Integer

                    'agregar un nuevo campo a la matriz para poder definir el control 
                    Try
                        If Not indices Is Nothing Then
                            _newceldas = indices.Length - 1
                        Else
                            _newceldas = -1
                        End If
                    Catch ex As Exception
                        _newceldas = -1
                    End Try
                    If _newceldas > -1 Then
                        If _length = 0 Then
                            ReDim _listChildren(_length + _newceldas) 'generar el nuevo espacio de memoria para no perder los valores retenidos
                        Else
                            ReDim Preserve _listChildren(_length + _newceldas) 'generar el nuevo espacio de memoria para no perder los valores retenidos
                        End If
                        'almacenar los valores de hijos que se estan asignando al objeto
                        For i = 0 To _newceldas
                            _listChildren(_length + i) = indices(i)
                        Next
                    End If
                End Sub
                'revisar el contador de celdas que se han almacenado en la clase para ser utilizada
                Public ReadOnly Property cellsCount() As Integer
                    Get
                        Dim LastValue As Integer
                        Try
                            If Not _listChildren Is Nothing Then
                                LastValue = _listChildren.Length
                            Else
                                LastValue = 0
                            End If
                        Catch ex As Exception
                            LastValue = 0
                        End Try
                        Return LastValue
                    End Get
                End Property
                'obtener la informacion de celda que se compromete a partir del renglon que se esta manejando
                Default Public ReadOnly Property cellsItem(ByVal Indice As Integer) As Celdas.cell
                    Get
                        Return Parent.Parent.Cells.Item(_listChildren(Indice))
                    End Get
                End Property
                'revisar que una celda indicada sea el hijjo de la columna que se esta evaluando
                Public Function cellIsChild(ByVal indice As Integer) As Boolean
                    Dim result As Boolean = False 'permitir retener al campojo generado

                    'revisar la coincidencia que se tiene entre las celdas que se tienen registradas y la informacion con la que se cuenta
                    For i As Integer = 0 To cellsCount() - 1
                        If _listChildren(i) = indice Then
                            result = True
                            Exit For
                        End If
                    Next
                    Return result
                End Function
                'asignar el alto de celda que se va a propagar sobre al celda que se esta homologando
                Public Property Height() As Integer
                    Get
                        Return _height
                    End Get
                    Set(ByVal value As Integer)
                        _height = value
                    End Set
                End Property
                'retornar la informacion de la clase padre que se esta indicando
                Private ReadOnly Property Parent() As RenglonesHidden
                    Get
                        Return _parent
                    End Get
                End Property
                'retornar la clase de row que se tiene para pasar los comando
                Public ReadOnly Property Row() As Renglones.row
                    Get
                        Return _rowVisible
                    End Get
                End Property
            End Class
        End Class
        Public Class Celdas
            Private _parent As CeldasHidden

            'obtener la celda padre que se va a diferencier y asignar las instrucciones retenidas sobre la misma
            Public Sub New(ByRef parent As CeldasHidden)
                _parent = parent
            End Sub
            'indicar el número de elementos a visualizar sobre al control de celdas que se generaron
            Public ReadOnly Property Count() As Integer
                Get
                    Return Parent.Count
                End Get
            End Property
            'retornar el valor de un item invocado con base a una posición lineal de la retención por parte de la clase padre
            Default Public ReadOnly Property Item(ByVal Indice As Integer) As cell
                Get
                    Return Parent.Item(Indice)
                End Get
            End Property
            'retornar el valor de un item visible de la celda
            Default Public ReadOnly Property Item(ByVal renglon As Integer, ByVal columna As Integer) As cell
                Get
                    Return Parent.Item(renglon, columna)
                End Get
            End Property
            'indicar la retención de variables directas sobre el control de rotor que se dispone para el almacenamuento de la información
            Private ReadOnly Property Parent() As CeldasHidden
                Get
                    Return _parent
                End Get
            End Property

            'generar el objeto cell que se va a conformar para el control del objeto entero que se genera
            Public Class cell
                Private _parent As CeldasHidden.cellHidden

                'definir al celda havoc que se va a tratar y obtener el acceso en el control que se tiene para la información de la clase generadora
                Public Sub New(ByRef parent As CeldasHidden.cellHidden)
                    _parent = parent
                End Sub
                'crear una llamada al addtexto para la celda que se esta tratando de referenciar
                Public Sub AddTexto(ByVal texto As String, Optional ByVal fuente As fuente = Nothing, Optional ByVal parrafo As parrafo = Nothing)
                    Parent.AddTexto(texto, fuente, parrafo)
                End Sub
                'obtener la informacion de los bordes de la celda
                Public ReadOnly Property Bordes() As CeldasHidden.cellHidden.borde
                    Get
                        Return Parent.Bordes
                    End Get
                End Property
                'informar la informacion de la fuente que se tiene para la celda
                Public ReadOnly Property Fuente() As Properties.TextFont
                    Get
                        Return Parent.fuente
                    End Get
                End Property
                'obtener el tamaño de la fuente para la informacion contenida en el panel
                Public ReadOnly Property FuenteTamaño() As Integer
                    Get
                        Return Parent.fuenteSize
                    End Get
                End Property
                'obtener la altura del renglon que se esta pintando
                Public ReadOnly Property LineHeight() As Integer
                    Get
                        Return Parent.lineHeight
                    End Get
                End Property
                'indicar la retencion de variables  directas sobre el control de rotor que se dispone para el almacenamuento de la información
                Private ReadOnly Property Parent() As CeldasHidden.cellHidden
                    Get
                        Return _parent
                    End Get
                End Property
                'obtener la posicion de texto que se requiere para el panel
                Public ReadOnly Property PosX() As Integer
                    Get
                        Return Parent.posX
                    End Get
                End Property
                Public ReadOnly Property PosY() As Integer
                    Get
                        Return Parent.posY
                    End Get
                End Property
                'indicar el texto incluido sobre el panel 
                Public ReadOnly Property Texto() As String
                    Get
                        Return Parent.texto
                    End Get
                End Property
                'indicar el ancho de la  celda que se esta indicando
                Public ReadOnly Property Width() As Integer
                    Get
                        Return Parent.Width
                    End Get
                End Property
                Public ReadOnly Property Height() As Integer
                    Get
                        Return Parent.Height
                    End Get
                End Property
            End Class
        End Class
        Public Class CeldasHidden
            Private _CeldaVisible As Celdas             'indica las instrucciones generales de los objetos de control que se generaran
            Private _celda() As cellHidden              'indica la información de la celda que se esta incluyendo para los controles
            Private _parent As table                    'identifica al objeto que se esta formateando para la generación de las plantillas
            Private _fuente As fuente                   'indica las condiciones de la fuente base que se esta utilizando en el control
            Private _parafo As parrafo                  'indica las propiedades default del tipo de párrafo que se requiere

            'indicar las propiedades default del contro9l de celdas que se va a generar para el formador
            Public Sub New(ByRef parent As table, ByVal fuenteBase As fuente, ByVal parrafoBase As parrafo)
                _parent = parent
                _CeldaVisible = New Celdas(Me)
                _fuente = fuenteBase
                _parafo = parrafoBase
            End Sub
            'agregar una nueva celdapara la visualziacion de la matriz que se esta sugiriendo para la generación de la plantilla
            Public Function AddCelda() As Integer
                ' The new cell's index is the previous count. It never changes, because cells are
                ' only appended, and rows and columns store these indexes.
                Dim _index As Integer = Count() 'obtener el numero de indice que se va a asignado dentro de la lista

                'crear un nuevo objeto que puede ser integrado para colocar la celda
                If _index = 0 Then
                    ReDim _celda(_index) 'crear el primer objeto de la clase
                Else
                    ReDim Preserve _celda(_index) 'generar el nuevo espacio en el objeto
                End If
                _celda(_index) = New cellHidden(Me) 'generar la nueva clase

                Return _index
            End Function
            'obtener el objeto que se esta formateando para poder recrear los datos
            Public ReadOnly Property Celdas() As Celdas
                Get
                    Return _CeldaVisible
                End Get
            End Property
            Private ReadOnly Property Fuente() As fuente
                Get
                    Return _fuente
                End Get
            End Property
            'obtener la altura de una clase que se tiene por celda
            Private Function getCeldaWidth(ByRef celda As cellHidden) As Integer
                Dim _width As Integer 'ancho de la fuente

                'recorrer el listado de renglones que se han generado en la parte virtual
                For i As Integer = 0 To Count - 1
                    If celda.Equals(_celda(i)) Then
                        _width = Parent.HidedColumns.getCeldaWidth(i)
                        Exit For
                    End If
                Next
                Return _width
            End Function
            'asignar el ancho de la celda a una valor más alto que pueda ser encontrado en la celda de datos
            Private Sub setCeldaWidth(ByRef celda As cellHidden, ByVal width As Integer)
                For i As Integer = 0 To Count - 1
                    If celda.Equals(_celda(i)) Then
                        Parent.HidedColumns.setCeldaWidth(i, width)
                        Exit For
                    End If
                Next
            End Sub
            Private Function getCeldaHeight(ByRef celda As cellHidden) As Integer
                Dim _height As Integer 'alto de fuente

                'recorrer el listado de renglones que se han generado en la parte virtual
                For i As Integer = 0 To Count - 1
                    If celda.Equals(_celda(i)) Then
                        _height = Parent.HidedRows.getCeldaHeight(i)
                        Exit For
                    End If
                Next
                Return _height
            End Function
            'asignar al alto de celda para que sea el más alto posible
            Private Sub setCeldaHeight(ByRef celda As cellHidden, ByVal height As Integer)
                For i As Integer = 0 To Count - 1
                    If celda.Equals(_celda(i)) Then
                        Parent.HidedRows.setCeldaHeight(i, height)
                        Exit For
                    End If
                Next
            End Sub
            'obtener la información virtual en base a una propiedad/item ingresado al objeto
            Default Public ReadOnly Property HiddenItem(ByVal indice As Integer) As cellHidden
                Get
                    Dim expropiated As cellHidden
                    Try
                        expropiated = _celda(indice)
                    Catch ex As Exception
                        expropiated = Nothing
                    End Try
                    Return expropiated
                End Get
            End Property
            'retornar la información retenida de celda y permitir buscar su informacion
            Public ReadOnly Property Item(ByVal indice As Integer) As Celdas.cell
                Get
                    Dim expropiated As Celdas.cell
                    Try
                        expropiated = Me.HiddenItem(indice).cell
                    Catch ex As Exception
                        expropiated = Nothing
                    End Try
                    Return expropiated
                End Get
            End Property
            'retornar el objeto creado como intermediario de la información a partir de las celdas de la lista
            Public ReadOnly Property Item(ByVal renglon As Integer, ByVal columna As Integer) As Celdas.cell
                Get
                    Dim _child_rows() As Integer        'almacena el subarreglo de hijos del renglon que se esta consultando
                    Dim _child_columns() As Integer     'almacena el subarreglo de informacion de hijos que se estan asignado para la colocación
                    Dim _selectedcell As Integer        'indica la seleccion de la primera celda que se va a procesar en el objeto
                    Dim result As Celdas.cell = Nothing 'almacena el resultado de búsqueda de la información

                    ' Row and column numbers are 1-based here. The cell returned is the index
                    ' present in both the row's list and the column's list. Example: Item(2, 3)
                    ' searches the second row and the third column. Any number out of range yields
                    ' Nothing.
                    renglon -= 1
                    columna -= 1
                    Try
                        With Parent
                            _child_rows = .HidedRows.HidedItem(renglon).getChildren 'obtener la informacion de los hijos del renglon que se esta consultando
                            _child_columns = .HidedColumns.HidedItem(columna).getChildren 'obtener la informacion de las columnas de las que se van a evaluar los valores
                            If Not _child_rows Is Nothing AndAlso Not _child_columns Is Nothing Then
                                'revisar las primeras celdas que se van a buscar para la ubicación
                                For i As Integer = 0 To _child_rows.Length - 1
                                    _selectedcell = _child_rows(i) 'obtener la primera celda que se va a procesar
                                    'recorrer los indices deseados para revisar la localizacion de la celda
                                    For ic As Integer = 0 To _child_columns.Length - 1
                                        If _selectedcell = _child_columns(ic) Then
                                            'revisar si la primera celda selecionada corresponde al hijo de la celda de la columna que se esta revisando
                                            result = .HiddedCeldas.Item(_selectedcell) 'buscar la referencia al objeto que se esta solicitando
                                            Exit For
                                        End If
                                    Next
                                    If Not result Is Nothing Then
                                        Exit For
                                    End If
                                Next
                            End If
                        End With
                    Catch ex As Exception
                        result = Nothing
                    End Try
                    Return result
                End Get
            End Property
            'indica el total de elementos que se han generado con el formador
            Public ReadOnly Property Count() As Integer
                Get
                    Dim LastValue As Integer
                    Try
                        If Not _celda Is Nothing Then
                            LastValue = _celda.Length
                        Else
                            LastValue = 0
                        End If
                    Catch ex As Exception
                        LastValue = 0
                    End Try
                    Return LastValue
                End Get
            End Property
            'obtener la información del padre que se esta generando el día de hoy 
            Private ReadOnly Property Parent() As table
                Get
                    Return _parent
                End Get
            End Property
            Private ReadOnly Property ParrafoBase() As parrafo
                Get
                    Return _parafo
                End Get
            End Property

            'generar una clase de acceso a las propeidades  de las celdas 
            Public Class cellHidden
                Private _parent As CeldasHidden     'indica el valor del padre de clase que se esta incluyendo para la creacion de las celdas
                Private _cellVisible As Celdas.cell 'muestra la informacion del objeto de acuerdo a lo manejado respecto al visualice
                Private _texto As String            'muestra el texto que se agrego a la celda
                Private _fuente As fuente           'indica la fuente que se ha colocado dentro del panel
                Private _parrafo As parrafo         'indica el parrafo dispuesto para el texto que se esta definiendo
                Private _lineHeight As Integer      'indica el alto del renglon solicitado para el objeto
                Private _sizeX As Integer           'indica el tamaño horizontal disponible para el objeto
                Private _sizeY As Integer           'indica el alto total del objeto que se esta definiendo
                Private _margen As Integer          'indica el tamaño del margen de separacion de contenido que se va a pintar
                Private _bordes As borde            'indica la información de los bordes generada por la clase

                'crear la instacia de la clase que se declara para el formador de celdas,la celda estara delimitada para almacenar el texto que se esta procesando
                Public Sub New(ByRef parent As CeldasHidden)
                    _cellVisible = New Celdas.cell(Me)
                    _parent = parent
                    _fuente = Parent.Fuente
                    _parrafo = Parent.ParrafoBase
                    ' Default padding on each side of a cell, converted by centimetersToUnits.
                    _margen = centimetersToUnits(0.2F)
                    _sizeX = _margen
                    _sizeY = _parrafo.Espaciado + fuenteSize
                    Me.Width = 2 * _sizeX
                    Me.Height = 2 * _sizeY
                    _bordes = New borde
                End Sub
                'procesar la celda y considerar que se esta utilizando una de las clases para colocar la informacion de la clase en la estructura de clases
                Public Sub AddTexto(ByVal texto As String, Optional ByVal fuente As fuente = Nothing, Optional ByVal parrafo As parrafo = Nothing)
                    Dim _size() As Integer         'indica el resultado de la medicion del texto que se va a procesar

                    If Not fuente Is Nothing Then
                        _fuente = fuente
                    End If
                    If Not parrafo Is Nothing Then
                        _parrafo = parrafo
                    End If
                    _texto = texto
                    ' Missing text is measured as a single space so the cell still gets one line
                    ' height, while the stored text stays Nothing.
                    If texto = Nothing Then
                        texto = " "
                    End If
                    'determinar el tamaño total del campo de texto a partir de la medición de lo colocado como texto
                    _size = TextSize(texto, _fuente.Fuente, _fuente.tamaño)
                    With _parrafo 'medir los margenes dentro del renglon
                        ' The first measured value is used as the width and the second as the
                        ' height. Width adds both indents, the right one always 0, plus padding on
                        ' both sides. Height adds space before and after, plus the amount the
                        ' measured height exceeds the font size. Example: text 100 × 12, font 10,
                        ' spacing 2 and 2, padding p give a width of 100 + 2p and a height of 12 +
                        ' 4 + 2 = 18. Through the setters these values can only widen the column
                        ' or raise the row.
                        _sizeX = _size(0)                           'determinar el alto total del renglon que se esta generando
                        _sizeY = _size(1)                           'determinar el alto total del renglon que se esta generando
                        Me.Width = _sizeX + .Sangria(True) + .Sangria(False) + 2 * _margen 'ajustar el tamaño del ancho con base al que se esta mencionando
                        Me.Height = _sizeY + .Espaciado(True) + .Espaciado(False) + (_sizeY - _fuente.tamaño)  'ajustar el tamaño del renglon que se esta generando
                    End With
                End Sub
                Public ReadOnly Property Bordes() As borde
                    Get
                        Return _bordes
                    End Get
                End Property
                'indicar la celda asociada al objeto de cell mapeado
                Public ReadOnly Property cell() As Celdas.cell
                    Get
                        Return _cellVisible
                    End Get
                End Property
                Public ReadOnly Property fuente() As Properties.TextFont
                    Get
                        Return _fuente.Fuente
                    End Get
                End Property
                Public ReadOnly Property fuenteSize() As Integer
                    Get
                        Return _fuente.tamaño
                    End Get
                End Property
                Public ReadOnly Property lineHeight() As Integer
                    Get
                        Return _lineHeight
                    End Get
                End Property
                Public ReadOnly Property Parent() As CeldasHidden
                    Get
                        Return _parent
                    End Get
                End Property
                Public ReadOnly Property posX() As Integer
                    Get
                        With _parrafo
                            Select Case .Alineacion
                                Case Properties.ParagAligne.Center
                                    ' Offset from the cell's left edge. Example: a cell 120 wide,
                                    ' text 80 wide and no indent give 20.
                                    Return CInt((Width - _sizeX) / 2) + .Sangria(False)
                                Case Properties.ParagAligne.Right
                                    Return Width - .Sangria(True) - _sizeX
                                Case Else
                                    Return .Sangria(False)
                            End Select
                        End With
                    End Get
                End Property
                Public ReadOnly Property posY() As Integer
                    Get
                        ' Drop from the row top to the baseline: text height plus space before,
                        ' minus half the excess over the font size, using integer division.
                        ' Example: height 12, space 2 and font 10 give 12 + 2 - 1 = 13.
                        Return _sizeY + _parrafo.Espaciado(True) - ((_sizeY - _fuente.tamaño) \ 2)
                    End Get
                End Property
                Public ReadOnly Property texto() As String
                    Get
                        Return _texto
                    End Get
                End Property
                'indicar la propiedad de la celda como una propiedad para obtener la referencia y modificradel valor del atributo
                Public Property Width() As Integer
                    Get
                        ' The width comes from the column that holds this cell, so every cell in a
                        ' column reports the same width. The setter is private and can only widen.
                        Return Parent.getCeldaWidth(Me)
                    End Get
                    Private Set(ByVal value As Integer)
                        Parent.setCeldaWidth(Me, value)
                    End Set
                End Property
                Public Property Height() As Integer
                    Get
                        Return Parent.getCeldaHeight(Me)
                    End Get
                    Set(ByVal value As Integer)
                        Parent.setCeldaHeight(Me, value)
                    End Set
                End Property

                Public Class borde
                    ''' <summary>
                    ''' Flags in the order top, right, bottom, left, all starting False.
                    ''' </summary>
                    Private _bordes(3) As Boolean
                    'Revisar las rutinas que se tienen disponibles para el control de los bordes
                    Public ReadOnly Property HasBordes() As Boolean
                        Get
                            ' True when any edge is set. AddTable creates a drawing container only
                            ' in that case.
                            Return Superior Or Derecha Or Inferior Or Izquierda
                        End Get
                    End Property
                    Public Property Superior() As Boolean
                        Get
                            Return _bordes(0)
                        End Get
                        Set(ByVal value As Boolean)
                            _bordes(0) = value
                        End Set
                    End Property
                    Public Property Derecha() As Boolean
                        Get
                            Return _bordes(1)
                        End Get
                        Set(ByVal value As Boolean)
                            _bordes(1) = value
                        End Set
                    End Property
                    Public Property Inferior() As Boolean
                        Get
                            Return (_bordes(2))
                        End Get
                        Set(ByVal value As Boolean)
                            _bordes(2) = value
                        End Set
                    End Property
                    Public Property Izquierda() As Boolean
                        Get
                            Return _bordes(3)
                        End Get
                        Set(ByVal value As Boolean)
                            _bordes(3) = value
                        End Set
                    End Property
                End Class
            End Class
        End Class
    End Class
End Class
