Imports System.Threading
Imports ActEVSAVAN.Utilities.FTP
Imports System.IO

Public Class frmUnica
    ''' <summary>
    ''' WithEvents lets the FinDescarga and Recibido handlers below receive this client's events.
    ''' Recibido may fire off the UI thread, which is why ActualAvance marshals its updates.
    ''' </summary>
    Public WithEvents NuevoFTP As FTPclient
    ''' <summary>
    ''' Runs DESCARGAR. FormClosing checks its ThreadState to decide whether closing needs a
    ''' confirmation.
    ''' </summary>
    Dim HiloDescarga As Threading.Thread

    Private Sub frmUnica_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Config As System.Collections.Specialized.NameValueCollection = System.Configuration.ConfigurationManager.AppSettings
        ' Server, user and password come from the ServidorFTP, UsuarioFTP and ClaveFTP keys in
        ' AppSettings.
        NuevoFTP = New FTPclient(Config("ServidorFTP"), Config("UsuarioFTP"), Config("ClaveFTP"))
        ' Any failure to connect or list ends the load with a message and btIniciar still
        ' disabled.
        Try
            ' LCase makes the pattern case-insensitive, so "PARCHE.ZIP" matches too. Only the
            ' first matching entry is taken, and no match yields Nothing, checked below.
            ArcZIP = NuevoFTP.ListDirectoryDetail(Config("DirectorioFTP")).Find(Function(Arc) LCase(Arc.Filename) Like "*.zip")
        Catch ex As Exception
            lbMensaje.Text = "No se pudo conectar con el servidor"
            Exit Sub
        End Try
        If ArcZIP Is Nothing Then
            lbMensaje.Text = "No hay actualizaciones disponibles"
            Exit Sub
        End If
        ' The size is kept for the progress percentage in NuevoFTP_Recibido and for the zero check
        ' after the download.
        TamArcZIP = ArcZIP.Size
        rtbInfoAct.Text = "Archivo: " & ArcZIP.Filename & vbCrLf & "Tamaño:  " & TamArcZIP & " bytes" & vbCrLf & "Fecha:   " & ArcZIP.FileDateTime
        ' The button is enabled only once a zip was found, so btIniciar_Click can rely on ArcZIP
        ' being set.
        btIniciar.Enabled = True
    End Sub

    Private Sub Unica_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' No download was ever started, so the form closes normally.
        If HiloDescarga Is Nothing Then
            Exit Sub
        End If
        ' A thread that has already finished needs no confirmation.
        If HiloDescarga.ThreadState = ThreadState.Stopped Or HiloDescarga.ThreadState = ThreadState.Aborted Then
            Exit Sub
        End If
        Dim Resp As Integer
        Resp = MsgBox(FormatearSTR("Se estan descargando archivos del servidor. ¿Desea suspender la descarga y finalizar la aplicación?", 50), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "EVSAVAN-GIS")
        If Resp = MsgBoxResult.Yes Then
            ' After the abort, End terminates the whole process at once, so this handler never
            ' returns.
            HiloDescarga.Abort()
            End
        End If
        ' Any answer other than Yes keeps the form open and the download running.
        e.Cancel = True


    End Sub
    Private Sub btIniciar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btIniciar.Click
        Dim Aplicativo As APLI_EJEC
        Dim Resp As Integer
        Dim MensajeFallidos As String = ""

        'Verifica que el aplicativo no se encuentre ejecuando
        Aplicativo = BuscarAPP("EVSAVAN-GIS", "", -1)
        ' A Handle above zero means the program is still running. The loop repeats until it is
        ' gone or the user picks Cancel.
        While Aplicativo.Handle > 0
            Resp = MsgBox(FormatearSTR("EVSAVAN-GIS se encuentra en ejecución, es necesario detener la ejecucion para continuar. Cierre la aplicación y reintente!", 50), MsgBoxStyle.Critical + MsgBoxStyle.RetryCancel, "EVSAVAN-GIS")
            If Resp = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Aplicativo = BuscarAPP("EVSAVAN-GIS", "", -1)
        End While

        Resp = MsgBox(FormatearSTR("Esta seguro que desea iniciar la actualización del sistema?." & vbCrLf & "ADVERTENCIA: Este proceso de actualización no tiene metodo de restaurar la version anterior", 50), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "EVSAVAN-GIS")
        If Resp <> MsgBoxResult.Yes Then Exit Sub

        lbMensaje.Text = "Descargando actualización.."
        ' The timer shows elapsed time and the estimate while the download runs.
        tmCronos.Enabled = True
        btIniciar.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        rtbInfoAct.Cursor = Cursors.WaitCursor
        btCancelar.Cursor = Cursors.Default
        ' This is the start time that tmCronos_Tick measures elapsed seconds from.
        TiempoINI = Now
        HiloDescarga = New Thread(AddressOf DESCARGAR)
        ' The flag is reset before Start, so the wait loop below only sees the value set by this
        ' run's DESCARGAR.
        FinDesc = False
        HiloDescarga.Start()
        ' Esperando que el Hilo de descarga finalize
        While Not FinDesc
            ' Pumping messages keeps the timer ticking, the progress bar painting and the close
            ' button responsive while the thread downloads.
            Application.DoEvents()
        End While
        HiloDescarga.Abort()
        tmCronos.Enabled = False

        ' A zero size stops here, before the temporary folder is touched.
        If TamArcZIP = 0 Then Exit Sub
        lbMensaje.Text = "Descarga finalizada.."
        ' Borra el directorio temporal
        If My.Computer.FileSystem.DirectoryExists(DirTmp & "EVSAVAN-ACT") Then My.Computer.FileSystem.DeleteDirectory(DirTmp & "EVSAVAN-ACT", FileIO.DeleteDirectoryOption.DeleteAllContents)
        ' Crea el directorio temporal
        My.Computer.FileSystem.CreateDirectory(DirTmp & "EVSAVAN-ACT")

        ' The EVSAVAN-ACT folder was deleted and recreated just above, so UnZip extracts into an
        ' empty folder and nothing from an earlier run gets copied.
        lbMensaje.Text = "Descomprimiento archivos"
        ' Descomprimiendo
        If Not UnZip(DirTmp & ArcZIP.Filename, DirTmp & "EVSAVAN-ACT") Then
            MsgBox(FormatearSTR("Ocurrio un error en la descompresión de la actualización. El proceso se ha cancelado", 50), MsgBoxStyle.Critical, "EVSAVAN-GIS")
            ' Closing here leaves the downloaded zip in DirTmp.
            Me.Close()
            Exit Sub
        End If

        pbProgreso.Value = 0
        ' Cancel is disabled once files start being replaced.
        btCancelar.Enabled = False
        Application.DoEvents()


        '----------------------------------------------------------------------------------
        '            ACTUALIZANDO ARCHIVOS EN DESTINO DE COPIA EVSAVAN-GIS        
        '----------------------------------------------------------------------------------
        Dim Directorios As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim Archivos As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim Dirdest As String
        Dim i As Integer
        lbMensaje.Text = "Reemplazando archivos en destino de copia"
        'Actualiza Directorios
        Directorios = My.Computer.FileSystem.GetDirectories(DirTmp & "EVSAVAN-ACT", FileIO.SearchOption.SearchTopLevelOnly)
        ' Only top-level folders are listed, and CopyDirectory with overwrite True copies each
        ' whole subtree.
        For i = 0 To Directorios.Count - 1
            ' Mid drops the temp root plus its separator. With DirTmp "C:\Tmp\", the root is 18
            ' characters, so "C:\Tmp\EVSAVAN-ACT\bin" gives "bin", which is appended directly to
            ' DirAct.
            Dirdest = DirAct & Mid(Directorios(i), Len(DirTmp & "EVSAVAN-ACT") + 2)
            ' A failed copy is recorded for the final report and the loop goes on.
            Try
                My.Computer.FileSystem.CopyDirectory(Directorios(i), Dirdest, True)
            Catch ex As Exception
                MensajeFallidos = MensajeFallidos & vbNewLine & "* Dirtectorio: " & Dirdest
            End Try
            ' The source folder is deleted whether or not its copy succeeded.
            My.Computer.FileSystem.DeleteDirectory(Directorios(i), FileIO.DeleteDirectoryOption.DeleteAllContents)
            ' The percentage uses i before it advances, so four folders give 0, 25, 50 and 75.
            pbProgreso.Value = 100 * i / Directorios.Count
        Next

        'Actualiza Archivos
        Archivos = My.Computer.FileSystem.GetFiles(DirTmp & "EVSAVAN-ACT", FileIO.SearchOption.SearchTopLevelOnly)
        For i = 0 To Archivos.Count - 1
            ' Top-level files are mapped to DirAct the same way as the folders above.
            Dirdest = DirAct & Mid(Archivos(i), Len(DirTmp & "EVSAVAN-ACT") + 2)
            Try
                My.Computer.FileSystem.CopyFile(Archivos(i), Dirdest, True)
            Catch ex As Exception
                MensajeFallidos = MensajeFallidos & vbNewLine & "* Archivo: " & Dirdest
            End Try
            My.Computer.FileSystem.DeleteFile(Archivos(i))
            pbProgreso.Value = 100 * i / Archivos.Count
        Next

        'Borra archivos temporales
        My.Computer.FileSystem.DeleteFile(DirTmp & ArcZIP.Filename)

        pbProgreso.Visible = False
        ' An empty MensajeFallidos means no folder or file copy raised an error.
        If MensajeFallidos = "" Then
            lbMensaje.Text = "Proceso finalizado satisfactoriamente"
            Resp = MsgBox(FormatearSTR("El sistema ha sido actualizado, Satisfactoriamente. Desea iniciar EVSAVAN-GIS?", 50), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "EVSAVAN-GIS")
        Else
            lbMensaje.Text = "Proceso finalizado con algunos errores"

            ' The failure list is shown first. Only the answer to the next box decides whether the
            ' program is launched.
            Resp = MsgBox(FormatearSTR("Los siguientes archivos no pudieron ser actualizados:" & MensajeFallidos, 50), MsgBoxStyle.Exclamation, "EVSAVAN-GIS")
            Resp = MsgBox(FormatearSTR("El sistema ha sido actualizado, parcialmente. Es necesario que verifique los resultados y reintente si es necesario. Desea iniciar EVSAVAN-GIS?", 50), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "EVSAVAN-GIS")
        End If
        If Resp = MsgBoxResult.Yes Then
            ' The executable is started from DirAct, maximized and focused.
            Shell(DirAct & "\CAPRAGIS.EXE", AppWinStyle.MaximizedFocus)
        End If
        Me.Close()
    End Sub

    Private Sub tmCronos_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmCronos.Tick
        Static TActual As Double
        Static TUltAvance As Integer
        Dim TAvan As Double
        Dim FechaAct As Date

        FechaAct = Now
        ' An OADate difference is in days, so multiplying by 86400 gives seconds. For example,
        ' 0.001 days is 86.4 s.
        TAvan = (FechaAct.ToOADate - TiempoINI.ToOADate) * 24 * 60 * 60
        lbTTotal.Text = Timer2Str(TAvan)

        Me.Text = "[" & pbProgreso.Value & "%] Actualización EVSAVAN-GIS"
        If pbProgreso.Value = 100 Then
            lbTEstimado.Text = Timer2Str(0)
        ElseIf pbProgreso.Value > 0 And Math.Abs(pbProgreso.Value - TUltAvance) > 2 Then
            ' Remaining time is elapsed time times (110 - p) / p. For example, 60 s at 40% gives
            ' 60 × 70 / 40 = 105 s.
            TActual = TAvan * (110 - pbProgreso.Value) / pbProgreso.Value
            lbTEstimado.Text = Timer2Str(TActual)
        Else
            lbTEstimado.Text = ""
        End If

    End Sub

    Private Sub DESCARGAR()
        ' Download runs to completion on this thread. Setting FinDesc afterwards releases the wait
        ' loop in btIniciar_Click.
        NuevoFTP.Download(ArcZIP, DirTmp & ArcZIP.Filename, True)
        FinDesc = True

    End Sub

    Private Sub NuevoFTP_FinDescarga() Handles NuevoFTP.FinDescarga
        '==============================================================================
        '                       CODIGO DE DESCARGA TERMINADA        
        '==============================================================================

    End Sub

    Private Sub NuevoFTP_Recibido(ByVal Bytes As Integer) Handles NuevoFTP.Recibido
        Dim Avance As Double
        ' A zero size would divide by zero, so no progress is reported.
        If TamArcZIP = 0 Then Exit Sub
        ' Bytes is treated as the amount received so far. For example, 512000 of 2048000 gives 25.
        Avance = 100.0 * Bytes / (TamArcZIP)
        If Avance > 100 Then Avance = 100
        If Avance < 0 Then Avance = 0
        ' The Double is converted to the Integer parameter, and the clamping above keeps it within
        ' the bar's 0 to 100 range.
        ActualAvance(Avance)
    End Sub
    ''' <summary>
    ''' This delegate matches ActualAvance's signature so Invoke can call it back.
    ''' </summary>
    Public Delegate Sub SetAvanceAtras(ByVal Avan As Integer)
    Private Sub ActualAvance(ByVal Avance As Integer)
        ' When called from the download thread, the method re-runs itself on the UI thread through
        ' Invoke before touching the bar.
        If Me.pbProgreso.InvokeRequired Then
            Dim Del As New SetAvanceAtras(AddressOf ActualAvance)
            Me.Invoke(Del, New Object() {Avance})
        Else
            pbProgreso.Value = Avance
        End If
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Closing goes through FormClosing, which asks before stopping a running download.
        Me.Close()
    End Sub
End Class
