' Adds to the main form a coordinate text box field, a helper that finds the innermost focused
' control, and a switch that shows or hides two menu items.
Imports System.ComponentModel
Imports NorvaDex.Montana
Imports NorvaDex.Geodesia
Imports NorvaDex.Reltopocart
Imports NorvaDex.Topografia
Imports NorvaDex.Geodesia.WGS84
Imports NorvaDex.Version
Imports DrawerLibrary
Imports MapViewerLibrary
Imports NorvaDex.Encriptación
Imports NorvaDex
Imports System.Drawing.Imaging
Imports SASID_A.Idioma
Imports System.Web
Imports DecimalTextBox
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports FastGraphCtrl
Imports System.Data.SqlClient
Imports FastGrahicLibrary


Partial Public Class SASID_A
    Inherits System.Windows.Forms.Form


    Private WithEvents v_CoordTxt As CoordTextBox

    ''' <summary>
    ''' Follows ActiveControl down through nested containers until reaching a non-container. Because
    ''' ctr is ByRef, the caller's variable ends up as that result too. If any container has no
    ''' active control, the result is Nothing.
    ''' </summary>
    Private Function FindCtrlFocus(ByRef ctr As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim container As System.Windows.Forms.ContainerControl = TryCast(ctr, System.Windows.Forms.ContainerControl)
        Do While container IsNot Nothing
            ctr = container.ActiveControl
            container = TryCast(ctr, System.Windows.Forms.ContainerControl)
        Loop
        Return ctr
    End Function

    ''' <summary>
    ''' Flag controls the visibility of both menu items together.
    ''' </summary>
    Private Sub AllowAdvanceOptions(ByVal Flag As Boolean)
        Tsm_02_InterBi.Visible = Flag
        Tsm_02_Compara.Visible = Flag
    End Sub
End Class
