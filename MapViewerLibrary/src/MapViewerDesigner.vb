Imports System.Windows.Forms.Design

''' <summary>
''' Design-time support for the map control, adding nothing beyond ControlDesigner.
''' </summary>
Public Class MapViewerDesigner
    Inherits ControlDesigner
    Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        MyBase.Initialize(component) ' to get a reference to the component
    End Sub

End Class
