Option Compare Text
#Region "Imports"

Imports System.Security

#End Region

Public Class Ppal


    ''' <summary>
    ''' Class mode needs the PIN and ID, so these fields show here; the designer hides them with
    ''' practice preselected.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        'Pasa
        txtPin.Visible = True
        lblPin.Visible = True
        lblDocId.Visible = True
        txtDocId.Visible = True
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        'Pasa
        txtPin.Visible = False
        lblPin.Visible = False
        lblDocId.Visible = False
        txtDocId.Visible = False
    End Sub

    Private Sub cmbIngresar_Click(sender As Object, e As EventArgs) Handles cmbIngresar.Click
        'PRE: Que hacer cuando el botón Ingresar es presionado

        If RadioButton1.Checked Then
            'El estudiante asiste a una práctica libre
            Metodo = 1
        ElseIf RadioButton2.Checked Then
            'Debe entrar a la aplicación usando la misma PIN entregada por el profesor. 
            Metodo = 2
            Pin = Trim(txtPin.Text) '"22046_31511_AA203_2"
            PinTurno = Mid(Pin, 1, 5) 'Turno
            ' InStr starts at position 7, so the turno segment must be exactly five characters
            ' long.
            PinEquipo = Mid(Pin, InStr(7, Pin, "_") + 1, Len(Pin)) 'Bloque 31-Piso AA-Sala 20-Equipo 3
            PinSala = Mid(PinEquipo, 5, 3) 'Sala
            PinBloque = Mid(PinEquipo, 2, 2) 'Bloque
            PinEquipo = Mid(PinEquipo, 9, 2)
            ' This runs last because the lines above read the whole PIN. It keeps the text between
            ' the first two underscores, e.g. 31511.
            Pin = Mid(Pin, InStr(1, Pin, "_") + 1, Math.Max(0, InStr(7, Pin, "_") - 1 - InStr(1, Pin, "_"))) 'DocID
            PinDocId = Trim(txtDocId.Text)
        End If

        Form1.Show()
        Visible = False

    End Sub

    Private Sub Ppal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Pre: Que hacer cuando cargue el formualrio

        'CERRAR TODAS LAS APLICACIONES DE ANYDESK
        RunCommandCom("taskkill /im anydesk.exe && exit", "", True)
        RunCommandCom("taskkill /im anydesk.exe && exit", "", True)
        RunCommandCom("taskkill /im anydesk.exe && exit", "", True)
        KillCMD()

        'DESPUES DE ESPERAR 3 SEGUNDOS, INICIAR EL CLIENTE MODIFICADO DE ANYDESK
        System.Threading.Thread.Sleep(3000)

        Dim ProgramPath As String = Application.StartupPath & "\AnyDesk.exe"
        ' The path is quoted so a startup folder with spaces stays one argument.
        RunCommandCom("""" & ProgramPath & """", "", True)

        System.Threading.Thread.Sleep(3000)

    End Sub
End Class
