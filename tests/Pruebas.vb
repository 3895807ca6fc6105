Imports ActEVSAVAN.Utilities.FTP

Public Class Pruebas
    Private ReadOnly Separador As Char = Path.DirectorySeparatorChar

    <Fact>
    Public Sub Download_BajaElArchivoPorBloquesYNoReemplazaSinPermiso()
        Using Servidor As New ServidorFTP()
            ' Upper bound 100000 makes 100001 bytes. That is more than 12 blocks of 8192 (98304),
            ' so the download needs several reads plus a partial one.
            Dim Datos(100000) As Byte
            ' Seed 1 makes the content the same on every run.
            Call New Random(1).NextBytes(Datos)
            File.WriteAllBytes(Servidor.Carpeta & "datos.bin", Datos)
            Dim Config As Specialized.NameValueCollection = Configuration.ConfigurationManager.AppSettings
            Dim Cliente As New FTPclient(Config("ServidorFTP"), Config("UsuarioFTP"), Config("ClaveFTP"))
            Dim Recibidos As Integer, Terminada As Boolean
            ' Keeps only the last report, which equals the full length because the event carries a
            ' cumulative total.
            AddHandler Cliente.Recibido, Sub(Bytes) Recibidos = Bytes
            AddHandler Cliente.FinDescarga, Sub() Terminada = True
            ' Single also checks that the listing holds exactly one file.
            Dim Arc As FTPfileInfo = Cliente.ListDirectoryDetail("/").Single()
            Dim Local As String = NuevaCarpeta() & Arc.Filename
            Assert.Equal(Datos.Length, Arc.Size)

            Assert.True(Cliente.Download(Arc, Local, True))
            Assert.Equal(Datos, File.ReadAllBytes(Local))
            Assert.Equal(Datos.Length, Recibidos)
            Assert.True(Terminada)

            ' Replaced content proves the next call with PermitOverwrite False writes nothing.
            File.WriteAllText(Local, "anterior")
            Assert.False(Cliente.Download(Arc, Local, False))
            Assert.Equal("anterior", File.ReadAllText(Local))
        End Using
    End Sub

    <Fact>
    Public Sub FormatearSTR_ParteEnLosEspaciosSinPasarDelAncho()
        ' With width 8, "uno dos tres" (12 characters) breaks after "uno dos" (7). The line break
        ' in the input always starts a new line.
        Assert.Equal("uno dos" & vbCrLf & "tres" & vbCrLf & "cuatro" & vbCrLf & "cinco", FormatearSTR("uno dos tres" & vbCrLf & "cuatro cinco", 8))
        ' A word longer than the width is never cut. "/una/ruta/larga" stands alone on its own
        ' line.
        Assert.Equal("a" & vbCrLf & "/una/ruta/larga" & vbCrLf & "b", FormatearSTR("a /una/ruta/larga b", 5))
    End Sub

    <Fact>
    Public Sub UnZip_ExtraeLasSubcarpetasYFallaConLoQueNoEsZIP()
        Dim Carpeta As String = NuevaCarpeta()
        CrearZIP(Carpeta & "act.zip")
        ' The destination folder does not exist yet, and extraction creates it along with "sub".
        Assert.True(UnZip(Carpeta & "act.zip", Carpeta & "destino"))
        Assert.Equal("contenido de sub/datos.txt", File.ReadAllText(Path.Combine(Carpeta, "destino", "sub", "datos.txt")))

        File.WriteAllText(Carpeta & "no.zip", "no es un zip")
        ' A fresh destination keeps the failure due only to the invalid archive.
        Assert.False(UnZip(Carpeta & "no.zip", Carpeta & "destino2"))
    End Sub

    <Fact>
    Public Sub AlAbrir_OfreceLaActualizacionDelServidor()
        Using Servidor As New ServidorFTP(), Forma As New frmUnica
            CrearZIP(Servidor.Carpeta & "EVSAVAN-ACT.zip")
            Forma.Show()
            Assert.Contains("EVSAVAN-ACT.zip", Forma.rtbInfoAct.Text)
            ' The text must show the archive's exact size followed by " bytes".
            Assert.Contains(New FileInfo(Servidor.Carpeta & "EVSAVAN-ACT.zip").Length & " bytes", Forma.rtbInfoAct.Text)
            Assert.True(Forma.btIniciar.Enabled)
        End Using
    End Sub

    <Theory>
    <InlineData("otra clave", "EVSAVAN-ACT.zip", "No se pudo conectar")>
    <InlineData(Nothing, "LEEME.txt", "No hay actualizaciones")>
    Public Sub AlAbrir_SinConexionOSinActualizacion_NoDejaIniciarYCancelarCierra(ByVal Clave As String, ByVal Archivo As String, ByVal Mensaje As String)
        Using Servidor As New ServidorFTP(Clave)
            File.WriteAllText(Servidor.Carpeta & Archivo, "x")
            ' Not in a Using block, because the test expects the cancel button to dispose the
            ' form.
            Dim Forma As New frmUnica
            Forma.Show()
            Assert.False(Forma.btIniciar.Enabled)
            Assert.StartsWith(Mensaje, Forma.lbMensaje.Text)
            Forma.btCancelar.PerformClick()
            Assert.True(Forma.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub BuscarAPP_HallaLaVentanaDeEVSAVANGISMientrasEstaAbierta()
        Dim Ventana As New Form With {.Text = "EVSAVAN-GIS 2.0"}
        Ventana.Show()
        ' The title prefix "EVSAVAN-GIS" must match the window titled "EVSAVAN-GIS 2.0".
        Dim Aplicativo As APLI_EJEC = BuscarAPP("EVSAVAN-GIS", "", -1)
        Assert.True(Aplicativo.Handle > 0)
        Assert.Equal("EVSAVAN-GIS 2.0", Aplicativo.Caption)
        Ventana.Close()
        ' Once the window is closed, the test expects -1, the same value passed as the last
        ' argument.
        Assert.Equal(-1, BuscarAPP("EVSAVAN-GIS", "", -1).Handle)
    End Sub

    <Fact>
    Public Sub Iniciar_DescargaDescomprimeYReemplazaLosArchivos()
        ' Contestador answers the first message box with Yes and the second with No. Pendientes 0
        ' later confirms that both boxes appeared.
        Using Servidor As New ServidorFTP(), Contesta As New Contestador(DialogResult.Yes, DialogResult.No)
            CrearZIP(Servidor.Carpeta & "EVSAVAN-ACT.zip")
            ' Fresh folders keep the download and replacement away from the real temp and program
            ' folders.
            DirTmp = NuevaCarpeta()
            DirAct = NuevaCarpeta()
            ' An older LEEME.txt checks that extraction overwrites existing files.
            File.WriteAllText(DirAct & "LEEME.txt", "version anterior")
            Dim Forma As New frmUnica
            Forma.Show()
            Forma.btIniciar.PerformClick()

            Assert.Equal(0, Contesta.Pendientes)
            Assert.True(Forma.IsDisposed)
            Assert.Equal("contenido de LEEME.txt", File.ReadAllText(DirAct & "LEEME.txt"))
            Assert.Equal("contenido de sub/datos.txt", File.ReadAllText(DirAct & "sub" & Separador & "datos.txt"))
            Assert.False(File.Exists(DirTmp & "EVSAVAN-ACT.zip"))
            ' GetFileSystemEntries throws if the folder is missing, so this also requires the
            ' extraction folder to still exist, though empty.
            Assert.Empty(Directory.GetFileSystemEntries(DirTmp & "EVSAVAN-ACT"))
        End Using
    End Sub

    <Fact>
    Public Sub Iniciar_ConEVSAVANGISAbiertoYCancelar_NoDescargaNada()
        ' The open form titled "EVSAVAN-GIS" stands in for the running program. The single Cancel
        ' answers the one message box expected.
        Using Servidor As New ServidorFTP(), Contesta As New Contestador(DialogResult.Cancel), Abierta As New Form With {.Text = "EVSAVAN-GIS"}, Forma As New frmUnica
            CrearZIP(Servidor.Carpeta & "EVSAVAN-ACT.zip")
            DirTmp = NuevaCarpeta()
            Abierta.Show()
            Forma.Show()
            Forma.btIniciar.PerformClick()

            Assert.Equal(0, Contesta.Pendientes)
            ' An empty temp folder shows nothing was downloaded after cancelling.
            Assert.Empty(Directory.GetFileSystemEntries(DirTmp))
            ' The button stays enabled so the update can be retried.
            Assert.True(Forma.btIniciar.Enabled)
        End Using
    End Sub
End Class
