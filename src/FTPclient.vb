Imports System.Net
Imports System.Text.RegularExpressions

Namespace Utilities.FTP
    ' Cliente FTP de la actualización: lista una carpeta del servidor y descarga un archivo por bloques.
    Public Class FTPclient
        ''' <summary>
        ''' Raised only after the response and the local file are closed without error, so it never
        ''' fires when Download returns False.
        ''' </summary>
        Public Event FinDescarga()
        ''' <summary>
        ''' Bytes is the running total written so far, not the size of the last block.
        ''' </summary>
        Public Event Recibido(ByVal Bytes As Integer)

        Private _hostname As String
        Private _username As String
        Private _password As String

        ' Hostname es "host" o "host:puerto"
        Public Sub New(ByVal Hostname As String, ByVal Username As String, ByVal Password As String)
            _hostname = Hostname
            _username = Username
            _password = Password
        End Sub

        Private Function GetRequest(ByVal Ruta As String, ByVal Metodo As String) As FtpWebRequest
            Dim Req As FtpWebRequest = WebRequest.Create("ftp://" & _hostname & Ruta)
            Req.Credentials = New NetworkCredential(_username, _password)
            Req.Method = Metodo
            Return Req
        End Function

        ' Los archivos de la carpeta, como los lista el servidor
        Public Function ListDirectoryDetail(ByVal Directorio As String) As List(Of FTPfileInfo)
            Dim Lista As New List(Of FTPfileInfo)
            Using Resp As WebResponse = GetRequest(Directorio, WebRequestMethods.Ftp.ListDirectoryDetails).GetResponse(), Lector As New IO.StreamReader(Resp.GetResponseStream())
                ' Reads until Peek reports end of stream, so every line of the listing is parsed.
                Do While Lector.Peek >= 0
                    Dim Arc As New FTPfileInfo(Lector.ReadLine(), Directorio)
                    ' Lines the pattern rejects keep the empty Filename and are dropped. These
                    ' include directories, links and any header line.
                    If Arc.Filename <> "" Then Lista.Add(Arc)
                Loop
            End Using
            Return Lista
        End Function

        ' Descarga File en localFilename, avisando con Recibido los bytes recibidos tras cada bloque; False si falla.
        Public Function Download(ByVal File As FTPfileInfo, ByVal localFilename As String, ByVal PermitOverwrite As Boolean) As Boolean
            Dim Bloque(8191) As Byte
            Dim Leidos As Integer, Total As Integer
            ' Checked before connecting, so a refused overwrite makes no request and leaves the
            ' existing file untouched.
            If IO.File.Exists(localFilename) And Not PermitOverwrite Then Return False
            Try
                Using Resp As WebResponse = GetRequest(File.FullName, WebRequestMethods.Ftp.DownloadFile).GetResponse(), Origen As IO.Stream = Resp.GetResponseStream(), Destino As New IO.FileStream(localFilename, IO.FileMode.Create)
                    Do
                        ' The last pass reads 0 bytes, writes nothing and raises Recibido again
                        ' with the unchanged total. A network read may return fewer than 8192
                        ' bytes, so Total counts what actually arrived.
                        Leidos = Origen.Read(Bloque, 0, Bloque.Length)
                        Destino.Write(Bloque, 0, Leidos)
                        Total = Total + Leidos
                        RaiseEvent Recibido(Total)
                    Loop While Leidos > 0
                End Using
                RaiseEvent FinDescarga()
                Download = True
            Catch ex As Exception
                ' Any failure gives False: connection, login, missing remote file or local write.
                Download = False
            End Try
        End Function
    End Class

    ' Un archivo de la carpeta, tomado de una linea del listado del servidor (formato Unix "ls -l")
    Public Class FTPfileInfo
        Public Filename As String = ""
        Public FullName As String
        Public Size As Long
        Public FileDateTime As String

        Public Sub New(ByVal Linea As String, ByVal Directorio As String)
            ' Only lines starting with "-" (plain files) match. Group 1 is the size, group 2 is
            ' the three date tokens, and group 3 is the rest of the line, so names containing
            ' spaces stay whole. For example, "-rw-r--r-- 1 u g 100001 <three date tokens>
            ' datos.bin" gives Size 100001 and Filename "datos.bin".
            Dim M As Match = Regex.Match(Linea, "^-\S+\s+\d+\s+\S+\s+\S+\s+(\d+)\s+(\S+\s+\d+\s+\S+)\s+(.+)$")
            If Not M.Success Then Exit Sub
            Size = CLng(M.Groups(1).Value)
            FileDateTime = M.Groups(2).Value
            Filename = M.Groups(3).Value
            ' Trimming avoids a double slash. "/" gives "/datos.bin", and "/act/" gives
            ' "/act/datos.bin".
            FullName = Directorio.TrimEnd("/") & "/" & Filename
        End Sub
    End Class
End Namespace
