Imports GisTypeLib.Enums

''' <summary>
''' Strutture dei dati letti da GISTALLER_V8.SYS e dai sigla.ini.
''' </summary>
Public Module Structures
    'Contenuto di GISTALLER_V8.SYS
    Public Structure s__GistallerSysData
        'Righe del file, esclusi PRODUCT e APPLISTART
        Public GISTALLERSYSLines() As String
        ''' <summary>
        ''' Count of entries in GISTALLERSYSLines; the tests' sample file has 24 lines, and taking
        ''' away its 2 PRODUCT lines and 1 APPLISTART line leaves the 21 they expect.
        ''' </summary>
        Public LineCount As Integer
        ''' <summary>
        ''' PRODUCT values in file order; callers read only the first ProductCount entries, as the
        ''' example program does with String.Join.
        ''' </summary>
        Public GISPRODUCT() As String
        Public ProductCount As Integer
        ''' <summary>
        ''' APPLISTART values, counted by AppliSTARTCount; the tests expect a file with 33 of these,
        ''' or 33 PRODUCT tags, to be rejected as anomalous.
        ''' </summary>
        Public GISAPPLISTART() As String
        Public AppliSTARTCount As Integer
        'Un campo per tag
        Public GSYSMINIMAL As String
        ''' <summary>
        ''' Kept as the text after the tag, e.g. 8.1.0200.0100, and written back as set by
        ''' UpdateGISTALLERSYS.
        ''' </summary>
        Public GISDVDLEVEL As String
        Public GISOSDESC As String
        Public GISOSLABEL As String
        Public GISOSPRODUCT As String
        Public GISOSSP As String
        Public GISOSPA As String
        Public GISOSLANGID As String
        ''' <summary>
        ''' Stored with the environment variable expanded: the test's %TEMP% becomes the value of
        ''' TEMP.
        ''' </summary>
        Public GISTEMP As String
        Public GISYSTEMDRIVE As String
        Public GISYSTEMDIR As String
        Public GISAPPLIDRIVE As String
        Public GISAPPLIDIR As String
        Public GIDESKCOBOL As String
        Public GIDESKCOBOL_LASTRUN As String
        Public GISERVERCOBOL As String
        Public GISERVERCOBOL_LASTRUN As String
        ''' <summary>
        ''' Read and written as a number; the sample's SELCOBOLMODE=1 gives SERVERCOBOL.
        ''' </summary>
        Public GISELCOBOLMODE As e__SelCobolMode
        ''' <summary>
        ''' Text host:port; when the port is not numeric, e.g. localhost:x, the read fails.
        ''' </summary>
        Public GISACUCONNECTION As String
        Public GISFZSERVER As String
        Public GISPREREQ As String
        Public GISTERMSRV As String
        Public GISRESPRO As String
        Public GISDEBUGLEVEL As String
        'Valori derivati dai tag
        Public AcuHostIPName As String
        ''' <summary>
        ''' Taken from ACUCONNECTION: localhost:5000 gives localhost here and port 5000.
        ''' </summary>
        Public AthinDefaultPort As Integer
        ''' <summary>
        ''' The same split of FZSERVER: localhost:21 gives localhost and port 21.
        ''' </summary>
        Public FZserverHostIP As String
        Public FZserverDefaultPort As Integer
        ''' <summary>
        ''' TERMSRV 0 or 1; any other value, e.g. 2, makes the read fail.
        ''' </summary>
        Public TerminalServiceType As e__TerminalServices
        ''' <summary>
        ''' Numeric DEBUGLEVEL, mirrored by DebugLevel: 3 gives Medio, while 5 or text such as alto
        ''' fails the read.
        ''' </summary>
        Public GistDebugLevel As Integer
        Public DebugLevel As e__DebugLevel
        ''' <summary>
        ''' True in the tests when OSPA=64.
        ''' </summary>
        Public IsWinOSx64 As Boolean
        ''' <summary>
        ''' SYSTEMDRIVE and SYSTEMDIR joined by backslashes, with one at the end: root plus ElvoVex
        ''' gives root\ElvoVex\.
        ''' </summary>
        Public ElvoVexRootDir As String
        ''' <summary>
        ''' APPLIDRIVE d: with APPLIDIR \ gives d:\, with no doubled separator.
        ''' </summary>
        Public AppliRootDir As String
        'Esito della lettura
        Public IsValid As Boolean
        ''' <summary>
        ''' Text of the anomaly, e.g. AthinDefaultPort non numerico: x, set together with IsValid
        ''' False.
        ''' </summary>
        Public ErrorMessage As String
    End Structure
    '
    'Sezioni dei sigla.ini
    Public Structure s__ISCOBOL
        ''' <summary>
        ''' Every ISCOBOL value is held as text, the flags and ports included.
        ''' </summary>
        Public IsOn As String
        Public iscclient As String
        Public args As String
        Public hostname As String
        Public localconfig As String
        Public look As String
        Public port As String
        Public program As String
        Public remoteconfig As String
        Public IsDebug As String
        Public DebugPrefix As String
        Public DebugPort As String
    End Structure
    Public Structure s__AcuCorp
        Public Version As String
        Public VersionFolder As String
        Public AcuThinCmd As String
        Public AcuThinParms As String
        ''' <summary>
        ''' The tests read Version 8000 with no port or folder entry and get VersionFolder 700 and
        ''' port 16001.
        ''' </summary>
        Public AcuThinPortNo As Integer
        Public CVMCmd As String
        Public CVMParms As String
    End Structure
    Public Structure s__GiDesk
        ''' <summary>
        ''' Read case-insensitively: acuCVM gives AcuCVM, while an unknown value such as thick gives
        ''' Unknown.
        ''' </summary>
        Public ClientType As e__GideskConfig
        Public ScreenMode As String
        Public Version As Version
        Public VersionFileTime As String
    End Structure
    Public Structure s__GiDeskTECNO
        Public Version As Version
        Public VersionFileTime As String
    End Structure
    Public Structure s__GiStudio
        ''' <summary>
        ''' Matched by name whatever the case, lb giving LB; an unknown name leaves RA, the zero
        ''' value.
        ''' </summary>
        Public ConnectMode As e__GideskConnectMode
        Public GIStmpNetPath As String
        Public AppliWorkingDrive As String
        Public AppliWorkingDir As String
        ''' <summary>
        ''' May contain ${GISYSTEM}, which the tests see expanded to root\ElvoVex\GiDesk\Gis\System.
        ''' </summary>
        Public PCLViewCmd As String
        Public PCLViewParms As String
    End Structure
    Public Structure s__GiServer
        Public ServerName As String
        Public ServerIP As String
    End Structure
    Public Structure s__Gistaller
        Public Version As Version
        Public LastUp_Date As String
        Public LastUp_Time As String
    End Structure
    Public Structure s__GiSLocal
        Public GisRootPath As String
    End Structure
    Public Structure s__GisTerminal
        ''' <summary>
        ''' Held as text; with no entry the tests read NotActive.
        ''' </summary>
        Public ServiceType As String
    End Structure
    'Impostazioni di una sigla
    Public Structure s__InfoSigla
        ''' <summary>
        ''' Code of the sigla, e.g. AB, whose own sigla.ini lies under ElvoVex\GiDesk\AB\ini.
        ''' </summary>
        Public Sigla As String
        Public ISCOBOL As s__ISCOBOL
        Public AcuCorp As s__AcuCorp
        Public GiDesk As s__GiDesk
        Public GiDeskTECNO As s__GiDeskTECNO
        Public GiStudio As s__GiStudio
        Public GiServer As s__GiServer
        Public Gistaller As s__Gistaller
        Public GiSLocal As s__GiSLocal
        Public GisTerminal As s__GisTerminal
    End Structure
End Module
