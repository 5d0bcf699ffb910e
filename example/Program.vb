Imports GSysFile
Imports GisHelperFx

''' <summary>
''' Esempio di programma chiamante: legge GISTALLER_V8.SYS e, con una sigla, i suoi sigla.ini.
''' Uso: GSysExample.exe percorso\GISTALLER_V8.SYS [sigla]
''' </summary>
Module Program
    ''' <summary>
    ''' Returns the exit code: 2 with no arguments, 1 when either read fails, 0 otherwise.
    ''' </summary>
    Function Main(ByVal p_args() As String) As Integer
        If p_args.Length = 0 Then
            Console.WriteLine("Uso: GSysExample.exe <GISTALLER_V8.SYS> [sigla]")
            Return 2
        End If
        'Log sulla console al posto dei box
        gsys__gistallersysPath = p_args(0)
        ' With logging on, anomalies go to the writer given to Get_GISTALLERSYS rather than to
        ' message boxes, which suits a console.
        gv_LoggingOn = True
        Dim v_logger As New IO.StreamWriter(Console.OpenStandardOutput())
        ' The path must be set first; on failure ErrorMessage tells why, e.g. Impossibile accedere
        ' al file followed by the path.
        If Not Get_GISTALLERSYS(v_logger) Then
            Console.WriteLine("Errore: " & gv_gistallersysdata.ErrorMessage)
            Return 1
        End If
        With gv_gistallersysdata
            ' Joins only the first ProductCount entries, the products actually read.
            Console.WriteLine("Prodotti......: " & String.Join(", ", .GISPRODUCT, 0, .ProductCount))
            Console.WriteLine("DVD level.....: " & .GISDVDLEVEL)
            Console.WriteLine("ElvoVexRootDir: " & .ElvoVexRootDir)
            Console.WriteLine("AppliRootDir..: " & .AppliRootDir)
            Console.WriteLine("ACU host:porta: " & .AcuHostIPName & ":" & .AthinDefaultPort.ToString)
            Console.WriteLine("Debug level...: " & .DebugLevel.ToString)
        End With
        If p_args.Length > 1 Then
            ' Called only after a successful GISTALLER read, as the tests also do, since the sigla
            ' folders lie under the ElvoVex root that read derives.
            If Not Get_SiglaIni(p_args(1)) Then
                Console.WriteLine("Errore: impossibile leggere i sigla.ini della sigla " & p_args(1))
                Return 1
            End If
            With gv_InfoSigla
                Console.WriteLine("Sigla.........: " & .Sigla)
                Console.WriteLine("Tipo client...: " & .GiDesk.ClientType.ToString)
                Console.WriteLine("Connessione...: " & .GiStudio.ConnectMode.ToString)
                Console.WriteLine("GISTALLER.....: " & CommonFX.CFX_Ver2String(.Gistaller.Version))
                Console.WriteLine("GIDESK........: " & CommonFX.CFX_Ver2String(.GiDesk.Version))
                Console.WriteLine("GIDESKTECNO...: " & CommonFX.CFX_Ver2String(.GiDeskTECNO.Version))
            End With
        End If
        Return 0
    End Function
End Module
