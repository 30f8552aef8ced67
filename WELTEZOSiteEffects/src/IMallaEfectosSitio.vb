Imports WELTEZO.FileTypes
Imports Crisis.Geometry

''' <summary>
''' A grid of site effects: a site-period grid (.grd) and the transfer functions of its cells (.ft).
''' Periods and levels are 1-based.
''' </summary>
Public Interface IMallaEfectosSitio
    ReadOnly Property ArchivoBase() As String
    ReadOnly Property HeaderLengthInBytes() As Integer
    ReadOnly Property MyGridHeader() As GridHeader
    ReadOnly Property NumPeriodos() As Integer
    ReadOnly Property NumTipos() As Integer
    ''' <summary>
    ''' Default makes m(i) read as m.Periodo(i); the index is 1-based, so m(1) is the first period.
    ''' </summary>
    Default ReadOnly Property Periodo(ByVal index As Integer) As Double
    ReadOnly Property NivelAcel(ByVal index As Integer) As Double
    ReadOnly Property PeriodoDeSitio(ByVal posicion As PointType) As Double
    Function ContainsSite(ByVal Site As PointType) As Boolean
    Function GetTs(ByVal P As PointType) As Double
    ''' <summary>
    ''' The result is read through IREfectosSitio.GetAmplitude, whose period index defaults to 1 and
    ''' whose acceleration level defaults to 0.
    ''' </summary>
    Function GetSiteEffectsFromGrid(ByVal P As PointType, ByVal PeriodosDeseados() As Double) As IREfectosSitio
    Function GetSigmas(ByVal P As PointType, ByVal PeriodosDeseados() As Double) As IREfectosSitio
    Function GetSpectrum(ByVal Site As PointType, ByVal iTipo As Integer, ByVal iNivel As Integer) As Double()
    ''' <summary>
    ''' Takes the period itself as a Double, whereas getFTInterLevel takes a 1-based period index;
    ''' both return Single, while GetSpectrum returns Double values.
    ''' </summary>
    Function GetFTInterLevelAndPeriod(ByVal Site As PointType, ByVal iTipo As Integer, ByVal Amax As Double, ByVal Periodo As Double) As Single
    Function getFTInterLevel(ByVal Site As PointType, ByVal iTipo As Integer, ByVal Amax As Double, ByVal iPeriod As Integer) As Single
End Interface
