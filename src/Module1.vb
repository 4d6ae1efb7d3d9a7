Imports System.Security


Module Module1
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 481 by 16 entries.
    ''' </summary>
    Public Datos(480, 15) As String
    Public Completo As Integer, I As Integer, NroCedulas As Integer, DosPuntos As Integer, Captura As Boolean
    Public Texto As String
    Public DocId As String, Nombres As String, Apellidos As String
    Public Dpto As String, Muni As String, NomPto As String, DirPto As String, Pin As String
    Public PinBloque As String, PinSala As String, PinEquipo As String, PinLocal As String
    Public PinDocId As String, PinTurno As String
    Public Metodo As Integer 'Usado para saber si ingresó como práctica o con la clave del profesor.

    Public Sub KillCMD()
        ' This ends every cmd.exe by image name, including shells left open by /K.
        RunCommandCom("TASKKILL /IM cmd.exe && exit", "", True)
    End Sub

    ''' <summary>
    ''' Permanent picks /K, which keeps the shell open after the command. Close only frees the
    ''' handle; it neither waits for cmd nor ends it.
    ''' </summary>
    Public Sub RunCommandCom(ByVal command As String, ByVal arguments As String, ByVal permanent As Boolean)
        Dim p As Process = New Process()
        Dim pi As ProcessStartInfo = New ProcessStartInfo()
        pi.Arguments = " " + If(permanent = True, "/K", "/C") + " " + command + " " + arguments
        pi.FileName = "C:\WINDOWS\system32\cmd.exe"
        p.StartInfo = pi
        p.Start()
        p.Close()
    End Sub

    ''' <summary>
    ''' Both clears start without waiting, so they may run at the same time.
    ''' </summary>
    Public Sub EliminarTemporales()
        'Limpiar el caché de IE
        Process.Start("rundll32.exe", "InetCpl.cpl,ClearMyTracksByProcess 8")
        'Eliminar todos los fichros del IE
        Process.Start("rundll32.exe", "InetCpl.cpl,ClearMyTracksByProcess 4351")
    End Sub

    Public Function ArchivosIdenticos(ByVal Archivo1 As Object, ByRef MD5Archivo1 As Object) As Boolean
        ' Compara Dos archivos uno de ellos en un string y devuelve true o false, si es el mismo md5 o no
        ArchivosIdenticos = False
        Dim md5 As Security.Cryptography.MD5CryptoServiceProvider
        Dim archivo As IO.FileStream
        If My.Computer.FileSystem.FileExists(Archivo1) Then
            md5 = New Security.Cryptography.MD5CryptoServiceProvider()
            archivo = New IO.FileStream(Archivo1, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
            md5.ComputeHash(archivo)
            archivo.Close()
            Dim hash() As Byte
            hash = md5.Hash
            Dim str As New System.Text.StringBuilder
            For Each h As Byte In hash
                ' X1 sets a minimum of one digit, so byte 0x0A gives "A", not "0A". The expected
                ' text must be built the same way.
                str.Append(String.Format("{0:X1}", h))
            Next
            Dim MD5Texto As String
            MD5Texto = str.ToString
            If MD5Texto = MD5Archivo1 Then
                ArchivosIdenticos = True
            Else
                ArchivosIdenticos = False
                Exit Function
            End If
        End If
    End Function


End Module
