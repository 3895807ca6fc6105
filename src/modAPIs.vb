''' <summary>
''' Lists the desktop's top-level windows and acts on the processes that own them, and also holds
''' small text, time and connectivity helpers. fEnumWindows resets the ContVen counter and runs
''' EnumWindows. Its callback appends one APLI_EJEC per window to the module-level Aplicaciones
''' array. Each BuscarAPP overload runs that enumeration, scans the array, then erases it, so the
''' array holds data only during a search. RespondeAPP and FinalizarAPP take what a search returned
''' and use its process id or window handle to test responsiveness or end the process.
''' </summary>
Module modAPIs
    ''' <summary>
    ''' One record per enumerated window. The handle, process id and thread id are stored as Double,
    ''' although the API calls supply them as integers.
    ''' </summary>
    Public Structure APLI_EJEC
        Dim Handle As Double
        Dim Nom_Clase As String
        Dim ID_PROS As Double
        Dim Thread As Double
        Dim Caption As String
    End Structure

    Private Const MAX_PATH As Integer = 260
    Private Const PROCESS_ALL_ACCESS As Integer = &H1F0000 Or &HFFF&
    Private Const SMTO_BLOCK As Integer = &H1
    Private Const SMTO_ABORTIFHUNG As Integer = &H2
    Private Const WM_NULL As Integer = &H0
    Private Const WM_CLOSE As Integer = &H10

    ''' <summary>
    ''' Filled only by the enumeration callback and cleared by Erase at the end of each BuscarAPP,
    ''' so it is empty between searches.
    ''' </summary>
    Dim Aplicaciones() As modAPIs.APLI_EJEC

    ''' <summary>
    ''' Index of the last filled slot in Aplicaciones. A value of -1 means no windows, so the `For I
    ''' = 0 To ContVen` scans run zero times.
    ''' </summary>
    Private ContVen As Integer


    Public Function fEnumWindows() As Boolean
        ContVen = -1

        EnumWindows(AddressOf fEnumWindowsCallBack, 0&)
    End Function

    Private Function fEnumWindowsCallBack(ByVal hwnd As Integer, ByVal lpData As Integer) As Integer
        Dim dwReturn As Long, dwResult As Long
        Dim strCaption As String
        Dim ClassName As String
        Dim dwThread As Long

        ' A nonzero return tells EnumWindows to go on to the next window, so every top-level
        ' window is visited.
        fEnumWindowsCallBack = 1

        ' The buffers are padded with spaces so the ANSI APIs can write into them. Each call
        ' returns the number of characters copied, which trims the padding; for a class name of
        ' "Notepad" it returns 7 and Left keeps 7 characters.
        strCaption = Space(MAX_PATH)
        ClassName = Space(MAX_PATH)

        dwReturn = GetClassName(hwnd, ClassName, MAX_PATH)
        ClassName = Left$(ClassName, dwReturn)

        dwReturn = GetWindowText(hwnd, strCaption, MAX_PATH)
        strCaption = Left$(strCaption, dwReturn)

        ' The process id comes back through the ByRef argument. When it is 0, the thread id is
        ' stored in ID_PROS instead.
        dwResult = 1
        dwThread = GetWindowThreadProcessId(hwnd, dwResult)

        If dwResult = 0 Then
            dwResult = dwThread
        End If

        'Copio los datos al array
        ContVen = ContVen + 1
        ' The array grows by one slot per window, and Preserve keeps the entries already copied.
        ReDim Preserve Aplicaciones(ContVen)
        Application.DoEvents()
        With Aplicaciones(ContVen)
            .Caption = strCaption
            .Handle = hwnd
            .ID_PROS = dwResult
            .Nom_Clase = ClassName
            .Thread = dwThread
        End With

    End Function

    ''' <summary>
    ''' Maps the window to its owning process id, opens that process with full access and terminates
    ''' it with exit code 0. Returns True only when TerminateProcess reports success; a handle of 0
    ''' or less returns False at once.
    ''' </summary>
    Public Function FinalizarAPP(ByVal lHwnd As Long) As Boolean
        Dim ID_Proc As Integer = 1, hProceso As Integer
        Dim lResul As Integer

        If lHwnd <= 0 Then
            Exit Function
        End If

        'Obtener el ID del proceso
        lResul = GetWindowThreadProcessId(lHwnd, ID_Proc)

        hProceso = OpenProcess(PROCESS_ALL_ACCESS, 0, ID_Proc)

        'Terminar el proceso "preguntado"
        lResul = TerminateProcess(hProceso, 0)
        CloseHandle(hProceso)

        If lResul <> 0 Then
            FinalizarAPP = True
        End If
    End Function

    Private Declare Function GetClassName Lib "user32" Alias _
    "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As _
    String, ByVal nMaxCount As Integer) As Integer


    Private Declare Function GetWindowText Lib "user32" Alias _
    "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As _
    String, ByVal cch As Integer) As Integer

    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer

    Private Declare Function EnumWindows Lib "user32" Alias _
    "EnumWindows" (ByVal lpEnumFunc As EnumWindowsProcDelegate, ByVal lParam As Integer) As Integer

    Private Declare Function SendMessageTimeout Lib "user32" Alias "SendMessageTimeoutA" _
    (ByVal hwnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, _
    ByVal lParam As Integer, ByVal fuFlags As Integer, ByVal uTimeout As Integer, _
    ByVal pdwResult As Integer) As Integer


    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, _
    ByVal bInheritHandle As Integer, _
    ByVal dwProcessId As Integer) As Integer

    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, _
    ByVal uExitCode As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer


    ''' <summary>
    ''' GetProcessById throws for an unknown id, which yields False. Otherwise the process is polled
    ''' for up to 5 seconds of Timer time, returning True on the first responsive reading and the
    ''' last (False) reading after that.
    ''' </summary>
    Public Function RespondeAPP(ByVal Aplicacion As APLI_EJEC) As Boolean
        Dim PROC1 As Process
        Try
            PROC1 = Process.GetProcessById(Aplicacion.ID_PROS)
        Catch
            RespondeAPP = False
            Exit Function
        End Try

        PROC1.Refresh()

        Dim Inicio As Single
        RespondeAPP = PROC1.Responding

        Inicio = DateAndTime.Timer
        Do While Math.Abs(DateAndTime.Timer - Inicio) < 5
            Application.DoEvents()
            RespondeAPP = PROC1.Responding
            If RespondeAPP Then
                Exit Function
            End If
        Loop
    End Function

    ''' <summary>
    ''' Returns the record whose handle matches exactly, or a record with Handle -1. A match is also
    ''' checked with a WM_NULL message that has a 1-second timeout. If SendMessageTimeout returns 0
    ''' (failure or timeout), the record is marked -1.
    ''' </summary>
    Public Function BuscarAPP(ByVal Handle As Long) As APLI_EJEC
        Dim I As Integer, RR As Integer
        fEnumWindows()

        BuscarAPP.Handle = -1

        For I = 0 To ContVen
            If Aplicaciones(I).Handle = Handle Then
                BuscarAPP = Aplicaciones(I)

                'Verifico si existe la aplicacion buscada
                I = SendMessageTimeout(BuscarAPP.Handle, WM_NULL, 0, 0, 0, 1000 * 1, RR)
                If I = 0 Then
                    BuscarAPP.Handle = -1
                End If


                Exit For
            End If
        Next

        Erase Aplicaciones
    End Function

    ''' <summary>
    ''' The first window whose caption starts with Nombre is returned, ignoring case: "note" matches
    ''' "Notepad - a.txt" because InStr returns 1. The class name is upper-cased but Clase is not,
    ''' so the class filter matches only an upper-case Clase.
    ''' </summary>
    Public Function BuscarAPP(ByVal Nombre As String, Optional ByVal Clase As String = "", Optional ByVal Handle As Long = -1) As APLI_EJEC
        Dim I As Integer, Verif As Boolean

        fEnumWindows()

        BuscarAPP.Handle = -1

        For I = 0 To ContVen
            Verif = True
            If Clase <> "" Then
                If InStr(UCase(Aplicaciones(I).Nom_Clase), Clase) = 0 Then Verif = False
            End If

            If InStr(UCase(Aplicaciones(I).Caption), UCase(Nombre)) = 1 And Verif Then
                BuscarAPP = Aplicaciones(I)
                Exit For
            End If
        Next

        Erase Aplicaciones
    End Function

    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Integer

    Delegate Function EnumWindowsProcDelegate(ByVal hwnd As Integer, ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' Tries an HTTP request to a fixed public site. Any exception falls back to WIN_INTERNET, so
    ''' the result reflects the system's own connection state.
    ''' </summary>
    Public Function CONEX_INTERNET() As Boolean
        Dim RESPUESTA As System.Net.WebResponse
        Dim SOLICITUD As System.Net.WebRequest
        Dim URL As Uri

        URL = New Uri("http://www.microsoft.com/")

        SOLICITUD = System.Net.WebRequest.Create(URL)

        Try
            RESPUESTA = SOLICITUD.GetResponse()

            If Not IsNothing(RESPUESTA) Then
                RESPUESTA.Close()
            End If

            SOLICITUD = Nothing
            CONEX_INTERNET = True

        Catch

            If Not IsNothing(RESPUESTA) Then
                RESPUESTA.Close()
            End If

            SOLICITUD = Nothing
            CONEX_INTERNET = WIN_INTERNET()

        End Try

    End Function

    Private Function WIN_INTERNET() As Boolean
        Dim lFlags As Integer

        ' A nonzero return means WinINet reports a connection. The flags it fills in are not
        ' examined.
        If InternetGetConnectedState(lFlags, 0&) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Splits seconds into hours, minutes and seconds: 3725 gives 1, then 125 left, 2 minutes and 5
    ''' seconds, "01:02:05". Seg is an Integer, so 119.6 rounds to 60, and the carries turn it into
    ''' "00:02:00". Any error yields "".
    ''' </summary>
    Public Function Timer2Str(ByVal Tiempo As Single) As String
        Dim Hor As Integer, Min As Integer, Seg As Integer
        Try
            Hor = Fix(Tiempo / 3600)
            Tiempo = Tiempo - (Hor * 3600)
            Min = Fix(Tiempo / 60)
            Seg = (Tiempo) - (Min * 60)
            If Seg = 60 Then
                Seg = 0
                Min = Min + 1
            End If
            If Min = 60 Then
                Min = 0
                Hor = Hor + 1
            End If
            Timer2Str = Format(Hor, "00") & ":" & Format(Min, "00") & ":" & Format(Seg, "00")
        Catch ex As Exception
            Timer2Str = ""
        End Try

    End Function

    ''' <summary>
    ''' Keeps the text after the last backslash: "C:\a\b.txt" gives "b.txt". Input without a
    ''' backslash comes back unchanged, and a trailing backslash gives "".
    ''' </summary>
    Public Function NombreFILE(ByVal Archivo As String) As String
        Dim Ult As Integer
        Ult = InStrRev(Archivo, "\")
        If Ult > 0 Then
            NombreFILE = Mid(Archivo, Ult + 1)
        Else
            NombreFILE = Archivo
        End If
    End Function

    ''' <summary>
    ''' Replaces every occurrence of Key with Sal, searching again from the start after each splice.
    ''' With the defaults, "1,234,5" becomes "1.234.5".
    ''' </summary>
    Public Function BuscaReemplaza(ByVal Cadena As String, Optional ByVal Key As String = ",", Optional ByVal Sal As String = ".") As String
        Dim I As Integer
        Do While InStr(1, Cadena, Key) > 0
            I = InStr(1, Cadena, Key)
            Cadena = Mid(Cadena, 1, I - 1) & Sal & Mid(Cadena, I + Len(Key))
        Loop
        BuscaReemplaza = Cadena
    End Function
End Module
