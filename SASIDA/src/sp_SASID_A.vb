' Splash form that animates a "Cargando" label while the application loads. A 500 ms timer cycles
' the label through zero to three dots. Holding Shift at load sets a shared flag exposed through
' Dev. The timer is stopped and released when the form closes.
Imports System.Windows.Forms.Application
Imports System.Threading
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Public Class sp_SASID_A
    Private WithEvents blinkTimer As System.Windows.Forms.Timer
    Dim nPuntos As Integer
    ''' <summary>
    ''' Shared, so Dev is readable without an instance. It is set only in the Load handler and never
    ''' cleared here.
    ''' </summary>
    Private Shared setDev As Boolean

    Public Shared ReadOnly Property Dev As Boolean
        Get
            Return setDev
        End Get
    End Property

    Private Sub StopTimer()
        If blinkTimer IsNot Nothing Then
            ' Stopping and dropping the timer ensures no Tick runs after the form starts closing.
            blinkTimer.Stop()
            blinkTimer = Nothing
        End If
    End Sub

    Private Sub sp_SASID_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        StopTimer()
    End Sub

    Private Sub sp_SASID_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ModifierKeys must equal Shift exactly. Shift held together with another modifier fails
        ' this test, though ShiftHeld can still set the flag.
        If ModifierKeys = Keys.Shift OrElse My.Application.ShiftHeld Then
            setDev = True
        End If

        nPuntos = 0
        blinkTimer = New System.Windows.Forms.Timer()
        With blinkTimer
            .Interval = 500
            .Enabled = True
            Cursor = Cursors.WaitCursor
            .Start()
        End With
    End Sub
    Private Sub blinkTimer_Tick(sender As Object, e As EventArgs) Handles blinkTimer.Tick

        ' nPuntos runs 1, 2, 3, then resets to -1, so the next tick gives 0 and StrDup returns no
        ' dots. One full cycle is four ticks, or 2 s.
        nPuntos = nPuntos + 1
        Lb_Prog.Text = "Cargando " + StrDup(nPuntos, ".")

        If nPuntos > 2 Then nPuntos = -1
    End Sub

End Class
