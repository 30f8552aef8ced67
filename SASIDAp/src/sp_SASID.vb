''' <summary>
''' Splash form that animates a "Cargando" label and lets other threads set the version or show
''' messages. Load starts a half-second timer whose ticks cycle the dots. StopTimer halts that timer
''' and is reached from both KillMe and FormClosing. Cross-thread calls are re-sent through Invoke
''' so that controls are touched only on the form's own thread.
''' </summary>
Public Class sp_SASID

    Private WithEvents blinkTimer As Timer
    Private nPuntos As Int32

    Private called As Boolean

    Public Sub KillMe(ByVal sender As Object, ByVal e As EventArgs)
        'Puse esto porque en Mono una y otra vez mandaba a llamar al evento Unload
        StopTimer()
        Me.Close()
    End Sub
    Private Delegate Sub Lb_Version_Visible_CB(ByVal value As Boolean)
    Private Sub Lb_Version_Visible(ByVal value As Boolean)

        If Me.InvokeRequired Then ' the hidden label has no handle yet, so ask the form
            Dim d As New Lb_Version_Visible_CB(AddressOf Lb_Version_Visible)
            Me.Invoke(d, New Object() {value})
        Else
            Lb_Version.Visible = True
        End If
    End Sub
    Public Sub SetVersion(ByVal value As String)
        ' In VB a String compared with Nothing matches the empty string too, so "" leaves the
        ' label unchanged and hidden.
        If value <> Nothing Then
            Me.Lb_Version.Text = "Version: " & value
            Me.Lb_Version_Visible(True)
        End If
    End Sub

    Private Delegate Sub ShowMessage_CallBack(ByVal mensaje As String)
    Public Sub ShowMessage(ByVal mensaje As String)

        If Me.InvokeRequired Then
            Dim d As New ShowMessage_CallBack(AddressOf ShowMessage)
            ' Invoke blocks the caller until the message box is dismissed on the form's thread.
            Me.Invoke(d, New Object() {mensaje})
        Else
            MessageBox.Show(mensaje, "SASID")
        End If

    End Sub

    Private Sub StopTimer()
        If blinkTimer IsNot Nothing Then
            'Detenemos el timer
            blinkTimer.Stop()
            ' Clearing the field makes a second call do nothing, so KillMe followed by FormClosing
            ' stops the timer once.
            blinkTimer = Nothing
        End If
    End Sub
    Private Sub sp_SASID_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        StopTimer()
    End Sub

    Private Sub sp_SASID_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        nPuntos = 0


        blinkTimer = New Timer
        With blinkTimer
            .Interval = 500
            .Enabled = True

            Me.Cursor = Cursors.WaitCursor
            .Start()
        End With


    End Sub

    Private Sub blinkTimer_Tick(sender As Object, e As System.EventArgs) Handles blinkTimer.Tick
        nPuntos += 1
        ' Traced from 0, the ticks show 1, 2 and 3 dots. Then the reset to -1 makes the next tick
        ' show none, so the cycle repeats every four ticks (2 seconds).
        Lb_Prog.Text = "Cargando " & StrDup(nPuntos, ".")
        If (nPuntos > 2) Then
            nPuntos = -1
        End If
        If Not called Then
            called = True
        End If
    End Sub
End Class
