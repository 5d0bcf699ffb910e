Imports GisTypeLib.Structures

''' <summary>
''' Globali di GSysFile: il programma chiamante imposta percorso, trace e logging e legge i dati.
''' </summary>
Public Module Globals
    'Percorso completo di GISTALLER_V8.SYS
    Public gsys__gistallersysPath As String = String.Empty
    'MsgBox a ogni chiamata
    Public gv_TraceOn As Boolean = False
    'Log sul writer passato, al posto dei box di anomalia
    Public gv_LoggingOn As Boolean = False
    'True dopo una lettura completa di GISTALLER_V8.SYS
    Public gv_IsInitialized As Boolean = False
    'Dati letti
    Public gv_gistallersysdata As s__GistallerSysData
    Public gv_InfoSigla As s__InfoSigla
    'Ultimo sigla.ini letto
    Public gv_gideskini As String = String.Empty
    Public gv_gpSiglaIniSigla As GisIniFile.GetPut
    Public gv_gpSiglaIniGis As GisIniFile.GetPut
    Public gv_sessionname As String = String.Empty
End Module
