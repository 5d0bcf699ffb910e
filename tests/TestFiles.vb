Imports System.IO
Imports Xunit

'I gv_ sono condivisi da tutti i test: niente esecuzione in parallelo
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Cartelle temporanee con GISTALLER_V8.SYS per i test, come le prepara un programma chiamante.
''' </summary>
Friend Module TestFiles
    'Log scartato: con gv_LoggingOn nessun box
    Friend ReadOnly m_logger As New StreamWriter(Stream.Null)

    'Righe di un GISTALLER_V8.SYS valido, con le cartelle sotto p_root
    Friend Function SampleLines(ByVal p_root As String) As List(Of String)
        Return New List(Of String) From {
            ";NON MODIFICARE",
            "[SECTION_VERSION]",
            "@PROP::GSYSMINIMAL=8.0.0000.0000",
            "@PROP::DVDLEVEL=8.1.0200.0100",
            "@PROP::PRODUCT=GIDESK",
            "@PROP::PRODUCT=GISTUDIO",
            "@PROP::APPLISTART=AB",
            "",
            "[SECTION_OS]",
            "@PROP::OSPA=64",
            "[SECTION_DIRECTORY]",
            "@PROP::TEMP=%TEMP%",
            "@PROP::SYSTEMDRIVE=" & p_root,
            "@PROP::SYSTEMDIR=ElvoVex",
            "@PROP::APPLIDRIVE=d:",
            "@PROP::APPLIDIR=\",
            "[SECTION_COBOL]",
            "@PROP::SELCOBOLMODE=1",
            "@PROP::ACUCONNECTION=localhost:5000",
            "[SECTION_FTP]",
            "@PROP::FZSERVER=localhost:21",
            "[SECTION_OPTIONS]",
            "@PROP::TERMSRV=1",
            "@PROP::DEBUGLEVEL=3"}
    End Function

    'Nuova cartella con GISTALLER_V8.SYS (p_lines, o il campione) e gsys__gistallersysPath impostato
    Friend Function NewRoot(Optional ByVal p_lines As Func(Of String, IEnumerable(Of String)) = Nothing) As String
        Dim v_root As String = Path.Combine(Path.GetTempPath, "gsys" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(v_root, "ElvoVex", "GiDesk", "Gis", "ini"))
        gsys__gistallersysPath = Path.Combine(v_root, "GISTALLER_V8.SYS")
        If p_lines Is Nothing Then p_lines = AddressOf SampleLines
        File.WriteAllLines(gsys__gistallersysPath, p_lines(v_root))
        gv_TraceOn = False
        gv_LoggingOn = True
        Return v_root
    End Function
End Module
