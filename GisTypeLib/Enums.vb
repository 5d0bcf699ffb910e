''' <summary>
''' Enumerazioni di GISTALLER_V8.SYS e dei sigla.ini.
''' </summary>
Public Module Enums
    '@PROP::SELCOBOLMODE, letto e scritto come numero
    Public Enum e__SelCobolMode As Integer
        GIDESKCOBOL = 0
        SERVERCOBOL = 1
    End Enum
    '@PROP::TERMSRV=0|1
    Public Enum e__TerminalServices As Integer
        NotActive = 0
        Application = 1
    End Enum
    '@PROP::DEBUGLEVEL=0..4
    Public Enum e__DebugLevel As Integer
        NotDefined = 0
        NotDebug = 1
        Basso = 2
        Medio = 3
        Avanzato = 4
    End Enum
    '[GIDESK] TipoClient
    Public Enum e__GideskConfig As Integer
        AcuThin = 0
        AcuCVM = 1
        Unknown = 2
    End Enum
    '[GIDESK] Connessione="RA|LA|RB|LB", riscritta per nome
    Public Enum e__GideskConnectMode As Integer
        RA = 0
        RB = 1
        LA = 2
        LB = 3
    End Enum
End Module
