Imports System.IO.Compression

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' El servidor FTP de prueba: python3-pyftpdlib de Debian, en la direccion, puerto y usuario de App.config,
' con la clave dada (la de App.config si no se da), sirviendo una carpeta nueva.
Public Class ServidorFTP
    Implements IDisposable
    Public ReadOnly Carpeta As String = NuevaCarpeta()
    Private ReadOnly Proceso As Process

    Public Sub New(Optional ByVal Clave As String = Nothing)
        Dim Config As Specialized.NameValueCollection = Configuration.ConfigurationManager.AppSettings
        Dim Direccion() As String = Split(Config("ServidorFTP"), ":")
        Proceso = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("-m pyftpdlib -i {0} -p {1} -u {2} -P ""{3}"" -d {4}", Direccion(0), Direccion(1), Config("UsuarioFTP"), If(Clave, Config("ClaveFTP")), Carpeta)) With {.UseShellExecute = False})
        For Intento As Integer = 1 To 100
            Try
                Using Conexion As New Net.Sockets.TcpClient(Direccion(0), CInt(Direccion(1)))
                End Using
                Exit Sub
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Proceso.Kill()
        Proceso.WaitForExit()
    End Sub
End Class

' Contesta en orden los MsgBox que abre el programa, con las respuestas dadas.
Public Class Contestador
    Implements IDisposable
    Private WithEvents Reloj As New Windows.Forms.Timer With {.Interval = 200}
    Private ReadOnly Respuestas As Queue(Of DialogResult)

    Public Sub New(ByVal ParamArray Respuestas() As DialogResult)
        Me.Respuestas = New Queue(Of DialogResult)(Respuestas)
        Reloj.Start()
    End Sub

    Public ReadOnly Property Pendientes As Integer
        Get
            Return Respuestas.Count
        End Get
    End Property

    Private Sub Reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Reloj.Tick
        Dim Caja As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.GetType().Name = "MessageBoxForm" And F.Visible)
        If Caja IsNot Nothing And Respuestas.Count > 0 Then Caja.DialogResult = Respuestas.Dequeue()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Reloj.Dispose()
    End Sub
End Class

Public Module Ayudantes
    ' Una carpeta temporal nueva, terminada en separador como DirTmp y DirAct
    Public Function NuevaCarpeta() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName & Path.DirectorySeparatorChar
    End Function

    ' Una actualización con un archivo arriba y otro en una subcarpeta
    Public Sub CrearZIP(ByVal Archivo As String)
        Using Zip As ZipArchive = ZipFile.Open(Archivo, ZipArchiveMode.Create)
            For Each Entrada As String In {"LEEME.txt", "sub/datos.txt"}
                Using Escritor As New StreamWriter(Zip.CreateEntry(Entrada).Open())
                    Escritor.Write("contenido de " & Entrada)
                End Using
            Next
        End Using
    End Sub
End Module
