' Collects drawing helpers for Windows Forms: RGB and HSV colour structures whose setters clamp
' their values, with conversion and linear blending between them, rounding casts to Point, and
' routines that draw lines, polylines, crosses, polygons and images either on a PictureBox or
' straight on a Bitmap. Each PictureBox routine first calls ImageInPBox so the control holds a
' Bitmap to draw on, then opens a short-lived Graphics on it; most of them call Invalidate
' afterwards so the control repaints, while the Bitmap overloads leave repainting to the caller.
' HSVtoRGB and TransitionHSV feed Image_withVariation, which paints a horizontal colour scale.
' Image_showVariation builds a same-sized overlay marking one value on that scale.
' ImageToImagePlusSwap replaces one key colour in an image with a background composed behind it.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Module Drawer

#Region "Class Types"

    ''' <summary>
    ''' Colour with each component held in 0..255: the property setters clamp, so New RGB(300, -5,
    ''' 10) stores 255, 0, 10.
    ''' </summary>
    Public Structure RGB
        Private _R As Integer
        Private _G As Integer
        Private _B As Integer

        Public Sub New(Red As Integer, Green As Integer, Blue As Integer)
            R = Red
            G = Green
            B = Blue
        End Sub

        ''' <summary>
        ''' Writes the fields directly and skips clamping; only the presence of the flag picks this
        ''' overload, and its value is ignored. Callers must pass values already in 0..255, as
        ''' HSVtoRGB does, or Color.FromArgb in RGBtoColor will throw later.
        ''' </summary>
        Public Sub New(Red As Integer, Green As Integer, Blue As Integer, NoChek As Boolean)
            _R = Red
            _G = Green
            _B = Blue
        End Sub


        Private Function CheckValue(value As Integer) As Integer
            If value < 0 Then
                Return 0
            ElseIf value > 255 Then
                Return 255
            Else
                Return value
            End If
        End Function

        Public Property R As Integer
            Set(value As Integer)
                _R = CheckValue(value)
            End Set
            Get
                Return _R
            End Get
        End Property

        Public Property G As Integer
            Set(value As Integer)
                _G = CheckValue(value)
            End Set
            Get
                Return _G
            End Get
        End Property

        Public Property B As Integer
            Set(value As Integer)
                _B = CheckValue(value)
            End Set
            Get
                Return _B
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' The setters clamp hue to 0..360 and saturation and value to 0..100. defined is set only by
    ''' the constructor, so a default HSV, or one filled only through its properties as
    ''' TransitionHSV does, reports IsEmpty as True.
    ''' </summary>
    Public Structure HSV
        Private _H As Integer
        Private _S As Integer
        Private _V As Integer
        Private defined As Boolean 'Definido

        Public Sub New(Hue As Integer, Sat As Integer, Val As Integer)
            H = Hue
            S = Sat
            V = Val
            defined = True
        End Sub

        Public Function IsEmpty() As Boolean
            Return Not defined
        End Function


        Public Property H As Integer
            Set(value As Integer)
                If value < 0 Then
                    value = 0
                ElseIf value > 360 Then
                    value = 360
                End If
                _H = value
            End Set
            Get
                Return _H
            End Get
        End Property

        Public Property S As Integer
            Set(value As Integer)
                If value < 0 Then
                    value = 0
                ElseIf value > 100 Then
                    value = 100
                End If
                _S = value
            End Set
            Get
                Return _S
            End Get
        End Property

        Public Property V As Integer
            Set(value As Integer)
                If value < 0 Then
                    value = 0
                ElseIf value > 100 Then
                    value = 100
                End If
                _V = value
            End Set
            Get
                Return _V
            End Get
        End Property
    End Structure


#End Region

#Region "Convert Funcs"

#Region "RGB"
    ''' <summary>
    ''' Convierte en Color
    ''' </summary>
    Public Function RGBtoColor(fromRGB As RGB) As Color
        ' Color.FromArgb with three components gives alpha 255, so the result is always opaque.
        Return Color.FromArgb(fromRGB.R, fromRGB.G, fromRGB.B)
    End Function

#End Region


#Region "HSV"
    ''' <summary>
    ''' Convierte un Color HSV en RGB
    ''' </summary>
    Public Function HSVtoRGB(fromHSV As HSV) As RGB

        Dim S As Double = fromHSV.S / 100.0 'saturation can only be between 0.0 and 1.0 
        ' Scales value from percent to 0..255 so the unit-range factors below multiply straight
        ' into component values; V 100 gives 255.
        Dim V As Double = fromHSV.V * 2.55

        Dim Rd, Gr, Bl As Double 'Red, Green and Blue components of return value

        If S = 0 Then ' Grey
            ' With no saturation all three factors are 1, so every component becomes V. For
            ' example, V 50 gives 127.5, which CInt rounds to 128.
            Rd = 1
            Gr = 1
            Bl = 1
        Else
            Dim Hd, Fr, Ps, Qs, Ts As Double
            Hd = fromHSV.H / 60 ' every sector of the color wheel is 60 degrees
            Fr = Math.Floor(Hd) ' get the integer value for the sector 
            ' Ps is the lowest factor, while Qs falls and Ts rises across a sector with the
            ' fractional hue. H 30 gives Hd 0.5, so with S 100 both Qs and Ts are 0.5.
            Ps = (1 - S)
            Qs = (1 - S * (Hd - Fr))
            Ts = (1 - S * (1 - (Hd - Fr)))

            ' Each sector puts one channel at full and one at Ps. Case Else covers sector 0 and
            ' also H 360, where Fr is 6 and the fraction is 0, so Ts equals Ps and the colour
            ' matches H 0.
            Select Case Fr
                Case 1
                    Rd = Qs : Gr = 1 : Bl = Ps
                Case 2
                    Rd = Ps : Gr = 1 : Bl = Ts
                Case 3
                    Rd = Ps : Gr = Qs : Bl = 1
                Case 4
                    Rd = Ts : Gr = Ps : Bl = 1
                Case 5
                    Rd = 1 : Gr = Ps : Bl = Qs
                Case Else
                    Rd = 1 : Gr = Ts : Bl = Ps
            End Select
        End If
        Rd = Rd * V
        Gr = Gr * V
        Bl = Bl * V

        ' Example: H 90, S 100, V 100 gives sector 1 with Qs 0.5 and Ps 0, so R 127.5, G 255, B 0.
        ' CInt rounds halves to even, so R becomes 128.
        ' Every component lies within 0..255 here, so the unchecked constructor keeps the RGB
        ' range.
        Return New RGB(CInt(Rd), CInt(Gr), CInt(Bl), True)
    End Function

    ''' <summary>
    ''' Maps value linearly from minimum..maximum onto start_p..end_p, one channel at a time, as
    ''' start + (end - start) * (value - minimum) / (maximum - minimum). Value 5 on 0..10 between H
    ''' 0 and H 120 gives 60. Values outside the range extrapolate and are then clamped by the HSV
    ''' setters. Hue is not wrapped, so going from 350 to 10 runs down through 180.
    ''' </summary>
    Public Function TransitionHSV(ByVal value As Double, ByVal minimum As Double, ByVal maximum As Double, _
                                  ByVal start_p As HSV, ByVal end_p As HSV) As HSV
        Dim dblDelta As Double = maximum - minimum
        Dim iDelta As Integer
        Dim dblCurrent As Double

        ' From here on value is the offset from minimum.
        value -= minimum

        'Actualiza H
        iDelta = end_p.H - start_p.H
        dblCurrent = iDelta * value
        ' When maximum equals minimum this division gives infinity or NaN, and the CInt below
        ' raises OverflowException.
        dblCurrent /= dblDelta
        dblCurrent += start_p.H

        ' Assigning through the function name fills the implicit return value one field at a time.
        ' CInt rounds halves to even, so 2.5 becomes 2.
        TransitionHSV.H = CInt(dblCurrent)

        'Actualiza S
        iDelta = end_p.S - start_p.S
        dblCurrent = iDelta * value
        dblCurrent /= dblDelta
        dblCurrent += start_p.S

        TransitionHSV.S = CInt(dblCurrent)

        'Actualiza V
        iDelta = end_p.V - start_p.V
        dblCurrent = iDelta * value
        dblCurrent /= dblDelta
        dblCurrent += start_p.V

        TransitionHSV.V = CInt(dblCurrent)

    End Function


#End Region

#End Region

#Region "Diferent Cast"

    ''' <summary>
    ''' Devuelve el punto redondeado
    ''' </summary>
    Public Function CastPoint(x As Single, y As Single) As Point
        ' AwayFromZero sends 2.5 to 3 and -2.5 to -3, unlike CInt's round-half-even. A coordinate
        ' beyond Integer range, or NaN, makes CInt throw, and the Catch then returns the origin.
        Try
            Return New Point(CInt(Math.Round(x, MidpointRounding.AwayFromZero)), CInt(Math.Round(y, MidpointRounding.AwayFromZero)))
        Catch ex As Exception
            Return New Point(0, 0)
        End Try
    End Function

    ''' <summary>
    ''' This overload has no Catch, so the same out-of-range or NaN inputs raise OverflowException
    ''' to the caller.
    ''' </summary>
    Public Function CastPoint(x As Double, y As Double) As Point
        Return New Point(CInt(Math.Round(x, MidpointRounding.AwayFromZero)), CInt(Math.Round(y, MidpointRounding.AwayFromZero)))
    End Function


#End Region

#Region "Pbox functions"

    ''' <summary>
    ''' After ImageInPBox, clears the whole image to white at alpha 0. FullClear first swaps in a
    ''' new bitmap sized to the control's current size, and Invalidate makes the control repaint.
    ''' </summary>
    Public Sub ClearAllPBox(ByRef PBox As PictureBox, Optional ByVal Translucido As Boolean = False, Optional FullClear As Boolean = False)
        ImageInPBox(PBox, Translucido, FullClear)
        Using G As Graphics = Graphics.FromImage(PBox.Image)
            G.Clear(Color.FromArgb(0, Color.White))
        End Using
        PBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Clear draws the segment in white instead of Lapiz, which hides it only against a white
    ''' background such as the one ImageInPBox creates when Translucido is False.
    ''' </summary>
    Public Sub DrawLine(PBox As PictureBox, P1 As Point, P2 As Point, Optional Translucido As Boolean = False,
                        Optional Clear As Boolean = False, Optional Lapiz As Pen = Nothing)

        ImageInPBox(PBox, Translucido)

        ' Pens.Black is a shared system pen, so it is used without Using; neither it nor a
        ' caller's pen is disposed here.
        If Lapiz Is Nothing Then Lapiz = Pens.Black
        Using G As Graphics = Graphics.FromImage(PBox.Image)
            If Not Clear Then
                G.DrawLine(Lapiz, P1, P2)
            Else
                G.DrawLine(Pens.White, P1, P2)
            End If
        End Using
        PBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Same drawing made straight on a Bitmap; no control is invalidated, so the caller must
    ''' refresh whatever displays it.
    ''' </summary>
    Public Sub DrawLine(InCanvas As Bitmap, P1 As Point, P2 As Point, Optional Translucido As Boolean = False, _
                        Optional Clear As Boolean = False, Optional Lapiz As Pen = Nothing)
        If Lapiz Is Nothing Then Lapiz = Pens.Black
        Using G As Graphics = Graphics.FromImage(InCanvas)
            If Not Clear Then
                G.DrawLine(Lapiz, P1, P2)
            Else
                G.DrawLine(Pens.White, P1, P2)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Covers the whole bitmap with brush, Aquamarine by default; a translucent brush blends with
    ''' the existing pixels instead of replacing them.
    ''' </summary>
    Public Sub FillImage(ByVal canvas As Bitmap, Optional ByVal brush As System.Drawing.Brush = Nothing)
        If brush Is Nothing Then
            brush = Brushes.Aquamarine
        End If
        Using graph As Graphics = Graphics.FromImage(canvas)
            With canvas
                graph.FillRectangle(brush, New Rectangle(0, 0, .Width, .Height))
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Ensures the control has an image, which is replaced when ReDoImage is set, then fills all of
    ''' that image with brush.
    ''' </summary>
    Public Sub FillPictureBox(ByVal PBox As PictureBox, Optional ByVal brush As System.Drawing.Brush = Nothing, Optional ReDoImage As Boolean = False)
        ImageInPBox(PBox, , ReDoImage)
        If brush Is Nothing Then
            brush = Brushes.Aquamarine
        End If

        With PBox
            Using graph As Graphics = Graphics.FromImage(.Image)
                With .Image
                    graph.FillRectangle(brush, New Rectangle(0, 0, .Width, .Height))
                End With
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Fills the polygon through MP on the control's image with Brocha, black by default.
    ''' </summary>
    Public Sub PaintPolygon(PBox As PictureBox, MP() As Point, Optional Translucido As Boolean = False,
                            Optional Brocha As SolidBrush = Nothing)

        ImageInPBox(PBox, Translucido)

        If Brocha Is Nothing Then Brocha = Brushes.Black

        Using G As Graphics = Graphics.FromImage(PBox.Image)
            G.FillPolygon(Brocha, MP)
        End Using
    End Sub

    Public Sub PaintPolygon(ByRef InCanvas As Bitmap, MP() As Point, Optional Brocha As SolidBrush = Nothing)
        If Brocha Is Nothing Then Brocha = Brushes.Black
        ' A Nothing canvas is left untouched.
        If Not InCanvas Is Nothing Then
            Using G As Graphics = Graphics.FromImage(InCanvas)
                G.FillPolygon(Brocha, MP)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws ImageToDraw with its top-left corner at SupIzq; anything outside the control's image
    ''' is clipped.
    ''' </summary>
    Public Sub DrawImageOnPictureBox(PBox As PictureBox, ImageToDraw As Bitmap, SupIzq As Point, Optional Translucido As Boolean = False, Optional ReDoImage As Boolean = False)
        ImageInPBox(PBox, , ReDoImage)

        Using Graph As Graphics = Graphics.FromImage(PBox.Image)
            With Graph
                ' The interpolation mode only affects the result when GDI+ scales the image while
                ' drawing it.
                .InterpolationMode = InterpolationMode.HighQualityBicubic
                .DrawImage(ImageToDraw, SupIzq)
            End With
        End Using
    End Sub

    Public Sub DrawImageOnImage(InCanvas As Bitmap, ImageToDraw As Bitmap, SupIzq As Point, Optional Translucido As Boolean = False, Optional ReDoImage As Boolean = False)
        ' Does nothing when ImageToDraw is Nothing.
        If ImageToDraw IsNot Nothing Then
            If InCanvas Is Nothing Then InCanvas = New Bitmap(ImageToDraw.Width, ImageToDraw.Height)
            Using Graph As Graphics = Graphics.FromImage(InCanvas)
                With Graph
                    .InterpolationMode = InterpolationMode.HighQualityBicubic
                    .DrawImage(ImageToDraw, SupIzq)
                End With
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws the point list MP as connected lines. With FullM set, every consecutive pair is
    ''' joined, and Cerrar adds the segment back to MP(0). Without FullM only one segment is drawn:
    ''' the last one, MP(n-1) to MP(n), or with Cerrar only the closing one, MP(n) to MP(0). For
    ''' example, three points with FullM and Cerrar both False draw just MP(1) to MP(2).
    ''' </summary>
    Public Sub DrawMatrix(PBox As PictureBox, MP() As Point, Optional ByVal FullM As Boolean = False, Optional Cerrar As Boolean = False,
                         Optional Translucido As Boolean = False, Optional Lapiz As Pen = Nothing)

        ImageInPBox(PBox, Translucido)
        If Lapiz Is Nothing Then Lapiz = Pens.Black
        Using G As Graphics = Graphics.FromImage(PBox.Image)
            If Not MP Is Nothing Then
                ' UBound is -1 for an empty array, so nothing is drawn. A single point (n 0)
                ' becomes one black pixel whatever Lapiz is.
                Dim n As Integer = UBound(MP)
                If n > 0 Then
                    If FullM Then
                        For ind As Integer = 1 To n
                            G.DrawLine(Lapiz, MP(ind - 1), MP(ind))
                        Next
                        If Cerrar Then
                            G.DrawLine(Lapiz, MP(n), MP(0))
                        End If
                    Else
                        If Not Cerrar Then
                            G.DrawLine(Lapiz, MP(n - 1), MP(n))
                        Else
                            G.DrawLine(Lapiz, MP(n), MP(0))
                        End If
                    End If
                ElseIf n = 0 Then
                    G.FillRectangle(Brushes.Black, MP(0).X, MP(0).Y, 1, 1)
                End If
            End If
        End Using
        PBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Same rules as the PictureBox overload, applied to a Bitmap; a Nothing canvas is left alone
    ''' and no control is invalidated.
    ''' </summary>
    Public Sub DrawMatrix(ByRef InCanvas As Bitmap, MP() As Point, Optional ByVal FullM As Boolean = False, Optional Cerrar As Boolean = False,
                         Optional Lapiz As Pen = Nothing)

        If Lapiz Is Nothing Then Lapiz = Pens.Black
        If Not InCanvas Is Nothing Then
            Using G As Graphics = Graphics.FromImage(InCanvas)
                If Not MP Is Nothing Then
                    Dim n As Integer = UBound(MP)
                    If n > 0 Then
                        If FullM Then
                            For ind As Integer = 1 To n
                                G.DrawLine(Lapiz, MP(ind - 1), MP(ind))
                            Next
                            If Cerrar Then
                                G.DrawLine(Lapiz, MP(n), MP(0))
                            End If
                        Else
                            If Not Cerrar Then
                                G.DrawLine(Lapiz, MP(n - 1), MP(n))
                            Else
                                G.DrawLine(Lapiz, MP(n), MP(0))
                            End If
                        End If
                    ElseIf n = 0 Then
                        G.FillRectangle(Brushes.Black, MP(0).X, MP(0).Y, 1, 1)
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Marks each point with a small plus sign made of four one-pixel arms. Lapiz2 draws the right
    ''' and lower arms and Lapiz1 the left and upper ones, so two pens give a two-tone mark. For
    ''' (10, 10) the arms reach (11, 10), (10, 11), (9, 10) and (10, 9). An empty array skips the
    ''' loop because UBound is -1.
    ''' </summary>
    Public Sub DrawMatrixAsPoint(PBox As PictureBox, MP() As Point, Optional Translucido As Boolean = False,
                                 Optional Lapiz1 As Pen = Nothing, Optional Lapiz2 As Pen = Nothing)
        ImageInPBox(PBox, Translucido)
        If Lapiz1 Is Nothing Then Lapiz1 = Pens.Black
        If Lapiz2 Is Nothing Then Lapiz2 = Pens.Black
        Using G As Graphics = Graphics.FromImage(PBox.Image)
            If Not MP Is Nothing Then
                For i As Integer = 0 To UBound(MP)
                    G.DrawLine(Lapiz2, New Point(MP(i).X + 1, MP(i).Y), New Point(MP(i).X, MP(i).Y))
                    G.DrawLine(Lapiz2, New Point(MP(i).X, MP(i).Y + 1), New Point(MP(i).X, MP(i).Y))
                    G.DrawLine(Lapiz1, New Point(MP(i).X - 1, MP(i).Y), New Point(MP(i).X, MP(i).Y))
                    G.DrawLine(Lapiz1, New Point(MP(i).X, MP(i).Y - 1), New Point(MP(i).X, MP(i).Y))
                Next
            End If
        End Using
        PBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Same marks drawn on a Bitmap; a Nothing canvas is left alone.
    ''' </summary>
    Public Sub DrawMatrixAsPoint(InCanvas As Bitmap, MP() As Point, Optional Translucido As Boolean = False,
                                 Optional Lapiz1 As Pen = Nothing, Optional Lapiz2 As Pen = Nothing)

        If Lapiz1 Is Nothing Then Lapiz1 = Pens.Black
        If Lapiz2 Is Nothing Then Lapiz2 = Pens.Black
        If Not InCanvas Is Nothing Then
            Using G As Graphics = Graphics.FromImage(InCanvas)
                If Not MP Is Nothing Then
                    For i As Integer = 0 To UBound(MP)
                        G.DrawLine(Lapiz2, New Point(MP(i).X + 1, MP(i).Y), New Point(MP(i).X, MP(i).Y))
                        G.DrawLine(Lapiz2, New Point(MP(i).X, MP(i).Y + 1), New Point(MP(i).X, MP(i).Y))
                        G.DrawLine(Lapiz1, New Point(MP(i).X - 1, MP(i).Y), New Point(MP(i).X, MP(i).Y))
                        G.DrawLine(Lapiz1, New Point(MP(i).X, MP(i).Y - 1), New Point(MP(i).X, MP(i).Y))
                    Next
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws a single point with the same four-arm mark as DrawMatrixAsPoint, then repaints the
    ''' control.
    ''' </summary>
    Public Sub DrawPointAsCross(PBox As PictureBox, Pnt As Point, Optional Translucido As Boolean = False,
                                Optional Lapiz1 As Pen = Nothing, Optional Lapiz2 As Pen = Nothing)
        ImageInPBox(PBox, Translucido)
        If Lapiz1 Is Nothing Then Lapiz1 = Pens.Black
        If Lapiz2 Is Nothing Then Lapiz2 = Pens.Black
        Using G As Graphics = Graphics.FromImage(PBox.Image)
            G.DrawLine(Lapiz2, New Point(Pnt.X + 1, Pnt.Y), New Point(Pnt.X, Pnt.Y))
            G.DrawLine(Lapiz2, New Point(Pnt.X, Pnt.Y + 1), New Point(Pnt.X, Pnt.Y))
            G.DrawLine(Lapiz1, New Point(Pnt.X - 1, Pnt.Y), New Point(Pnt.X, Pnt.Y))
            G.DrawLine(Lapiz1, New Point(Pnt.X, Pnt.Y - 1), New Point(Pnt.X, Pnt.Y))
        End Using
        PBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Gives the PictureBox a bitmap of its current size only when it has none or ReDoImage is set.
    ''' An existing image is kept, so Translucido then has no effect; one replaced by ReDoImage is
    ''' disposed. A zero width or height makes the Bitmap constructor throw.
    ''' </summary>
    Public Sub ImageInPBox(PBox As PictureBox, Optional Translucido As Boolean = False, Optional ReDoImage As Boolean = False)

        If PBox.Image Is Nothing Or ReDoImage Then
            ' A Bitmap created from a size alone is 32bpp ARGB, which the transparent clear below
            ' relies on.
            Dim bmp As New Bitmap(PBox.Width, PBox.Height)
            Using G As Graphics = Graphics.FromImage(bmp)
                If Translucido Then
                    G.Clear(Color.FromArgb(0, Color.White))
                Else
                    G.Clear(Color.White)
                End If
            End Using
            ' The new image is attached before the old one is disposed, so the control is never
            ' left holding a disposed image.
            Dim old As Image = PBox.Image
            PBox.Image = bmp
            If old IsNot Nothing Then old.Dispose()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Scales a size while keeping its aspect ratio. With ChangeWidth True, NewValue is taken as
    ''' the new height and the width is derived; with False, NewValue is the new width and the
    ''' height is derived. For example, 400x300 with NewValue 150 and ChangeWidth True gives 400*150
    ''' \ 300 = 200, so 200x150. Integer division truncates, so 401x300 also gives a width of 200.
    ''' </summary>
    Public Function ChangeSize_MaintainAspect(ActualSize As Size, NewValue As Integer, ChangeWidth As Boolean) As Size
        ' A NewValue of zero or less, or a 0x0 size, returns the size unchanged. IsEmpty is True
        ' only when both sides are zero, so a zero height with ChangeWidth True, or a zero width
        ' otherwise, reaches the division and throws DivideByZeroException.
        If NewValue > 0 AndAlso Not ActualSize.IsEmpty Then
            If ChangeWidth Then
                If NewValue = ActualSize.Height Then
                    Return ActualSize
                Else
                    ' The product is an Integer, so with VB's default overflow checking it raises
                    ' OverflowException when it exceeds Integer range, before the division brings
                    ' it back down.
                    Dim NewWidth As Integer = ActualSize.Width * NewValue
                    NewWidth = NewWidth \ ActualSize.Height
                    Return New Size(NewWidth, NewValue)
                End If
            Else
                If NewValue = ActualSize.Width Then
                    Return ActualSize
                Else
                    Dim NewHeigth As Integer = ActualSize.Height * NewValue
                    NewHeigth = NewHeigth \ ActualSize.Width
                    Return New Size(NewValue, NewHeigth)
                End If
            End If
        Else
            Return ActualSize
        End If
    End Function

    ''' <summary>
    ''' Changes TopImage in place: every pixel whose blue, green and red bytes equal SwapColor takes
    ''' the pixel at the same spot of a composite. The composite is a TopImage-sized canvas whose
    ''' four quadrants are filled with BackImage's four corner colours, with BackImage then drawn
    ''' over it at SupIzq. Where BackImage does not reach, swapped pixels take their quadrant's
    ''' corner colour. SwapColor's alpha is not compared.
    ''' </summary>
    Public Sub ImageToImagePlusSwap(BackImage As Bitmap, TopImage As Bitmap, SupIzq As Point, SwapColor As Color)
        Dim r As New Rectangle(0, 0, TopImage.Width, TopImage.Height)

        ' Each quadrant is half the size plus one, so the four fills also cover odd sizes; a width
        ' of 11 gives 6-pixel quadrants at X 0 and X 6.
        Dim Rpuro As New Rectangle(0, 0, TopImage.Width \ 2 + 1, TopImage.Height \ 2 + 1)

        Dim totalsize As Integer
        Dim totalstep As Integer
        Dim bitmapread As Integer
        Dim ultimoByte As Integer

        Dim bitmapdata1 As BitmapData
        Dim sourcethr1 As IntPtr
        Dim data1() As Byte

        Dim bitmapdata2 As BitmapData
        Dim sourcethr2 As IntPtr
        Dim data2() As Byte

        Dim red, green, blue As Byte

        Dim CompositeBitmap As Bitmap

        red = SwapColor.R
        blue = SwapColor.B
        green = SwapColor.G

        CompositeBitmap = New Bitmap(r.Width, r.Height)

        Using G As Graphics = Graphics.FromImage(CompositeBitmap)
            Dim b As New SolidBrush(BackImage.GetPixel(0, 0))
            G.FillRectangle(b, Rpuro)
            ' The quadrants are filled top-right, then bottom-left, then bottom-right, each
            ' reusing the brush set to the matching corner colour of BackImage.
            Rpuro.X = TopImage.Width \ 2 + 1
            b.Color = BackImage.GetPixel(BackImage.Width - 1, 0)
            G.FillRectangle(b, Rpuro)
            Rpuro.X = 0
            Rpuro.Y = TopImage.Height \ 2 + 1
            b.Color = BackImage.GetPixel(0, BackImage.Height - 1)
            G.FillRectangle(b, Rpuro)
            Rpuro.X = TopImage.Width \ 2 + 1
            b.Color = BackImage.GetPixel(BackImage.Width - 1, BackImage.Height - 1)
            G.FillRectangle(b, Rpuro)
            b.Dispose()


        End Using

        ' BackImage is drawn after the fills so it covers them; only the margin it leaves keeps
        ' the corner colours.
        DrawImageOnImage(CompositeBitmap, BackImage, SupIzq)


        ' bloquear el control (foreground)
        '
        bitmapdata1 = TopImage.LockBits(r, ImageLockMode.ReadWrite, TopImage.PixelFormat)
        sourcethr1 = bitmapdata1.Scan0 ' obtener la direccion inicial del control
        ' The byte walk below assumes four bytes per pixel in blue, green, red, alpha order, and
        ' the same stride in both bitmaps. TopImage must therefore be a 32bpp format, like the
        ' composite's default 32bpp ARGB.
        totalsize = Math.Abs(bitmapdata1.Stride) * TopImage.Height ' obtener el tamaño total
        ReDim data1(totalsize - 1) ' redimensionar el arreglo de bytes
        Marshal.Copy(sourcethr1, data1, 0, totalsize) '(copia el control a un arreglo de bytes

        '
        ' bloquear la imagen modificada
        '
        bitmapdata2 = CompositeBitmap.LockBits(r, ImageLockMode.[ReadOnly], CompositeBitmap.PixelFormat)
        sourcethr2 = bitmapdata2.Scan0 ' obtener la direccion inicial de la imagen
        totalstep = Math.Abs(bitmapdata2.Stride) * CompositeBitmap.Height ' obtener el tamaño total
        ReDim data2(totalstep - 1) ' redimensionar el arreglo de bytes
        Marshal.Copy(sourcethr2, data2, 0, totalstep) '(copia la imagen a un arreglo de bytes


        'Realizar la semejanza
        bitmapread = 0

        ' Stepping by 4 from 0 up to this last index lands on the blue byte of every pixel, since
        ' rows of 4-byte pixels carry no padding.
        ultimoByte = TopImage.Height * bitmapdata1.Stride - 1


        Do While bitmapread <= ultimoByte
            If data1(bitmapread) = blue Then
                If data1(bitmapread + 1) = green Then
                    If data1(bitmapread + 2) = red Then 'Cambiar color

                        ' All four bytes are copied, so a swapped pixel also takes the composite's
                        ' alpha.
                        For i As Integer = 0 To 3
                            data1(bitmapread + i) = data2(bitmapread + i)
                        Next
                    End If
                End If
            End If
            bitmapread += 4
        Loop

        ' The bytes are written back while TopImage is still locked; the UnlockBits that follows
        ' commits them to the bitmap.
        Marshal.Copy(data1, 0, sourcethr1, totalsize) ' copia el arreglo de bytes a TopImage

        ' The composite exists only for this call, so it is unlocked and disposed here.
        CompositeBitmap.UnlockBits(bitmapdata2)
        CompositeBitmap.Dispose()

        TopImage.UnlockBits(bitmapdata1)

    End Sub

    ''' <summary>
    ''' Builds a horizontal colour scale one pixel smaller than tamaño in each direction. For each
    ''' column, the value from Interpola is blended between minColor and maxColor by TransitionHSV
    ''' and converted by HSVtoRGB. Only row 0 is computed this way; every later row is a byte copy
    ''' of it.
    ''' </summary>
    Public Function Image_withVariation(tamaño As Size, minVal As Double, maxVal As Double, minColor As HSV, maxColor As HSV, Optional ByVal InterpolaLineal As Boolean = True) As Bitmap
        Dim bitmapdata1 As BitmapData = Nothing
        Dim sourcethr As IntPtr
        Dim data1() As Byte

        ' A tamaño of 1 or less on either side makes this constructor throw before the Try, so
        ' that error reaches the caller instead of producing Nothing.
        Dim ReturnValue As New Bitmap(tamaño.Width - 1, tamaño.Height - 1)
        Dim totalsize As Integer

        Dim fac As Double
        Dim hsvColor As HSV
        Dim rgbColor As RGB

        Dim bitmapread As Integer

        Try
            With ReturnValue
                ' Locking in the new bitmap's own format, 32bpp ARGB, keeps every pixel at four
                ' bytes, which the offsets below depend on.
                bitmapdata1 = .LockBits(New Rectangle(0, 0, .Width, .Height), ImageLockMode.ReadWrite, .PixelFormat)
                sourcethr = bitmapdata1.Scan0 ' obtener la direccion inicial de la imagen
                totalsize = Math.Abs(bitmapdata1.Stride) * .Height ' obtener el tamaño total
                ReDim data1(totalsize - 1) ' redimensionar el arreglo de bytes
                Marshal.Copy(sourcethr, data1, 0, totalsize) '(copia la imagen a un arreglo de bytes
            End With

            bitmapread = 0

            'Escribiendo Fila 0
            For j As Integer = 0 To ReturnValue.Width - 1
                fac = OperacionLibrary.Operacion.Interpola(ReturnValue.Width, j, minVal, maxVal, InterpolaLineal)
                hsvColor = TransitionHSV(fac, minVal, maxVal, minColor, maxColor)
                rgbColor = HSVtoRGB(hsvColor)
                ' Bytes are stored in blue, green, red, alpha order, and alpha 255 makes the scale
                ' opaque. Convert.ToByte cannot fail here because HSVtoRGB keeps its components in
                ' 0..255.
                data1(bitmapread) = Convert.ToByte(rgbColor.B)
                data1(bitmapread + 1) = Convert.ToByte(rgbColor.G)
                data1(bitmapread + 2) = Convert.ToByte(rgbColor.R)
                data1(bitmapread + 3) = Convert.ToByte(255)
                bitmapread += 4
            Next

            Dim h As Integer
            'Escribiendo Siguientes Filas
            For i As Integer = 1 To ReturnValue.Height - 1
                ' h is the start of row i, computed as Width * 4 * i, which equals the stride
                ' because 4-byte rows need no padding; a width of 100 puts row 2 at byte 800.
                h = ReturnValue.Width * 4 * i
                bitmapread = 0
                For j As Integer = 0 To ReturnValue.Width - 1
                    data1(bitmapread + h) = data1(bitmapread)
                    data1(bitmapread + 1 + h) = data1(bitmapread + 1)
                    data1(bitmapread + 2 + h) = data1(bitmapread + 2)
                    data1(bitmapread + 3 + h) = data1(bitmapread + 3)
                    bitmapread += 4
                Next
            Next
            ' The bytes are copied back while the bitmap is still locked, so UnlockBits commits
            ' them.
            Marshal.Copy(data1, 0, sourcethr, totalsize) ' copia el arreglo de bytes a la imagen

            ReturnValue.UnlockBits(bitmapdata1)
        Catch ex As Exception
            ' Any exception, for instance from minVal equal to maxVal, unlocks the bitmap if it
            ' was locked and makes the function return Nothing.
            If bitmapdata1 IsNot Nothing Then ReturnValue.UnlockBits(bitmapdata1)
            ReturnValue = Nothing
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Transparent bitmap of Image_withVariation's size with a shaded mark at the column where val
    ''' falls on the scale from minVal to maxVal (the same interpolation, solved for the column).
    ''' </summary>
    Public Function Image_showVariation(tamaño As Size, minVal As Double, maxVal As Double, val As Double, Optional ByVal InterpolaLineal As Boolean = True) As Bitmap
        Dim ReturnValue As New Bitmap(tamaño.Width - 1, tamaño.Height - 1)
        ' Interpola's result is clamped to the bitmap's columns, so a val outside minVal..maxVal
        ' marks the nearest edge.
        Dim x As Integer = Math.Max(0, Math.Min(ReturnValue.Width - 1, OperacionLibrary.Operacion.Interpola(0, ReturnValue.Width - 1, minVal, maxVal, val, InterpolaLineal)))

        Using g As Graphics = Graphics.FromImage(ReturnValue), sombra As New SolidBrush(Color.FromArgb(96, Color.Black))
            ' The shadow is 7 pixels wide, centred on x (x-3 to x+3), at alpha 96; near an edge
            ' the part outside the bitmap is clipped, and the line drawn on top marks x itself.
            g.FillRectangle(sombra, x - 3, 0, 7, ReturnValue.Height)
            g.DrawLine(Pens.Black, x, 0, x, ReturnValue.Height)
        End Using

        Return ReturnValue
    End Function

End Module
