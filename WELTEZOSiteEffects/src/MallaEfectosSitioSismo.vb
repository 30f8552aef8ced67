Imports System.IO
Imports System.Drawing
Imports WELTEZO.FileTypes
Imports Crisis.Geometry

''' <summary>
''' Maneja las mallas que contienen los factores de transferencia
''' </summary>
<CLSCompliant(True)> _
Public Class MallaEfectosSitioSismo
  Implements IMallaEfectosSitio

  ' GRN de donde se lee el periodo fundamental
  Private mvarPeriodoFundamental As New ModGRN(Enumeraciones.TipoVariable.FT)
  ''' <summary>
  ''' This is the base name without an extension. The .grd, .ft and .sig extensions are appended to
  ''' it.
  ''' </summary>
  Private mvarArchivoBase As String
  ' Flujo de datos para leer las mallas de FT
  Private mvarFs As FileStream
  ' Número de tipos de sismo
  Private mvarNumTiposSismo As Integer
  ' Declaración de las aceleraciones máximas de terremoto almacenadas en el fichero
  Private mvarNivelAcel() As Double
  ' Periodos almacenados en el fichero
  Private mvarPeriodos() As Double
  'Flag que avisa de la presencia de sigmas
  Private mvarHaySigma As Boolean = False
  'Flujo de datos para leer las mallas de sigmas de las FT
  Private mvarFsSigma As FileStream

  ''' <summary>
  ''' Raised by GetGrid while it walks the columns.
  ''' </summary>
  Public Event Avance(ByVal porcentaje As Double)

  ''' <summary>
  ''' Crea un objeto malla de factores de transferencia en un archivo que también contendrá sus sigmas.
  ''' </summary>
  ''' <param name="newArchivoBase">Nombre del archivo base de donde se leerán las mallas de FT</param>
  ''' <param name="newTipos">Número de tipos de sismo</param>
  ''' <param name="newAcel">Niveles de acelereación máxima (NumNiveles)</param>
  ''' <param name="newPeriods">Periodos estructurales en los que se han calculado las FT (NumPeriodos)</param>
  Public Sub OpenCreateWithSigma(ByVal newArchivoBase As String, ByVal newTipos As Integer, ByVal newAcel() As Double, ByVal newPeriods() As Double)

    Dim n As Integer
    Dim iNAcel As Integer
    Dim iNPer As Integer
    Dim bw As BinaryWriter


    mvarArchivoBase = newArchivoBase


    ' Abre el flujo para leer de él todas las mallas
    mvarFs = New FileStream(newArchivoBase & ".ft", FileMode.Create, FileAccess.Write)
    mvarFsSigma = New FileStream(newArchivoBase & ".sig", FileMode.Create, FileAccess.Write)
    mvarHaySigma = True

    ' Guarda en el archivo de malla los valores
    mvarNumTiposSismo = newTipos
    ' Arrays are treated as 1-based. UBound is the count, and element 0 is never written or read,
    ' so an array dimensioned (10) yields 10 levels.
    iNAcel = UBound(newAcel)
    iNPer = UBound(newPeriods)
    ' Apertura de medias
    bw = New BinaryWriter(mvarFs)
    ' The header order (types, levels, periods, then level values, then period values) must match
    ' the reads in OpenRead.
    bw.Write(mvarNumTiposSismo)
    bw.Write(iNAcel)
    bw.Write(iNPer)
    ReDim mvarNivelAcel(iNAcel)
    ReDim mvarPeriodos(iNPer)

    For n = 1 To iNAcel
      mvarNivelAcel(n) = newAcel(n)
      bw.Write(newAcel(n))
    Next

    For n = 1 To iNPer
      mvarPeriodos(n) = newPeriods(n)
      bw.Write(newPeriods(n))
    Next

    ' Apertura de sigmas
    bw = New BinaryWriter(mvarFsSigma)
    ' The sigma file gets the same header as the .ft file, so GetPosicionEnBytes gives valid
    ' offsets in both files.
    bw.Write(mvarNumTiposSismo)
    bw.Write(iNAcel)
    bw.Write(iNPer)
    ReDim mvarNivelAcel(iNAcel)
    ReDim mvarPeriodos(iNPer)

    For n = 1 To iNAcel
      mvarNivelAcel(n) = newAcel(n)
      bw.Write(newAcel(n))
    Next

    For n = 1 To iNPer
      mvarPeriodos(n) = newPeriods(n)
      bw.Write(newPeriods(n))
    Next

  End Sub


  ''' <summary>
  ''' Crea un objeto malla de factores de transferencia
  ''' </summary>
  ''' <param name="newArchivoBase">Nombre del archivo base de donde se leerán las mallas de FT</param>
  ''' <param name="newTipos">Número de tipos de sismo</param>
  ''' <param name="newAcel">Niveles de acelereación máxima (NumNiveles)</param>
  ''' <param name="newPeriods">Periodos estructurales en los que se han calculado las FT (NumPeriodos)</param>
  Public Sub OpenCreate(ByVal newArchivoBase As String, ByVal newTipos As Integer, ByVal newAcel() As Double, ByVal newPeriods() As Double)

    Dim n As Integer
    Dim iNAcel As Integer
    Dim iNPer As Integer
    Dim bw As BinaryWriter

    mvarArchivoBase = newArchivoBase

    ' Abre el flujo para leer de él todas las mallas
    mvarFs = New FileStream(newArchivoBase & ".ft", FileMode.Create, FileAccess.Write)

    ' Guarda en el archivo de malla los valores
    mvarNumTiposSismo = newTipos
    iNAcel = UBound(newAcel)
    iNPer = UBound(newPeriods)
    ' Apertura de medias
    bw = New BinaryWriter(mvarFs)
    bw.Write(mvarNumTiposSismo)
    bw.Write(iNAcel)
    bw.Write(iNPer)
    ReDim mvarNivelAcel(iNAcel)
    ReDim mvarPeriodos(iNPer)

    For n = 1 To iNAcel
      mvarNivelAcel(n) = newAcel(n)
      bw.Write(newAcel(n))
    Next

    For n = 1 To iNPer
      mvarPeriodos(n) = newPeriods(n)
      bw.Write(newPeriods(n))
    Next

  End Sub


  ''' <summary>
  ''' Prepara el layer para leer los valores de la malla
  ''' </summary>
  Public Function OpenRead(ByVal ArchivoBase As String) As ArrayList
    ' The result is a list of error messages, and an empty list means the grid is open for
    ' reading.
    Dim misErrores As New ArrayList
    Dim n As Integer
    Dim numNiveles As Integer
    Dim numPeriodos As Integer
    Dim br As BinaryReader

    ' Chekea la existencia de los archivos correctos y carga el período fundamental
    If Not File.Exists(ArchivoBase & ".grd") Then misErrores.Add("No existe el archivo " & ArchivoBase & ".grd")
    If Not File.Exists(ArchivoBase & ".ft") Then misErrores.Add("No existe el archivo " & ArchivoBase & ".ft")
    ' A missing .sig file is not an error. The flag only decides whether GetSigmas returns Nothing
    ' and whether Close closes the sigma stream.
    If Not File.Exists(ArchivoBase & ".sig") Then
      mvarHaySigma = False
    Else
      mvarHaySigma = True
    End If

    ' This returns before any stream is opened, so mvarFs stays Nothing and Validate skips Close.
    If misErrores.Count > 0 Then Return misErrores


    mvarArchivoBase = ArchivoBase

    ' Carga el período fundamental
    mvarPeriodoFundamental.ReadGRNFromFile(ArchivoBase & ".grd", VersionesGRNSoportadas.Auto)

    ' Abre el flujo para leer de él todas las mallas
    mvarFs = New FileStream(ArchivoBase & ".ft", FileMode.Open, FileAccess.Read)

    ' Lee el archivo de malla los valores
    br = New BinaryReader(mvarFs)
    mvarNumTiposSismo = br.ReadInt32
    numNiveles = br.ReadInt32
    numPeriodos = br.ReadInt32
    ReDim mvarNivelAcel(numNiveles)
    For n = 1 To numNiveles
      mvarNivelAcel(n) = br.ReadDouble
    Next
    ReDim mvarPeriodos(numPeriodos)
    For n = 1 To numPeriodos
      mvarPeriodos(n) = br.ReadDouble
    Next

    ' The sigma header is not read. Its offsets are assumed equal to those of the .ft header.
    If mvarHaySigma Then
      mvarFsSigma = New FileStream(ArchivoBase & ".sig", FileMode.Open, FileAccess.Read)
    End If

    Return misErrores

  End Function

  Public Shared Function Validate(ByVal fileBaseName As String) As ArrayList
    Dim myInstance As New MallaEfectosSitioSismo
    Dim errores As ArrayList

    Try
      errores = myInstance.OpenRead(fileBaseName)
    Catch
      ' A header that cannot be read leaves the .ft stream open: close it before passing the error on.
      If Not IsNothing(myInstance.mvarFs) Then myInstance.mvarFs.Close()
      Throw
    End Try
    ' Close is called only if OpenRead got as far as opening the .ft stream.
    If Not IsNothing(myInstance.mvarFs) Then
      myInstance.Close()
    End If


    Return errores

  End Function

  ''' <summary>
  ''' Cierra las mallas existentes
  ''' </summary>
  Public Sub Close()
    mvarPeriodoFundamental.Clear()
    mvarArchivoBase = ""
    mvarFs.Close()
    If mvarHaySigma Then
      mvarFsSigma.Close()
    End If
    ' After Close, NumNiveles and NumPeriodos report 0, because the arrays keep only element 0.
    mvarNumTiposSismo = 0
    ReDim mvarNivelAcel(0)
    ReDim mvarPeriodos(0)
  End Sub

  ''' <summary>
  ''' Añade efectos de sitio a una malla
  ''' </summary>
  ''' <param name="Es">Malla de efectos de sitio a añadir a la malla</param>
  Public Sub AddEfectosPunto(ByVal Es As FTSitioSismo, Optional ByVal Sigma As FTSitioSismo = Nothing)
    Dim i, j, k As Integer
    Dim bw As BinaryWriter

    ' Each call appends one cell record at the current stream position. Cells must therefore be
    ' added from the first cell in the order GetPosicionEnBytes expects, with Ix varying fastest.
    ' Readers take each value as a 4-byte Single.
    bw = New BinaryWriter(mvarFs)

    ' The write order (type, then level, then period innermost) is the order the readers rely on.
    For i = 1 To mvarNumTiposSismo
      For j = 1 To NumNiveles
        For k = 1 To NumPeriodos
          bw.Write(Es.GetFTValue(i, j, k))
        Next
      Next
    Next

    ' Actualiza archivo de sigma
    If mvarHaySigma Then
      ' The mean record has already been written when this throws, so the two files no longer hold
      ' the same number of cells.
      If Sigma Is Nothing Then
        Throw New InvalidCastException("An attempt has been made to add site-effects to a sigma-opened object but without sigma argument")
      End If
      bw = New BinaryWriter(mvarFsSigma)

      For i = 1 To mvarNumTiposSismo
        For j = 1 To NumNiveles
          For k = 1 To NumPeriodos
            bw.Write(Sigma.GetFTValue(i, j, k))
          Next
        Next
      Next

    End If


  End Sub

  ''' <summary>
  ''' Function que comprueba que un punto cae dentro de la malla
  ''' </summary>
  Public Function ContainsSite(ByVal Site As PointType) As Boolean Implements IMallaEfectosSitio.ContainsSite
    Return mvarPeriodoFundamental.MyGridHeader.InsideGrid(Site)
  End Function

  ''' <summary>
  ''' Mallas utilizadas para el cálculo de periodo fundamental
  ''' </summary>
  Public ReadOnly Property PeriodoFundamental() As ModGRN
    Get
      Return mvarPeriodoFundamental
    End Get
  End Property

  ''' <summary>
  ''' Devuelve el tamaño de la cabecera
  ''' </summary>
  Public ReadOnly Property HeaderLengthInBytes() As Integer Implements IMallaEfectosSitio.HeaderLengthInBytes
    Get
      ' The header holds three Int32 counts (12 bytes), then one Double per level and per period.
      ' For example, 10 levels and 20 periods give 12 + 30 × 8 = 252 bytes.
      Return 12 + (NumPeriodos + NumNiveles) * 8
    End Get
  End Property

  ''' <summary>
  ''' Número de periodos que se han calculado los factores de transferencia
  ''' </summary>
  Public ReadOnly Property NumPeriodos() As Integer Implements IMallaEfectosSitio.NumPeriodos
    Get
      ' Before any open, the arrays are Nothing and the count is 0.
      If mvarPeriodos Is Nothing Then Return 0
      Return UBound(mvarPeriodos)
    End Get
  End Property

  ''' <summary>
  ''' Número de niveles en los que se han calculado los factores de transferencia
  ''' </summary>
  Public ReadOnly Property NumNiveles() As Integer
    Get
      If mvarNivelAcel Is Nothing Then Return 0
      Return UBound(mvarNivelAcel)
    End Get
  End Property

  ''' <summary>
  ''' Número de tipos de sismo incluidos en el Logic Tree
  ''' </summary>
  Public ReadOnly Property NumTipos() As Integer Implements IMallaEfectosSitio.NumTipos
    Get
      Return mvarNumTiposSismo
    End Get
  End Property

  ''' <summary>
  ''' Obtiene uno de los periodos de cálculo
  ''' </summary>
  Public Default ReadOnly Property Periodo(ByVal index As Integer) As Double Implements IMallaEfectosSitio.Periodo
    Get
      ' Valid indexes are 1 to NumPeriodos. Element 0 exists in the array but is rejected.
      If index > 0 And index <= NumPeriodos Then
        Return mvarPeriodos(index)
      Else
        Throw New IndexOutOfRangeException("El periodo solicitado no existe")
      End If
    End Get
  End Property

  ''' <summary>
  ''' Obtiene uno de los niveles de aceleración de cálculo
  ''' </summary>
  Public ReadOnly Property NivelAcel(ByVal index As Integer) As Double Implements IMallaEfectosSitio.NivelAcel
    Get
      If index > 0 And index <= NumNiveles Then
        Return mvarNivelAcel(index)
      Else
        Throw New IndexOutOfRangeException("El nivel de aceleración solicitado no existe")
      End If
    End Get
  End Property

  ''' <summary>
  ''' Obtiene el nombre de archivo base con el que se ha creado o cargado la malla
  ''' </summary>
  Public ReadOnly Property ArchivoBase() As String Implements IMallaEfectosSitio.ArchivoBase
    Get
      Return mvarArchivoBase
    End Get
  End Property

  ''' <summary>
  ''' Devuelve la cabecera de la malla base de tiempos de retorno
  ''' </summary>
  Public ReadOnly Property MyGridHeader() As WELTEZO.FileTypes.GridHeader Implements IMallaEfectosSitio.MyGridHeader
    Get
      Return mvarPeriodoFundamental.MyGridHeader
    End Get
  End Property

  ''' <summary>
  ''' Obtiene el periodo de sitio a partir del fundamental
  ''' </summary>
  ''' <param name="P">Punto cuyo periodo de sitio se quiere calcular</param>
  Public Function GetTs(ByVal P As PointType) As Double Implements IMallaEfectosSitio.GetTs

    ' A value of 0 marks a point outside the grid. Callers treat Ts <= 0 as outside the contour
    ' and return unit FT.
    If Not mvarPeriodoFundamental.InsideGrid(P) Then Return 0.0#

    Return mvarPeriodoFundamental.GetZValue(P, TipoInterpolacion.Log10ZLinXY)

  End Function

  ''' <summary>
  ''' Calculamos los efectos del sitio que se quieren utilizar en este cálculo
  ''' </summary>
  ''' <param name="P">Punto cuyos efectos de sitio se están calculando</param>
  ''' <param name="PeriodosDeseados">Periodos de cálculo necesarios</param>
  ''' <returns>Si P está fuera del área de la malla o más allá del periodo fundamental devuelve una FT = 1</returns>
  Public Function GetSiteEffectsFromGrid(ByVal P As PointType, _
                                         ByVal PeriodosDeseados() As Double) As IREfectosSitio Implements IMallaEfectosSitio.GetSiteEffectsFromGrid
    Dim SiteEffect As FTSitioSismo
    Dim idx As Point
    Dim nP As Integer
    Dim iTipo As Integer
    Dim iNiveles As Integer
    Dim iPeriodos As Integer
    Dim br1 As BinaryReader
    Dim idP As IndexesAndWeights
    Dim element1, element2, newElement As Double
    Dim ftLeidas(,,) As Single

    ' PeriodosDeseados is 1-based as well, and element 0 is ignored.
    nP = UBound(PeriodosDeseados)

    ' Lee todos los factores de transferencia y los guarda en la malla (ampliable por interpolación)
    ReDim ftLeidas(mvarNumTiposSismo, NumNiveles, NumPeriodos)

    ' Crea un objeto de Efectos del sitio sensible al sismo
    SiteEffect = New FTSitioSismo(mvarNumTiposSismo, mvarNivelAcel, PeriodosDeseados)

    ' Establece el periodo de sitio
    SiteEffect.PeriodoDeSitio = GetTs(P)

    ' Si el periodo de sitio es 0, es que el punto está fuera de la malla. En este caso
    ' toma los valores unitarios. Si no, interpola una FT de la malla con el periodoFundamental:
    ' 1. Calcular los pesos asociados a los periodos vecinos superior e inferior (dependen del perfil
    '    del tipo de suelo)
    ' 2. Interpolación lineal entre los valores de periodo vecinos de la malla: FT = w1*FT_inf + w2*FT_sup
    If SiteEffect.PeriodoDeSitio <= 0.0# Then
      ' Punto fuera de la malla o con Ts = 0 (suelo duro)
      SiteEffect.HazUnitaria()
      ' Outside the grid, or where Ts <= 0, every factor is 1 and the soil type is 1.
      SiteEffect.TipoDeSuelo = 1

    Else
      ' Punto dentro de la malla: lee la malla y adapta a los periodos deseados
      Select Case SiteEffect.PeriodoDeSitio
        ' Cases are tested in order, so Ts = 0.5 gives type 1, Ts = 0.7 gives type 2, and Ts = 1.0
        ' gives type 3.
        Case Is <= 0.5
          SiteEffect.TipoDeSuelo = 1

        Case Is >= 1
          SiteEffect.TipoDeSuelo = 3

        Case Else
          SiteEffect.TipoDeSuelo = 2

      End Select

      ' The factors come from the single nearest cell, while Ts (GetTs) is interpolated from
      ' neighbouring cells.
      idx = mvarPeriodoFundamental.SacaIndices(P, TipoInterpolacion.ZOrderNeighbor)
      ' Recorremos todas las mallas existentes
      mvarFs.Position = GetPosicionEnBytes(idx.X, idx.Y, 1, 1, 1) - 1
      ' All reads share mvarFs and its Position, so every read sets Position immediately before
      ' reading.
      br1 = New BinaryReader(mvarFs)

      For iTipo = 1 To mvarNumTiposSismo
        For iNiveles = 1 To NumNiveles
          For iPeriodos = 1 To NumPeriodos
            ftLeidas(iTipo, iNiveles, iPeriodos) = br1.ReadSingle
          Next
        Next
      Next

      ' Interpola las FT para los períodos deseados
      For iTipo = 1 To mvarNumTiposSismo
        For iNiveles = 1 To NumNiveles
          For iPeriodos = 1 To nP

            ' The weights depend only on the desired period, not on type or level.
            idP = PeriodIndexesAndWeights(PeriodosDeseados(iPeriodos))

            element1 = ftLeidas(iTipo, iNiveles, idP.I1)
            element2 = ftLeidas(iTipo, iNiveles, idP.I2)
            newElement = element1 * idP.W1 + element2 * idP.W2
            SiteEffect.SetFTValue(iTipo, iNiveles, iPeriodos, newElement)
          Next
        Next
      Next

    End If

    Return SiteEffect

  End Function

  ''' <summary>
  ''' Outside the grid, sigmas are zero (HazNula), whereas factors are 1. Without a .sig file the
  ''' result is Nothing.
  ''' </summary>
  Public Function GetSigmas(ByVal P As PointType, _
                            ByVal PeriodosDeseados() As Double) As IREfectosSitio Implements IMallaEfectosSitio.GetSigmas

    'Contrato a sigma-closed
    If Not mvarHaySigma Then Return Nothing

    Dim SiteEffect As FTSitioSismo
    Dim idx As Point
    Dim nP As Integer
    Dim iTipo As Integer
    Dim iNiveles As Integer
    Dim iPeriodos As Integer
    Dim br1 As BinaryReader
    Dim idP As IndexesAndWeights
    Dim element1, element2, newElement As Double
    Dim ftLeidas(,,) As Single

    nP = UBound(PeriodosDeseados)

    ' Lee todas las sigmas y las guarda en la malla (ampliable por interpolación)
    ReDim ftLeidas(mvarNumTiposSismo, NumNiveles, NumPeriodos)

    ' Crea un objeto de Efectos del sitio sensible al sismo
    SiteEffect = New FTSitioSismo(mvarNumTiposSismo, mvarNivelAcel, PeriodosDeseados)

    ' Establece el periodo de sitio
    SiteEffect.PeriodoDeSitio = GetTs(P)

    ' Si el periodo de sitio es 0, es que el punto está fuera de la malla. En este caso
    ' toma los valores NULOS. Si no, interpola una FT de la malla con el periodoFundamental:
    ' 1. Calcular los pesos asociados a los periodos vecinos superior e inferior (dependen del perfil
    '    del tipo de suelo)
    ' 2. Interpolación lineal entre los valores de periodo vecinos de la malla: FT = w1*FT_inf + w2*FT_sup
    If SiteEffect.PeriodoDeSitio <= 0.0# Then
      ' Punto fuera de la malla o con Ts = 0 (suelo duro)
      SiteEffect.HazNula()
      SiteEffect.TipoDeSuelo = 1

    Else
      ' Punto dentro de la malla: lee la malla y adapta a los periodos deseados
      Select Case SiteEffect.PeriodoDeSitio
        Case Is <= 0.5
          SiteEffect.TipoDeSuelo = 1

        Case Is >= 1
          SiteEffect.TipoDeSuelo = 3

        Case Else
          SiteEffect.TipoDeSuelo = 2

      End Select

      idx = mvarPeriodoFundamental.SacaIndices(P, TipoInterpolacion.ZOrderNeighbor)
      ' Recorremos todas las mallas existentes
      mvarFsSigma.Position = GetPosicionEnBytes(idx.X, idx.Y, 1, 1, 1) - 1
      br1 = New BinaryReader(mvarFsSigma)

      For iTipo = 1 To mvarNumTiposSismo
        For iNiveles = 1 To NumNiveles
          For iPeriodos = 1 To NumPeriodos
            ftLeidas(iTipo, iNiveles, iPeriodos) = br1.ReadSingle
          Next
        Next
      Next

      ' Interpola las FT para los períodos deseados
      For iTipo = 1 To mvarNumTiposSismo
        For iNiveles = 1 To NumNiveles
          For iPeriodos = 1 To nP

            idP = PeriodIndexesAndWeights(PeriodosDeseados(iPeriodos))

            element1 = ftLeidas(iTipo, iNiveles, idP.I1)
            element2 = ftLeidas(iTipo, iNiveles, idP.I2)
            newElement = element1 * idP.W1 + element2 * idP.W2
            SiteEffect.SetFTValue(iTipo, iNiveles, iPeriodos, newElement)
          Next
        Next
      Next

    End If

    Return SiteEffect


  End Function


  ''' <summary>
  ''' Devuelve el valor de una FT determinada
  ''' </summary>
  ''' <param name="Ix">Coordenada ordinal (columna)de la malla (1 to NX)</param>
  ''' <param name="Jy">Coordenada ordinal (columna)de la malla (1 to NY)</param>
  ''' <param name="iTipo">Índice del tipo de sismo</param>
  ''' <param name="iNivel">Índice del nivel de PGA</param>
  ''' <param name="iPeriodo">Índice del periodo estructural</param>
  Public Function GetFT(ByVal Ix As Integer, ByVal Jy As Integer, _
                        ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal iPeriodo As Integer) As Single
    Dim ts As Double
    ' Calculamos antes si el sitio está fuera o dentro del contorno de la malla
    ts = mvarPeriodoFundamental.GetZ(Ix, Jy)

    ' Si el sitio está fuera del contorno, la FT pasa a ser 1.0
    If ts <= 0.0# Then Return 1.0!


    ' Posición en la que está la celda indicada
    Return LeeMallaFTSinRevisar(Ix, Jy, iTipo, iNivel, iPeriodo)

  End Function


  ''' <summary>
  ''' Devuelve el valor de una FT determinada
  ''' </summary>
  ''' <param name="Site">Sitio del que se quiere obtener la FT</param>
  ''' <param name="iTipo">Índice del tipo de sismo</param>
  ''' <param name="iNivel">Índice del nivel de PGA</param>
  ''' <param name="iPeriodo">Índice del periodo estructural</param>
  ''' <remarks>Utiliza gridHeader.InsideMalla() para comprobar si está dentro del contorno</remarks>
  Public Function GetFTValue(ByVal Site As PointType, _
                        ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal iPeriodo As Integer) As Single
    Dim idx As Point

    idx = mvarPeriodoFundamental.SacaIndices(Site, TipoInterpolacion.ZOrderNeighbor)

    Return GetFT(idx.X, idx.Y, iTipo, iNivel, iPeriodo)

  End Function

  ''' <summary>
  ''' Devuelve un espectro de factores de transferencia
  ''' </summary>
  ''' <param name="Site">Punto del que se quiere obtener el espectro</param>
  ''' <param name="iTipo">Índice del tipo de sismo</param>
  ''' <param name="iNivel">Índice del nivel de PGA</param>
  Public Function GetSpectrum(ByVal Site As PointType, _
                        ByVal iTipo As Integer, ByVal iNivel As Integer) As Double() Implements IMallaEfectosSitio.GetSpectrum
    Dim i As Integer
    Dim myFT() As Double
    Dim idx As Point

    ReDim myFT(NumPeriodos)
    idx = mvarPeriodoFundamental.SacaIndices(Site, TipoInterpolacion.ZOrderNeighbor)

    ' The header test is not enough here. Cells inside the grid extent with Ts <= 0 also get a
    ' unit spectrum.
    If mvarPeriodoFundamental.GetZ(idx.X, idx.Y) <= 0.0# Then
      ' Si el sitio está fuera del contorno, el espectro de FT es un espectro unitario
      For i = 1 To NumPeriodos
        myFT(i) = 1.0#
      Next
      Return myFT
    End If


    For i = 1 To NumPeriodos
      myFT(i) = LeeMallaFTSinRevisar(idx.X, idx.Y, iTipo, iNivel, i)
    Next

    Return myFT

  End Function

  ''' <summary>
  ''' Obtiene una malla de un tipo y nivel determinado
  ''' </summary>
  ''' <param name="iTipo">Índice del tipo de sismo</param>
  ''' <param name="iNivel">Indice del nivel de Amax</param>
  ''' <param name="Periodo">Periodo al que se quiere obtener la malla</param>
  ''' <returns>La malla de FT del periodo indicado</returns>
  Public Function GetGrid(ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal Periodo As Double) As ModGRN
    Dim br As BinaryReader
    Dim ft1, ft2 As Double
    Dim isTs As Double
    Dim res As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.FT, mvarPeriodoFundamental.Nx, mvarPeriodoFundamental.Ny, _
                                   mvarPeriodoFundamental.Xlo, mvarPeriodoFundamental.Xhi, mvarPeriodoFundamental.Ylo, mvarPeriodoFundamental.Yhi, 10 ^ 20, -10 ^ 20)

    Dim idP As IndexesAndWeights
    Dim iy, ix As Integer
    Dim pos1, pos2 As Long

    ' Comprobamos si el periodo solicitado se sale del rango de periodos disponibles.
    ' En este caso se rechaza el cálculo
    If Periodo > Me.Periodo(NumPeriodos) Or Periodo < Me.Periodo(1) Then Return Nothing


    ' Abre el flujo para leer de él todas las mallas
    br = New BinaryReader(mvarFs)

    ' Calcula los dos periodos intermedios y los pesos para ponderarlos
    idP = PeriodIndexesAndWeights(Periodo)

    ' Recorremos todas las mallas existentes
    For ix = 1 To res.Nx
      For iy = 1 To res.Ny

        ' Sólo ejecuta los cálculos si el punto está dentro del contorno
        isTs = mvarPeriodoFundamental.GetZ(ix, iy)

        ' Cells whose Ts is not positive get a factor of 1.
        If isTs > 0.0# Then

          pos1 = GetPosicionEnBytes(ix, iy, iTipo, iNivel, idP.I1)
          pos2 = GetPosicionEnBytes(ix, iy, iTipo, iNivel, idP.I2)

          ' Lee las mallas y las guarda interpolando por períodos necesarios
          mvarFs.Position = pos1 - 1
          ft1 = br.ReadSingle
          mvarFs.Position = pos2 - 1
          ft2 = br.ReadSingle

          res.SetZValue(ix, iy, idP.W1 * ft1 + idP.W2 * ft2)

        Else
          res.SetZValue(ix, iy, 1)
        End If


      Next

      ' Controlar el evento
      If ix Mod 20 = 0 Then
        RaiseEvent Avance(100 * ix / res.Nx)
      End If

    Next
    RaiseEvent Avance(100)

    Return res
  End Function

  ''' <summary>
  ''' Calcula un factor de transferencia interpolado por el nivel o periodo
  ''' </summary>
  ''' <param name="Site">Punto al que se quiere calcular el FT</param>
  ''' <param name="iTipo">Índice del tipo de sismo</param>
  ''' <param name="Amax">Aceleración máxima a la que interpolar. Este debe el unidades de "g" </param>
  ''' <param name="Periodo">Periodo al intentar ajustar el FT</param>
  Public Function GetFTInterLevelAndPeriod(ByVal Site As PointType, _
                                           ByVal iTipo As Integer, _
                                           ByVal Amax As Double, _
                                           ByVal Periodo As Double) As Single Implements IMallaEfectosSitio.GetFTInterLevelAndPeriod
    Dim idP, idA As IndexesAndWeights

    ' Si el punto está fuera de la malla el FT es la unidad
    If Not ContainsSite(Site) Then Return 1.0


    ' Siempre y cuando el punto caiga dentro de la malla buscamos los índices y los pesos
    idP = PeriodIndexesAndWeights(Periodo)

    ' Ahora, en función del nivel de Amax que se está utilizando calcula los periodos mas idóneos
    idA = AccelerationIndexesAndWeights(Amax)

    Dim f11, f12, f21, f22 As Double


    ' This is bilinear interpolation, and each term's weight is the product of its level and
    ' period weights. With level weights 0.25/0.75 and period weights 0.6/0.4, the four weights
    ' are 0.15, 0.10, 0.45 and 0.30, which sum to 1. Each GetFTValue call seeks the file again.
    f11 = GetFTValue(Site, iTipo, idA.I1, idP.I1) * idA.W1 * idP.W1
    f12 = GetFTValue(Site, iTipo, idA.I1, idP.I2) * idA.W1 * idP.W2

    f21 = GetFTValue(Site, iTipo, idA.I2, idP.I1) * idA.W2 * idP.W1
    f22 = GetFTValue(Site, iTipo, idA.I2, idP.I2) * idA.W2 * idP.W2

    Return f11 + f12 + f21 + f22

  End Function

  ''' <summary>
  ''' Interpola linealmente ft
  ''' </summary>
  ''' <param name="Site">Punto donde se quiere calcular</param>
  ''' <param name="iTipo">Tipo de sismo</param>
  ''' <param name="Amax">Aceleracion maxima</param>
  ''' <param name="iPeriod">Periodo</param>
  Public Function getFTInterLevel(ByVal Site As PointType, _
                                           ByVal iTipo As Integer, _
                                           ByVal Amax As Double, _
                                           ByVal iPeriod As Integer) As Single Implements IMallaEfectosSitio.getFTInterLevel
    Dim idA As IndexesAndWeights


    ' Si el punto está fuera de la malla el FT es la unidad
    If Not ContainsSite(Site) Then Return 1.0


    ' Ahora, en función del nivel de Amax que se está utilizando calcula los periodos mas idóneos
    idA = AccelerationIndexesAndWeights(Amax)

    Dim f1, f2 As Double

    ' Only the level is interpolated here. iPeriod must be a stored period index from 1 to
    ' NumPeriodos.
    f1 = GetFTValue(Site, iTipo, idA.I1, iPeriod) * idA.W1
    f2 = GetFTValue(Site, iTipo, idA.I2, iPeriod) * idA.W2

    Return (f1 + f2)

  End Function

  ''' <summary>
  ''' Lee de la malla el valor de una FT sin comprobar si el sitio está dentro del contorno
  ''' </summary>
  Private Function LeeMallaFTSinRevisar(ByVal Ix As Integer, ByVal Jy As Integer, _
                                        ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal iPeriodo As Integer) As Single
    Dim br As BinaryReader
    Dim pos As Long = GetPosicionEnBytes(Ix, Jy, iTipo, iNivel, iPeriodo)

    ' A new reader is created on each call, and Position is set just before the single read.
    br = New BinaryReader(mvarFs)
    mvarFs.Position = pos - 1
    Return br.ReadSingle

  End Function


  ''' <summary>
  ''' Obtiene el índice de la matriz de niveles que corresponde a un Amax
  ''' </summary>
  ''' <param name="Amax">Aceleración máxima en unidades de "g"</param>
  Private Function GetIndiceNivel(ByVal Amax As Double) As Integer
    Dim i As Integer

    ' Below the first level, index 1 is used.
    If Amax <= mvarNivelAcel(1) Then
      Return 1
    ElseIf Amax >= mvarNivelAcel(NumNiveles) Then
      ' La 9ª columna de datos se duplica con la 10ª
      Return NumNiveles - 1
    Else
      ' Levels must be ascending. A NaN Amax fails every comparison and reaches the throw.
      For i = 2 To NumNiveles
        If mvarNivelAcel(i) >= Amax Then Return i
      Next
    End If

    Throw New IndexOutOfRangeException

  End Function

  ''' <summary>
  ''' Obtiene el índice de la matriz de periodos que corresponde a un Periodo (>1)
  ''' </summary>
  ''' <param name="T">Periodo en s</param>
  Private Function GetIndicePeriodo(ByVal T As Double) As Integer
    Dim i As Integer

    ' Returning 2 makes the bracket periods 1 and 2, so GetIndicePeriodo never yields I1 = I2 when
    ' there are two or more periods.
    If T <= mvarPeriodos(1) Then
      ' Sólo debe ocurrir cuando pasamos los periodos deseados
      Return 2
    ElseIf T >= mvarPeriodos(NumPeriodos) Then
      Return NumPeriodos
    Else
      ' Periods must be ascending. A NaN period fails every comparison and reaches the throw.
      For i = 2 To NumPeriodos
        If mvarPeriodos(i) >= T Then Return i
      Next
    End If

    Throw New IndexOutOfRangeException

  End Function

  ''' <summary>
  ''' Calcula los índices de periodo superior e inferior y los pesos asociados a cada uno
  ''' </summary>
  ''' <param name="Periodo">Periodo estructural en s</param>
  Private Function PeriodIndexesAndWeights(ByVal Periodo As Double) As IndexesAndWeights
    Dim res As New IndexesAndWeights

    ' With a single period both indexes are 1, and the two halves add back to that period's value.
    If NumPeriodos = 1 Then
      res.I1 = 1
      res.I2 = 1
      res.W1 = 0.5
      res.W2 = 0.5
      Return res
    End If

    ' En función de logTs vemos cuales son los períodos más apropiados
    res.I2 = GetIndicePeriodo(Periodo)
    res.I1 = System.Math.Max(res.I2 - 1, 1)

    If res.I1 = res.I2 Then
      res.W1 = 0.5
      res.W2 = 0.5
    Else
      ' Linear weights: with periods 0.2 and 0.5 and T = 0.3, W1 = 0.2 / 0.3 = 0.667 and W2 =
      ' 0.333. Below the first period or above the last, the weights fall outside [0, 1] and the
      ' result is extrapolated. For example, periods 0.1 and 0.2 with T = 0.05 give W1 = 1.5 and
      ' W2 = -0.5.
      res.W1 = (Me.Periodo(res.I2) - Periodo) / (Me.Periodo(res.I2) - Me.Periodo(res.I1))
      res.W2 = 1 - res.W1
    End If

    Return res
  End Function

  ''' <summary>
  ''' Calcula los índices de nivel inferior y superior, y sus pesos, para un Amax
  ''' </summary>
  ''' <param name="Amax">Nivel de aceleración, en unidades de "g"</param>
  Private Function AccelerationIndexesAndWeights(ByVal Amax As Double) As IndexesAndWeights
    Dim res As New IndexesAndWeights

    If NumNiveles = 1 Then
      res.I1 = 1
      res.I2 = 1
      res.W1 = 0.5
      res.W2 = 0.5
      Return res
    End If

    ' Calcula los niveles de A más apropiados
    res.I2 = GetIndiceNivel(Amax)
    res.I1 = System.Math.Max(res.I2 - 1, 1)

    ' I1 = I2 only when Amax is at or below the first level. The 0.5/0.5 weights then return the
    ' first-level value.
    If res.I1 = res.I2 Then
      res.W1 = 0.5
      res.W2 = 0.5
    Else
      ' For example, levels 0.1 and 0.3 with Amax = 0.15 give W1 = 0.75 and W2 = 0.25.
      res.W1 = (NivelAcel(res.I2) - Amax) / (NivelAcel(res.I2) - NivelAcel(res.I1))
      res.W2 = 1 - res.W1
    End If

    Return res
  End Function


  Public Overloads Function GetPosicionEnBytes( _
  ByVal Ix As Integer, ByVal Jy As Integer, _
  ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal iPeriodo As Integer) As Long

    Dim ssize As Long
    Dim s1 As Long
    Dim nn As Integer

    ' Values per cell record: one 4-byte Single for each type, level and period. For example, 2
    ' types × 3 levels × 4 periods gives 24 values, or 96 bytes per cell.
    ssize = CLng(NumTipos * NumNiveles * NumPeriodos)

    ' Salta hasta la malla de la celda indicada
    nn = (Jy - 1) * mvarPeriodoFundamental.Nx + (Ix - 1)
    s1 = nn * ssize
    s1 += (iTipo - 1) * NumNiveles * NumPeriodos
    s1 += (iNivel - 1) * NumPeriodos
    s1 += (iPeriodo - 1)
    ' The offset is 1-based, so callers subtract 1 before setting Position. With the 2×3×4 example
    ' the header is 12 + (4 + 3) × 8 = 68 bytes. Cell Ix=2, Jy=1 at type 1, level 1, period 1
    ' gives nn = 1, s1 = 24, and 24 × 4 + 68 + 1 = 165.
    s1 = s1 * 4 + HeaderLengthInBytes + 1

    Return s1

  End Function

  ''' <summary>
  ''' Returns the same value as GetTs: 0 outside the grid extent.
  ''' </summary>
  Public ReadOnly Property PeriodoDeSitio(ByVal posicion As PointType) As Double Implements IMallaEfectosSitio.PeriodoDeSitio
    Get
      If mvarPeriodoFundamental.InsideGrid(posicion) Then
        Return mvarPeriodoFundamental.GetZValue(posicion, TipoInterpolacion.Log10ZLinXY)
      Else
        Return 0
      End If
    End Get
  End Property

End Class
