Module modGlobal
    ' Carpeta temporal de la descarga y carpeta de EVSAVAN-GIS (la del programa), ambas terminadas en separador.
    Public DirTmp As String = IO.Path.GetTempPath()
    Public DirAct As String = AppDomain.CurrentDomain.BaseDirectory

    ' Archivo de la actualización en el servidor y su tamaño en bytes
    Public ArcZIP As Utilities.FTP.FTPfileInfo
    Public TamArcZIP As Long

    Public TiempoINI As Date
    Public FinDesc As Boolean

    ' Parte el texto en lineas de Ancho caracteres como maximo, donde haya un espacio.
    Public Function FormatearSTR(ByVal Texto As String, ByVal Ancho As Integer) As String
        Dim Salida As String = "", Linea As String
        For Each Parrafo As String In Split(Replace(Texto, vbCrLf, vbLf), vbLf)
            Linea = ""
            For Each Palabra As String In Split(Parrafo, " ")
                If Linea <> "" And Len(Linea & " " & Palabra) > Ancho Then
                    Salida = Salida & Linea & vbCrLf
                    Linea = Palabra
                ElseIf Linea = "" Then
                    Linea = Palabra
                Else
                    Linea = Linea & " " & Palabra
                End If
            Next
            Salida = Salida & Linea & vbCrLf
        Next
        FormatearSTR = Left(Salida, Len(Salida) - 2)
    End Function

    ' Extrae todo el ZIP, con sus subcarpetas, en Destino; False si no se puede leer.
    Public Function UnZip(ByVal ArchivoZIP As String, ByVal Destino As String) As Boolean
        Try
            IO.Compression.ZipFile.ExtractToDirectory(ArchivoZIP, Destino)
            UnZip = True
        Catch ex As Exception
            UnZip = False
        End Try
    End Function
End Module
