Public Class Visualizar_Reservas

    ''' <summary>
    ''' ControlBox is off, so this button is the form's own close control.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
