' Loads, edits and rewrites the installer's system settings file and the per-sigla ini files,
' keeping their contents in shared globals. Get_GISTALLERSYS parses @PROP:: tag lines from
' gsys__gistallersysPath into gv_gistallersysdata. Ordinary lines go to GISTALLERSYSLines, PRODUCT
' and APPLISTART values go to separate arrays, and the parse then derives the root directories
' that other methods build paths on. Changes reach disk in one of two ways: ModifyOneTagLine
' followed by Set_GistallerSysLines replays the stored lines, while UpdateGISTALLERSYS regenerates
' the file from the parsed fields. Get_SiglaIni and Set_SiglaIni read and write gv_InfoSigla
' through two GisIniFile.GetPut objects that the getters create and the setters reuse, so a get
' must come before its matching set. Logging goes through the module-level m_logger, and failures
' report a numbered anomaly and return False.
Imports GisTypeLib.Konstants
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading
Imports System.IO
Imports System.Environment
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Holds no instance state: every method works on project-wide globals such as gv_gistallersysdata,
''' gv_InfoSigla and the two ini readers, plus the private m_logger writer that WriteLogLine uses.
''' Because these globals are shared, the parse must run before anything that reads ElvoVexRootDir
''' or the line array.
''' </summary>
Public Module Storage
    '
    Private m_logger As IO.StreamWriter = Nothing
    'Convalida la lettura dei file gestiti da GSysFile
    Public Function Get_GISTALLERSYS(ByVal p_logger As IO.StreamWriter) As Boolean
        ' Returns True after a full parse. It returns False through ShowAnomaly when the file is
        ' missing or breaks a limit or value rule, and other exceptions propagate after the reader
        ' is closed. Each line is tested against every known tag in turn, not in an If/ElseIf
        ' chain. Each probe includes the trailing '=', so '@PROP::GIDESKCOBOL=' does not match a
        ' GIDESKCOBOL_LASTRUN line. Tags are matched on the upper-cased line, so their case in the
        ' file does not matter, while values keep their original case.
        Dim sview As IO.StreamReader = Nothing
        Try
            If gv_TraceOn Then
                ' With gv_TraceOn set, every public entry point in this module opens a message box
                ' first, so the call blocks until the user dismisses it.
                MsgBox("[TraceOn Get_GISTALLERSYS()]")
            End If
            ' Stores the caller's writer for WriteLogLine. When gv_LoggingOn is set, p_logger must
            ' not be Nothing, because every logging call below writes to it.
            m_logger = p_logger
            '
            gv_gistallersysdata = Nothing
            ' Assigning Nothing clears every field left by an earlier parse, so a field whose tag
            ' is absent from the file keeps its default instead of a stale value.
            With gv_gistallersysdata
                ' IsValid and the generic ErrorMessage stay like this on every failure path; the
                ' specific failures overwrite ErrorMessage before returning.
                .IsValid = False
                .ErrorMessage = "File non valido"
                'Inizializzo a 128 linee
                ReDim .GISTALLERSYSLines(128)
                ' VB array bounds are inclusive, so ReDim(32) gives indexes 0 to 32 and the line
                ' array above gets 0 to 128. The parse stops at 32 entries and at 128 lines, so
                ' the last slot of each is never filled.
                ReDim .GISPRODUCT(32)
                .ProductCount = 0
                ReDim .GISAPPLISTART(32)
                .AppliSTARTCount = 0
                '
                Dim v_Assemblies() As [Assembly]
                ' Writes the name and version of each assembly loaded in the current application
                ' domain, padded with dots to 32 characters, so the log records which library
                ' builds took part in the run.
                v_Assemblies = Thread.GetDomain.GetAssemblies
                Dim i_asblys As Integer = 0
                For i_asblys = 0 To (v_Assemblies.Length - 1)
                    WriteLogLine(v_Assemblies(i_asblys).GetName.Name.PadRight(32, "."c) & ": " & _
                                 v_Assemblies(i_asblys).GetName.Version.ToString)
                Next
                '
                WriteLogLine("****************************************************************")
                WriteLogLine("Start reading by GSYS.vb ....")
                WriteLogLine("gsys__gistallersysPath: " & gsys__gistallersysPath)
                ' A missing file returns False through anomaly 101 before any reader is opened,
                ' leaving IsValid False and gv_IsInitialized unchanged.
                If Not IO.File.Exists(gsys__gistallersysPath) Then
                    gv_gistallersysdata.ErrorMessage = "Impossibile accedere al file: " & gsys__gistallersysPath
                    WriteLogLine(gsys__gistallersysPath & " not found, anomaly 7")
                    Return ShowAnomaly(101)
                End If
                '
                Dim v_TotLines As Integer = 0
                ' Reads one line per pass until end of file. Every failure inside the loop closes
                ' the reader itself before returning, because the Catch below closes it only when
                ' an exception is thrown.
                sview = New IO.StreamReader(gsys__gistallersysPath)
                Dim readline As String
                Do
                    readline = sview.ReadLine
                    ' ReadLine returns Nothing only at end of file; an empty line comes back as an
                    ' empty string and is stored like any other line.
                    If readline Is Nothing Then
                        'fine file
                        Exit Do
                    End If
                    '
                    If v_TotLines >= 128 Then
                        'troppe linee
                        sview.Close()
                        ' The 128-line check runs before the line is classified. Once 128 ordinary
                        ' lines are stored, any further line fails with anomaly 102, even a
                        ' PRODUCT or APPLISTART line that would not use a slot.
                        gv_gistallersysdata.ErrorMessage = "File GISTALLER_V8.SYS anomalo"
                        WriteLogLine("[>>>ERROR<<<]... File GISTALLER_V8.SYS anomalo")
                        Return ShowAnomaly(102)
                    End If
                    '
                    WriteLogLine(">> readline >> " & readline)
                    '
                    If readline.ToUpper.IndexOf("@PROP::PRODUCT=") < 0 _
                       And readline.ToUpper.IndexOf("@PROP::APPLISTART=") < 0 Then
                        'riga NON PRODUCT
                        .GISTALLERSYSLines(v_TotLines) = readline
                        ' Only lines without PRODUCT or APPLISTART are counted and stored,
                        ' including blank lines, comments and section headers, so
                        ' Set_GistallerSysLines can replay them in their original order. Example:
                        ' a file of 10 lines with 2 PRODUCT lines ends with LineCount 8 and
                        ' ProductCount 2.
                        v_TotLines += 1
                    End If
                    '
                    'Gestisce il tag @PROP::PRODUCT=ptkvfx
                    If readline.ToUpper.IndexOf("@PROP::PRODUCT=") >= 0 Then
                        'riga PRODUCT
                        If .ProductCount >= 32 Then
                            'troppi prodotti!
                            sview.Close()
                            ' A 33rd PRODUCT line closes the reader and returns False through
                            ' anomaly 103. The products read so far stay in GISPRODUCT, but
                            ' IsValid stays False.
                            gv_gistallersysdata.ErrorMessage = "File GISTALLER_V8.SYS anomalo"
                            WriteLogLine("[>>>ERROR<<<]... File GISTALLER_V8.SYS anomalo")
                            Return ShowAnomaly(103)
                        End If
                        '
                        Dim successive() As String
                        ' The value is element 1 of the split on '=', the text after the first '='
                        ' up to any second one; the PRODUCT value is stored untrimmed.
                        successive = readline.Split("="c)
                        With gv_gistallersysdata
                            ' ProductCount serves as both the next free index and the count, so it
                            ' is read for the store before being incremented. WriteProductLines
                            ' later emits exactly indexes 0 to ProductCount - 1.
                            .GISPRODUCT(.ProductCount) = successive(1)
                            .ProductCount += 1
                        End With
                        WriteLogLine("added product: " & gv_gistallersysdata.GISPRODUCT(gv_gistallersysdata.ProductCount - 1))
                    End If
                    '
                    'Gestisce il tag @PROP::APPLISTART=sigla
                    If readline.ToUpper.IndexOf("@PROP::APPLISTART=") >= 0 Then
                        'riga APPLISTART
                        If .AppliSTARTCount >= 32 Then
                            'troppi APPLISTART!
                            sview.Close()
                            gv_gistallersysdata.ErrorMessage = "File GISTALLER_V8.SYS anomalo"
                            WriteLogLine("[>>>ERROR<<<]... File GISTALLER_V8.SYS anomalo")
                            Return ShowAnomaly(104)
                        End If
                        '
                        Dim successive() As String
                        successive = readline.Split("="c)
                        With gv_gistallersysdata
                            ' Same pattern as PRODUCT, with its own 32-entry limit enforced by
                            ' anomaly 104; APPLISTART values are kept in file order.
                            .GISAPPLISTART(.AppliSTARTCount) = successive(1)
                            .AppliSTARTCount += 1
                        End With
                        WriteLogLine("added product: " & gv_gistallersysdata.GISAPPLISTART(gv_gistallersysdata.AppliSTARTCount - 1))
                    End If
                    '
                    'Gestisce il tag @PROP::GSYSMINIMAL=x.xx.xxxx.xxxx
                    If readline.ToUpper.IndexOf("@PROP::GSYSMINIMAL=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        ' Scalar tags like this one are trimmed and simply overwrite the field, so
                        ' if a tag appears twice the last occurrence wins.
                        gv_gistallersysdata.GSYSMINIMAL = successive(1).Trim
                    End If
                    '
                    'Gestisce il tag @PROP::DVDLEVEL=x.xx.xxxx.xxxx
                    If readline.ToUpper.IndexOf("@PROP::DVDLEVEL=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISDVDLEVEL = successive(1).Trim
                    End If
                    '
                    'Gestisce il tag @PROP::OSDESC=descrizione del Sistema operativo
                    If readline.ToUpper.IndexOf("@PROP::OSDESC=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISOSDESC = successive(1).Trim
                        WriteLogLine("assume OSDESC: " & gv_gistallersysdata.GISOSDESC)
                    End If
                    '
                    'Gestisce il tag @PROP::OSLABEL=W2K_DVD
                    If readline.ToUpper.IndexOf("@PROP::OSLABEL=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISOSLABEL = successive(1).Trim
                        WriteLogLine("assume OSLABEL: " & gv_gistallersysdata.GISOSLABEL)
                    End If
                    '
                    'Gestisce il tag @PROP::OSPRODUCT=Windows Server 2003
                    If readline.ToUpper.IndexOf("@PROP::OSPRODUCT=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISOSPRODUCT = successive(1).Trim
                        WriteLogLine("assume OSPRODUCT: " & gv_gistallersysdata.GISOSPRODUCT)
                    End If
                    '
                    'Gestisce il tag @PROP::OSSP=1
                    If readline.ToUpper.IndexOf("@PROP::OSSP=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISOSSP = successive(1).Trim
                        WriteLogLine("assume OSSP: " & gv_gistallersysdata.GISOSSP)
                    End If
                    '
                    'Gestisce il tag @PROP::OSPA=64
                    If readline.ToUpper.IndexOf("@PROP::OSPA=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        ' IsWinOSx64 is True only for the exact trimmed text '64'; '32', 'x64' and
                        ' an empty value all give False.
                        gv_gistallersysdata.GISOSPA = successive(1).Trim
                        WriteLogLine("assume OSPA: " & gv_gistallersysdata.GISOSPA)
                        'IsWinOSx64
                        If gv_gistallersysdata.GISOSPA = "64" Then
                            'Windows 64 bit
                            gv_gistallersysdata.IsWinOSx64 = True
                        Else
                            'Windows non-64bit
                            gv_gistallersysdata.IsWinOSx64 = False
                        End If
                    End If
                    '
                    'Gestisce il tag @PROP::OSLANGID=0410
                    If readline.ToUpper.IndexOf("@PROP::OSLANGID=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISOSLANGID = successive(1).Trim
                        WriteLogLine("assume OSLANGID: " & gv_gistallersysdata.GISOSLANGID)
                    End If
                    '
                    'Gestisce il tag @PROP::TEMP=%TEMP%
                    If readline.ToUpper.IndexOf("@PROP::TEMP=") >= 0 Then
                        ' The text written after '=' is ignored: GISTEMP always comes from the
                        ' process's TEMP environment variable, and UpdateGISTALLERSYS writes the
                        ' literal '%TEMP%' back.
                        gv_gistallersysdata.GISTEMP = Environment.GetEnvironmentVariable("TEMP")
                        WriteLogLine("assume TEMP as %TEMP%: " & gv_gistallersysdata.GISTEMP)
                    End If
                    '
                    'Gestisce il tag @PROP::SYSTEMDRIVE=c:
                    If readline.ToUpper.IndexOf("@PROP::SYSTEMDRIVE=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        ' SYSTEMDRIVE and SYSTEMDIR are stored trimmed, for example 'c:' and
                        ' 'WINNT', and feed ElvoVexRootDir only after the loop ends, so their
                        ' order in the file does not matter.
                        gv_gistallersysdata.GISYSTEMDRIVE = successive(1).Trim
                        WriteLogLine("assume GiSystemDrive: " & gv_gistallersysdata.GISYSTEMDRIVE)
                    End If
                    '
                    'Gestisce il tag @PROP::SYSTEMDIR=WINNT
                    If readline.ToUpper.IndexOf("@PROP::SYSTEMDIR=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISYSTEMDIR = successive(1).Trim
                        WriteLogLine("assume GiSystemDir: " & gv_gistallersysdata.GISYSTEMDIR)
                    End If
                    '
                    'Gestisce il tag @PROP::APPLIDRIVE=d:
                    If readline.ToUpper.IndexOf("@PROP::APPLIDRIVE=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        ' APPLIDRIVE and APPLIDIR likewise feed AppliRootDir only after the loop
                        ' ends.
                        gv_gistallersysdata.GISAPPLIDRIVE = successive(1).Trim
                        WriteLogLine("assume GiSAppliDrive: " & gv_gistallersysdata.GISAPPLIDRIVE)
                    End If
                    '
                    'Gestisce il tag @PROP::APPLIDIR=WINNT
                    If readline.ToUpper.IndexOf("@PROP::APPLIDIR=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISAPPLIDIR = successive(1).Trim
                        WriteLogLine("assume GiSAppliDir: " & gv_gistallersysdata.GISAPPLIDIR)
                    End If
                    '
                    'Gestisce il tag @PROP::GIDESKCOBOL=C:\Program Files\Acucorp\
                    If readline.ToUpper.IndexOf("@PROP::GIDESKCOBOL=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        gv_gistallersysdata.GIDESKCOBOL = successive(1).Trim
                        WriteLogLine("assume GIDESKCOBOL: " & gv_gistallersysdata.GIDESKCOBOL)
                    End If
                    '
                    'Gestisce il tag @PROP::GIDESKCOBOL_LASTRUN=
                    If readline.ToUpper.IndexOf("@PROP::GIDESKCOBOL_LASTRUN=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        ' The LASTRUN entries are stored as trimmed text only; nothing in this
                        ' module parses them as dates.
                        gv_gistallersysdata.GIDESKCOBOL_LASTRUN = successive(1).Trim
                        WriteLogLine("assume GIDESKCOBOL_LASTRUN: " & gv_gistallersysdata.GIDESKCOBOL_LASTRUN)
                    End If
                    '
                    'Gestisce il tag @PROP::SERVERCOBOL=d:\
                    If readline.ToUpper.IndexOf("@PROP::SERVERCOBOL=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        gv_gistallersysdata.GISERVERCOBOL = successive(1).Trim
                        WriteLogLine("assume SERVERCOBOL: " & gv_gistallersysdata.GISERVERCOBOL)
                    End If
                    '
                    'Gestisce il tag @PROP::SERVERCOBOL_LASTRUN=
                    If readline.ToUpper.IndexOf("@PROP::SERVERCOBOL_LASTRUN=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        gv_gistallersysdata.GISERVERCOBOL_LASTRUN = successive(1).Trim
                        WriteLogLine("assume SERVERCOBOL_LASTRUN: " & gv_gistallersysdata.GISERVERCOBOL_LASTRUN)
                    End If
                    '
                    'Gestisce il tag @PROP::SELCOBOLMODE=1
                    If readline.ToUpper.IndexOf("@PROP::SELCOBOLMODE=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        ' CType converts the trimmed text through the enum's numeric value, so the
                        ' file holds a number such as '1'. A non-numeric value throws, and the
                        ' exception leaves the method after the Catch closes the reader.
                        ' UpdateGISTALLERSYS writes the value back as Int32 for the same reason.
                        gv_gistallersysdata.GISELCOBOLMODE = CType(successive(1).Trim, e__SelCobolMode)
                        WriteLogLine("assume GISELCOBOLMODE: " & gv_gistallersysdata.GISELCOBOLMODE.ToString)
                    End If
                    '
                    'Gestisce il tag @PROP::ACUCONNECTION=127.0.0.1:5000
                    If readline.ToUpper.IndexOf("@PROP::ACUCONNECTION=") >= 0 Then
                        Dim successive() As String
                        Dim ACUseparato() As String
                        'AcuHostIPName
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISACUCONNECTION = successive(1)
                        ACUseparato = successive(1).Split(":"c)
                        gv_gistallersysdata.AcuHostIPName = ACUseparato(0)
                        ' A non-numeric port closes the reader and returns False through anomaly
                        ' 105. A value with no ':' has no element 1, and the resulting exception
                        ' is rethrown after the Catch closes the reader.
                        If IsNumeric(ACUseparato(1)) Then
                            gv_gistallersysdata.AthinDefaultPort = Convert.ToInt32(ACUseparato(1))
                        Else
                            gv_gistallersysdata.ErrorMessage = "AthinDefaultPort non numerico: " & _
                                                               ACUseparato(1)
                            WriteLogLine("[>>>ERROR<<<]... AthinDefaultPort non numerico: " & _
                                         ACUseparato(1))
                            sview.Close()
                            Return ShowAnomaly(105)
                        End If
                        WriteLogLine("assume acuhostipname...: " & gv_gistallersysdata.AcuHostIPName)
                        WriteLogLine("assume athindefaultport: " & gv_gistallersysdata.AthinDefaultPort.ToString)
                    End If
                    '
                    'Gestisce il tag @PROP::FZSERVER=127.0.0.1:21
                    If readline.ToUpper.IndexOf("@PROP::FZSERVER=") >= 0 Then
                        Dim successive() As String
                        Dim FZserverseparato() As String
                        'FZserverDefaults
                        successive = readline.Split("="c)
                        gv_gistallersysdata.GISFZSERVER = successive(1)
                        FZserverseparato = successive(1).Split(":"c)
                        gv_gistallersysdata.FZserverHostIP = FZserverseparato(0)
                        If IsNumeric(FZserverseparato(1)) Then
                            gv_gistallersysdata.FZserverDefaultPort = Convert.ToInt32(FZserverseparato(1))
                        Else
                            gv_gistallersysdata.ErrorMessage = "FZserverDefaultPort non numerico: " & _
                                                               FZserverseparato(1)
                            WriteLogLine("[>>>ERROR<<<]... FZserverDefaultPort non numerico: " & _
                                         FZserverseparato(1))
                            sview.Close()
                            Return ShowAnomaly(106)
                        End If
                        WriteLogLine("assume FZserverHostIP.....: " & gv_gistallersysdata.FZserverHostIP)
                        WriteLogLine("assume FZserverDefaultPort: " & gv_gistallersysdata.FZserverDefaultPort.ToString)
                    End If
                    '
                    'Gestisce il tag @PROP::PREREQ=JRE
                    If readline.ToUpper.IndexOf("@PROP::PREREQ=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        ' PREREQ and RESPRO are stored as trimmed text only; nothing in this
                        ' module interprets them.
                        gv_gistallersysdata.GISPREREQ = successive(1).Trim
                        WriteLogLine("assume GISPREREQ: " & gv_gistallersysdata.GISPREREQ)
                    End If
                    '
                    'Gestisce il tag @PROP::TERMSRV=0|1
                    'legge anche il successivo e lo converte in "0" --> non acceso
                    'legge anche il successivo e lo converte in "1" --> acceso
                    If readline.ToUpper.IndexOf("@PROP::TERMSRV=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        ' GISTERMSRV keeps the raw text for rewriting, and TerminalServiceType
                        ' itself is never written to the file. Convert.ToInt32 accepts surrounding
                        ' spaces but throws on non-numeric text, which propagates. A number other
                        ' than 0 or 1 returns False through anomaly 107.
                        gv_gistallersysdata.GISTERMSRV = successive(1)
                        '
                        Dim xval As Integer = Convert.ToInt32(successive(1))
                        Select Case xval
                            Case 0
                                gv_gistallersysdata.TerminalServiceType = e__TerminalServices.NotActive
                            Case 1
                                gv_gistallersysdata.TerminalServiceType = e__TerminalServices.Application
                            Case Else
                                gv_gistallersysdata.ErrorMessage = "Tipo Terminal Service non gestito: " & _
                                                                   xval.ToString
                                WriteLogLine("[>>>ERROR<<<]... Tipo Terminal Service non gestito: " & _
                                             xval.ToString)
                                sview.Close()
                                Return ShowAnomaly(107)
                        End Select
                        WriteLogLine("assume terminalservice: " & gv_gistallersysdata.TerminalServiceType.ToString)
                    End If
                    '
                    'Gestisce il tag @PROP::RESPRO=0
                    If readline.ToUpper.IndexOf("@PROP::RESPRO=") >= 0 Then
                        Dim successive() As String = readline.Split("="c)
                        gv_gistallersysdata.GISRESPRO = successive(1).Trim
                        WriteLogLine("assume GISRESPRO: " & gv_gistallersysdata.GISRESPRO)
                    End If
                    '
                    'Gestisce il tag @PROP::DEBUGLEVEL=2
                    If readline.ToUpper.IndexOf("@PROP::DEBUGLEVEL=") >= 0 Then
                        Dim successive() As String
                        successive = readline.Split("="c)
                        ' GISDEBUGLEVEL keeps the raw text for rewriting, GistDebugLevel holds the
                        ' number and DebugLevel the enum. A non-numeric value gives anomaly 108,
                        ' and a number outside 0 to 4 gives anomaly 109.
                        gv_gistallersysdata.GISDEBUGLEVEL = successive(1)
                        '
                        If IsNumeric(successive(1)) Then
                            gv_gistallersysdata.GistDebugLevel = Convert.ToInt32(successive(1))
                        Else
                            gv_gistallersysdata.ErrorMessage = "DebugLevel sconosciuto: " & _
                                                               successive(1)
                            WriteLogLine("[>>>ERROR<<<]... DebugLevel sconosciuto: " & _
                                         successive(1))
                            sview.Close()
                            Return ShowAnomaly(108)
                        End If
                        ' Example: a value of '2' maps to e__DebugLevel.Basso and '4' to Avanzato;
                        ' 0 maps to NotDefined rather than being rejected.
                        Select Case gv_gistallersysdata.GistDebugLevel
                            Case 0
                                gv_gistallersysdata.DebugLevel = e__DebugLevel.NotDefined
                            Case 1
                                gv_gistallersysdata.DebugLevel = e__DebugLevel.NotDebug
                            Case 2
                                gv_gistallersysdata.DebugLevel = e__DebugLevel.Basso
                            Case 3
                                gv_gistallersysdata.DebugLevel = e__DebugLevel.Medio
                            Case 4
                                gv_gistallersysdata.DebugLevel = e__DebugLevel.Avanzato
                            Case Else
                                gv_gistallersysdata.ErrorMessage = "DebugLevel sconosciuto: " & _
                                                                   gv_gistallersysdata.GistDebugLevel.ToString
                                WriteLogLine("[>>>ERROR<<<]... DebugLevel sconosciuto: " & _
                                             gv_gistallersysdata.GistDebugLevel.ToString)
                                sview.Close()
                                Return ShowAnomaly(109)
                        End Select
                        WriteLogLine("assume debuglevel: " & gv_gistallersysdata.DebugLevel.ToString)
                    End If
                    '
                Loop
                ' Reaching this point means end of file with no limit or value error; the derived
                ' directories below depend on tags that may have appeared anywhere in the file.
                sview.Close()
                '
                WriteLogLine("GISYSTEMDIR..=" & .GISYSTEMDIR)
                WriteLogLine("GISYSTEMDRIVE=" & .GISYSTEMDRIVE)
                WriteLogLine("GISAPPLIDIR..=" & .GISAPPLIDIR)
                WriteLogLine("GISAPPLIDRIVE=" & .GISAPPLIDRIVE)
                '
                .LineCount = v_TotLines
                '
                If .GISYSTEMDIR.Substring(0, 1) = k__dsp Then
                    ' A directory starting with k__dsp is treated as the drive's root, so the
                    ' directory text is dropped and the result is drive & k__dsp.
                    .ElvoVexRootDir = .GISYSTEMDRIVE & k__dsp
                Else
                    ' Otherwise the result is drive, k__dsp, directory and a trailing k__dsp; for
                    ' example, 'c:' with 'WINNT' gives 'c:' & k__dsp & 'WINNT' & k__dsp. The
                    ' trailing separator matters because Get_SiglaIni_Sigla appends 'GiDesk\...'
                    ' directly to ElvoVexRootDir.
                    .ElvoVexRootDir = .GISYSTEMDRIVE & k__dsp & .GISYSTEMDIR & k__dsp
                End If
                '
                If .GISAPPLIDIR.Substring(0, 1) = k__dsp Then
                    .AppliRootDir = .GISAPPLIDRIVE & k__dsp
                Else
                    ' Unlike ElvoVexRootDir, this form has no trailing k__dsp. For example, "d:"
                    ' with "WINNT" gives "d:" & k__dsp & "WINNT", while the leading-k__dsp case
                    ' above gives "d:" & k__dsp. Code that appends to AppliRootDir has to allow
                    ' for both forms.
                    .AppliRootDir = .GISAPPLIDRIVE & k__dsp & .GISAPPLIDIR
                End If
                ' IsValid becomes True only once the root directories are derived. If the lines
                ' above throw, IsValid and gv_IsInitialized both stay False.
                .IsValid = True
                ' Nothing in this module resets gv_IsInitialized. After one successful parse it
                ' stays True even if a later call fails, while IsValid reflects the latest parse.
                gv_IsInitialized = True
            End With
            '
            'gv_gistallersysdata aggiornato
            Return True
        Catch ex As Exception
            'Il file non resta aperto
            If sview IsNot Nothing Then
                ' Closes the reader on any thrown exception, including a failed tag conversion,
                ' and then rethrows so the caller sees the original error; the early-return paths
                ' close the reader themselves.
                sview.Close()
            End If
            Throw
        End Try
    End Function
    '
    Public Function UpdateGISTALLERSYS(ByVal p_logger As IO.StreamWriter) As Boolean
        ' Rebuilds the whole file from the parsed fields in a fixed order, not from
        ' GISTALLERSYSLines. For the four composite tags, only the raw text fields are written:
        ' GISACUCONNECTION, GISFZSERVER, GISTERMSRV and GISDEBUGLEVEL. AcuHostIPName, the port
        ' numbers and DebugLevel are never written, so edits must go into the raw fields. PRODUCT
        ' and APPLISTART lines follow DVDLEVEL, up to ProductCount and AppliSTARTCount. The file
        ' must already exist, since SetAttributes is called on it first. If the Windows user is
        ' not in the Administrator role, the method returns False and leaves the file untouched.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn UpdateGISTALLERSYS()]")
            End If
            '
            My.User.InitializeWithWindowsUser()
            ' My.User is initialised with the current Windows identity before IsInRole is checked.
            ' Without Administrator membership, nothing is logged or written and False is
            ' returned.
            If Not (My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)) Then
                MsgBox("[Non è possibile aggiornare GISTALLER_V8.SYS" & vbCrLf & _
                       "L'attuale Utente Windows (" & _
                            System.Environment.UserName & _
                       ") non è Amministratore di questo PC.", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
                Return False
            End If
            '
            If gv_LoggingOn Then
                If p_logger Is Nothing Then
                    ' With logging on and no writer from the caller, the method opens its own log
                    ' in TEMP and closes it at the end. A writer passed by the caller is used as
                    ' is and left open.
                    m_logger = New IO.StreamWriter(Get_NewLogPathname)
                Else
                    m_logger = p_logger
                End If
            End If
            WriteLogLine("****************************************************************")
            WriteLogLine("[>>> DVD.8 Update MODE <<<] Start REwriting by GSysFile.vb 13037")
            WriteLogLine("gsys__gistallersysPath: " & gsys__gistallersysPath)
            '
            'Devo inserire tutte le righe
            IO.File.SetAttributes(gsys__gistallersysPath, IO.FileAttributes.Normal)
            'SputaGISTALLER
            Dim v_writer As New IO.StreamWriter(gsys__gistallersysPath)
            ' AutoFlush pushes each line to disk as it is written, so lines written before a
            ' failure are already in the file.
            v_writer.AutoFlush = True
            v_writer.WriteLine(";------------------------------------------------------------------------------------;")
            v_writer.WriteLine(";               NON MODIFICARE / COPIARE / CANCELLARE  QUESTO FILE !!                ;")
            v_writer.WriteLine(";                                                                                    ;")
            v_writer.WriteLine(";Le modifiche manuali impediranno il corretto funzionamento di GIS                   ;")
            v_writer.WriteLine(";                                                                                    ;")
            v_writer.WriteLine(";Copyright (C) 2005-2016 Valdetia Lab srl                                            ;")
            v_writer.WriteLine(";------------------------------------------------------------------------------------;")
            ' The header lines start with ';' and contain no @PROP:: tag, so a later
            ' Get_GISTALLERSYS keeps them as ordinary lines in GISTALLERSYSLines. The timestamp
            ' uses the local culture's long date and time formats.
            v_writer.WriteLine(";Last GSYSupdate: " & Now.ToLongDateString & " - " & Now.ToLongTimeString & ";")
            v_writer.WriteLine(";------------------------------------------------------------------------------------;")
            '
            v_writer.WriteLine("[SECTION_VERSION]")
            ' Each field is written exactly as it stands in gv_gistallersysdata. An empty field
            ' produces a tag with nothing after '=', which the next read stores as an empty value.
            v_writer.WriteLine("@PROP::GSYSMINIMAL=" & gv_gistallersysdata.GSYSMINIMAL)
            v_writer.WriteLine("@PROP::DVDLEVEL=" & gv_gistallersysdata.GISDVDLEVEL)
            ' In the regenerated file, the PRODUCT and APPLISTART lines sit inside
            ' SECTION_VERSION, right after DVDLEVEL.
            WriteProductLines(v_writer)
            v_writer.WriteLine("[SECTION_OS]")
            v_writer.WriteLine("@PROP::OSDESC=" & gv_gistallersysdata.GISOSDESC)
            v_writer.WriteLine("@PROP::OSLABEL=" & gv_gistallersysdata.GISOSLABEL)
            v_writer.WriteLine("@PROP::OSPRODUCT=" & gv_gistallersysdata.GISOSPRODUCT)
            v_writer.WriteLine("@PROP::OSSP=" & gv_gistallersysdata.GISOSSP)
            v_writer.WriteLine("@PROP::OSPA=" & gv_gistallersysdata.GISOSPA)
            v_writer.WriteLine("@PROP::OSLANGID=" & gv_gistallersysdata.GISOSLANGID)
            v_writer.WriteLine("[SECTION_DIRECTORY]")
            ' TEMP is always written as the literal '%TEMP%', because its parsed value comes from
            ' the environment and not from the file.
            v_writer.WriteLine("@PROP::TEMP=%TEMP%")
            v_writer.WriteLine("@PROP::SYSTEMDRIVE=" & gv_gistallersysdata.GISYSTEMDRIVE)
            v_writer.WriteLine("@PROP::SYSTEMDIR=" & gv_gistallersysdata.GISYSTEMDIR)
            v_writer.WriteLine("@PROP::APPLIDRIVE=" & gv_gistallersysdata.GISAPPLIDRIVE)
            v_writer.WriteLine("@PROP::APPLIDIR=" & gv_gistallersysdata.GISAPPLIDIR)
            v_writer.WriteLine("[SECTION_COBOL]")
            v_writer.WriteLine("@PROP::GIDESKCOBOL=" & gv_gistallersysdata.GIDESKCOBOL)
            v_writer.WriteLine("@PROP::GIDESKCOBOL_LASTRUN=" & gv_gistallersysdata.GIDESKCOBOL_LASTRUN)
            v_writer.WriteLine("@PROP::SERVERCOBOL=" & gv_gistallersysdata.GISERVERCOBOL)
            v_writer.WriteLine("@PROP::SERVERCOBOL_LASTRUN=" & gv_gistallersysdata.GISERVERCOBOL_LASTRUN)
            ' The enum is written as its number so that the CType in Get_GISTALLERSYS can convert
            ' it back; the enum name would not convert.
            v_writer.WriteLine("@PROP::SELCOBOLMODE=" & CType(gv_gistallersysdata.GISELCOBOLMODE, Int32).ToString)
            ' Only the raw ACUCONNECTION text is written, and the host and port are derived from
            ' it again on the next read.
            v_writer.WriteLine("@PROP::ACUCONNECTION=" & gv_gistallersysdata.GISACUCONNECTION)
            v_writer.WriteLine("[SECTION_FTP]")
            v_writer.WriteLine("@PROP::FZSERVER=" & gv_gistallersysdata.GISFZSERVER)
            v_writer.WriteLine("[SECTION_OPTIONS]")
            v_writer.WriteLine("@PROP::PREREQ=" & gv_gistallersysdata.GISPREREQ)
            v_writer.WriteLine("@PROP::TERMSRV=" & gv_gistallersysdata.GISTERMSRV)
            v_writer.WriteLine("@PROP::RESPRO=" & gv_gistallersysdata.GISRESPRO)
            v_writer.WriteLine("@PROP::DEBUGLEVEL=" & gv_gistallersysdata.GISDEBUGLEVEL)
            '
            v_writer.Close()
            v_writer = Nothing
            ' The file is set back to ReadOnly, Hidden and System after each write. The reset to
            ' Normal before opening is what lets the next rewrite open the file for writing.
            IO.File.SetAttributes(gsys__gistallersysPath, (IO.FileAttributes.ReadOnly Or _
                                                           IO.FileAttributes.Hidden Or _
                                                           IO.FileAttributes.System))
            '
            If gv_LoggingOn Then
                'Chiudo il log file
                If p_logger Is Nothing Then
                    ' Only a log opened by this call is closed; a writer supplied by the caller
                    ' stays open.
                    m_logger.Close()
                End If
            End If
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    'riscrive il file con le righe in memoria
    Public Function Set_GistallerSysLines(ByVal p_logger As IO.StreamWriter) As Boolean
        ' Writes GISTALLERSYSLines back verbatim, then the PRODUCT and APPLISTART lines, typically
        ' after ModifyOneTagLine edits. If the Windows user is not in the Administrator role, it
        ' returns False and leaves the file untouched. Unlike UpdateGISTALLERSYS, it always
        ' replaces m_logger with p_logger and never opens or closes a log. With gv_LoggingOn set,
        ' p_logger must therefore not be Nothing.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Set_GistallerSysLines()]")
            End If
            '
            My.User.InitializeWithWindowsUser()
            ' Same Administrator check as UpdateGISTALLERSYS; the logger is taken over only after
            ' the check passes.
            If Not (My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)) Then
                MsgBox("Non è possibile aggiornare GISTALLER_V8.SYS" & vbCrLf & _
                       "L'attuale Utente Windows (" & _
                            System.Environment.UserName & _
                       ") non è Amministratore di questo PC.", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
                Return False
            End If
            '
            m_logger = p_logger
            ' Logs each loaded assembly's name and version, as Get_GISTALLERSYS does, before the
            ' rewrite begins.
            Dim v_Assemblies() As [Assembly]
            v_Assemblies = Thread.GetDomain.GetAssemblies
            Dim i_asblys As Integer = 0
            For i_asblys = 0 To (v_Assemblies.Length - 1)
                WriteLogLine(v_Assemblies(i_asblys).GetName.Name.PadRight(32, "."c) & ": " & _
                             v_Assemblies(i_asblys).GetName.Version.ToString)
            Next
            WriteLogLine("****************************************************************")
            WriteLogLine("Start writing lines....")
            WriteLogLine("****************************************************************")
            WriteLogLine("gsys__gistallersysPath: " & gsys__gistallersysPath)
            '
            IO.File.SetAttributes(gsys__gistallersysPath, IO.FileAttributes.Normal)
            'SputaGISTALLER
            Dim v_writer As New IO.StreamWriter(gsys__gistallersysPath)
            ' The array is walked from index 0, so lines come out in the order they were read,
            ' with any ModifyOneTagLine replacements in place.
            Dim i_line As String
            For Each i_line In gv_gistallersysdata.GISTALLERSYSLines
                ' Writing stops at the first Nothing entry, after the last stored line. Blank
                ' lines are stored like any other line and written back. When the array is
                ' full, the always-empty index 128 ends the loop.
                If i_line Is Nothing Then
                    'nessuna riga: fine delle righe
                    Exit For
                End If
                '
                WriteLogLine(">> writeline >> " & i_line)
                ' Each stored line is written unchanged, including the comment header and the
                ' section lines.
                v_writer.WriteLine(i_line)
            Next
            'PRODUCT e APPLISTART non stanno in GISTALLERSYSLines
            WriteProductLines(v_writer)
            ' By the time the writer closes, the PRODUCT and APPLISTART lines follow every stored
            ' line. In the rewritten file they therefore sit at the end whatever their original
            ' position, and a later parse collects them wherever they are.
            v_writer.Close()
            '
            IO.File.SetAttributes(gsys__gistallersysPath, (IO.FileAttributes.ReadOnly Or _
                                                           IO.FileAttributes.Hidden Or _
                                                           IO.FileAttributes.System))
            WriteLogLine("****************************************************************")
            WriteLogLine("End writing lines")
            WriteLogLine("****************************************************************")
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    'Modifica una sola linea dentro GISTALLERSYSLines
    '
    Public Function ModifyOneTagLine(ByVal p_tag As String, _
                                     ByVal p_newvalue As String) As Boolean
        ' Edits only the in-memory line array, so Set_GistallerSysLines must run afterwards to put
        ' the change on disk. Only the first matching line is replaced. PRODUCT and APPLISTART
        ' lines cannot be edited here because they are not in the array.
        Dim RC As Boolean = False
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn ModifyOneTagLine()]")
            End If
            'Cerco p_tag
            For i As Integer = 0 To (gv_gistallersysdata.GISTALLERSYSLines.Length - 1)
                ' The match is a case-sensitive substring search, unlike the upper-cased matching
                ' in Get_GISTALLERSYS. For a stored line '@PROP::DVDLEVEL=1', the tag 'DVDLEVEL='
                ' is found at index 7. Including the '=' in p_tag keeps 'GIDESKCOBOL=' from
                ' matching a GIDESKCOBOL_LASTRUN line.
                If gv_gistallersysdata.GISTALLERSYSLines(i) IsNot Nothing AndAlso _
                   gv_gistallersysdata.GISTALLERSYSLines(i).IndexOf(p_tag) > 0 Then
                    ' The whole line is rebuilt. Every '=' in p_tag is removed and a single one is
                    ' added back, so both 'DVDLEVEL=' and 'DVDLEVEL' give '@PROP::DVDLEVEL=' &
                    ' p_newvalue. p_tag is expected without the '@PROP::' prefix, because the
                    ' prefix is added here.
                    gv_gistallersysdata.GISTALLERSYSLines(i) = "@PROP::" & p_tag.Replace("=", String.Empty) & "=" & p_newvalue
                    RC = True
                    'Script aggiornato
                    Exit For
                End If
            Next
            ' ErrorMessage is set only when no line matched; a success leaves any earlier message
            ' untouched.
            If Not RC Then
                gv_gistallersysdata.ErrorMessage = "[>>>GSYSERROR<<<],  non trovo il tag: " & p_tag
            End If
            Return RC
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    Public Function Get_SiglaIni(ByVal p_Sigla As String) As Boolean
        ' Reads the per-sigla ini first and then the shared Gis ini, stopping at the first one
        ' that returns False. The order matters because Get_SiglaIni_Sigla clears gv_InfoSigla and
        ' Get_SiglaIni_Gis adds to it.
        Try
            If Not Get_SiglaIni_Sigla(p_Sigla) Then
                Return False
            End If
            If Not Get_SiglaIni_Gis(p_Sigla) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    'Ritorna lo SiglaIni, per la sigla passata 
    'Ritorna gv_gideskini - path completo di sigla.ini e setta gv_InfoSigla
    Public Function Get_SiglaIni_Sigla(ByVal p_Sigla As String) As Boolean
        ' Requires Get_GISTALLERSYS to have run first, because the path is built on
        ' ElvoVexRootDir. Fills gv_InfoSigla from the per-sigla ini. The reader is kept in
        ' gv_gpSiglaIniSigla, and Set_SiglaIni_Sigla reuses its FileName.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Get_SiglaIni_Sigla] --> p_sigla: " & p_Sigla)
            End If
            ' gv_InfoSigla is cleared before it is refilled, so fields not read below keep their
            ' defaults and nothing from an earlier sigla survives.
            gv_InfoSigla = Nothing
            ' gv_gideskini keeps the ${sigla} placeholder; only the local path has it replaced.
            ' For sigla "AB" the path is ElvoVexRootDir & "GiDesk\AB" & k__dsp & "ini" & k__dsp &
            ' "sigla.ini".
            gv_gideskini = gv_gistallersysdata.ElvoVexRootDir & _
                           "GiDesk\${sigla}" & _
                            k__dsp & "ini" & _
                            k__dsp & _
                            "sigla.ini"
            ' The sigla is stored before any file access, so it is set even when the ini is
            ' missing and the method returns False.
            gv_InfoSigla.Sigla = p_Sigla
            ' Each call creates a fresh reader, replacing the one that Set_SiglaIni_Sigla would
            ' otherwise reuse.
            gv_gpSiglaIniSigla = New GisIniFile.GetPut
            '
            Dim v_gideskini_compl As String = gv_gideskini.Replace("${sigla}", p_Sigla)
            ' A missing ini shows a critical message box and then returns False through anomaly
            ' 111. Unlike the Gis ini, this file is never created here.
            If Not IO.File.Exists(v_gideskini_compl) Then
                MsgBox("GSYS: Impossibile accedere al file ini della sigla: " & v_gideskini_compl, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
                Return ShowAnomaly(111)
            End If
            With gv_gpSiglaIniSigla
                ' SectionName is set once per section, and EntryName and DefaultValue are set
                ' before each GetValue; any added read must keep that order.
                .FileName = v_gideskini_compl
                'Sezione ISCOBOL
                .SectionName = "ISCOBOL"
                '.On
                .EntryName = "On"
                .DefaultValue = "0"
                ' The ISCOBOL entries are read here, but Set_SiglaIni_Sigla never writes them
                ' back.
                gv_InfoSigla.ISCOBOL.IsOn = .GetValue
                '.iscclient="AcuThin, AcuCVM"
                .EntryName = "iscclient"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.iscclient = .GetValue
                '.args="101"
                .EntryName = "args"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.args = .GetValue
                '.hostname
                'non gestito
                .EntryName = "hostname"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.hostname = .GetValue
                '.localconfig="isclocal"
                'non gestito
                .EntryName = "localconfig"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.localconfig = .GetValue
                '.look="system"
                'non gestito
                .EntryName = "look"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.look = .GetValue
                '.port=35304
                'non gestito
                .EntryName = "port"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.port = .GetValue
                '.program="gideskb"
                'non gestito
                .EntryName = "program"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.program = .GetValue
                '.remoteconfig="iscremote"
                'non gestito
                .EntryName = "remoteconfig"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.remoteconfig = .GetValue
                '.Debug="0"
                .EntryName = "Debug"
                .DefaultValue = "0"
                gv_InfoSigla.ISCOBOL.IsDebug = .GetValue
                '.DebugPrefix
                'non gestito
                .EntryName = "DebugPrefix"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.DebugPrefix = .GetValue
                '.DebugPort="21002"
                'non gestito
                .EntryName = "DebugPort"
                .DefaultValue = String.Empty
                gv_InfoSigla.ISCOBOL.DebugPort = .GetValue
                'Sezione ACUCORP
                .SectionName = "ACUCORP"
                '.Version="6031"
                .EntryName = "Version"
                ' Unlike the ISCOBOL entries, Version and VersionFolder use '7032' and '700' as
                ' their DefaultValue instead of an empty string.
                .DefaultValue = "7032"
                gv_InfoSigla.AcuCorp.Version = .GetValue
                '.VersionFolder="600"
                .EntryName = "VersionFolder"
                .DefaultValue = "700"
                gv_InfoSigla.AcuCorp.VersionFolder = .GetValue
                '.ComandoThin="..\GiDesk\AcuCorp\${VERSIONE}\ac1.1201\bin\aculocnt.exe"
                .EntryName = "ComandoThin"
                .DefaultValue = String.Empty
                gv_InfoSigla.AcuCorp.AcuThinCmd = .GetValue
                '.OpzioniThin="-e:SI_SEi_ -i:5000 -h:PC0-1 -g:0t5000 -d:0t0 -r:y"
                .EntryName = "OpzioniThin"
                .DefaultValue = String.Empty
                gv_InfoSigla.AcuCorp.AcuThinParms = .GetValue
                '.PortaThin="5000"
                .EntryName = "PortaThin"
                .DefaultValue = "16001"
                ' PortaThin is converted with Convert.ToInt32, so a non-numeric entry throws and
                ' the exception is rethrown to the caller; its DefaultValue is '16001'.
                gv_InfoSigla.AcuCorp.AcuThinPortNo = Convert.ToInt32(.GetValue)
                '.ComandoCVM="..\GiDesk\AcuCorp\${VERSIONE}\ac1.1201\bin\acucblgn.exe"
                .EntryName = "ComandoCVM"
                .DefaultValue = String.Empty
                gv_InfoSigla.AcuCorp.CVMCmd = .GetValue
                '.[OpzioniCVM]
                .EntryName = "OpzioniCVM"
                .DefaultValue = String.Empty
                gv_InfoSigla.AcuCorp.CVMParms = .GetValue
                'Sezione GIDESK
                .SectionName = "GIDESK"
                'TipoClient=ACUTHIN ora è obbligatorio così
                .EntryName = "TipoClient"
                .DefaultValue = "NULL"
                ' TipoClient is compared in lower case: 'AcuThin' maps to AcuThin and 'AcuCVM' to
                ' AcuCVM. Anything else, including the 'NULL' default, maps to Unknown.
                Dim v_TipoClient As String = .GetValue.ToLower
                If gv_TraceOn Then
                    MsgBox("[TraceOn]-> Sigla: " & p_Sigla & " - TipoClient: " & v_TipoClient)
                End If
                Select Case v_TipoClient
                    Case "acuthin" : gv_InfoSigla.GiDesk.ClientType = e__GideskConfig.AcuThin
                    Case "acucvm" : gv_InfoSigla.GiDesk.ClientType = e__GideskConfig.AcuCVM
                    Case Else : gv_InfoSigla.GiDesk.ClientType = e__GideskConfig.Unknown
                End Select
                '.Connessione="RA|LA|RB|LB"
                .EntryName = "Connessione"
                .DefaultValue = "RA"
                ' Connessione is compared in upper case, and any value other than RA, RB, LA or LB
                ' falls back to RA, the same as the default. Set_SiglaIni_Sigla writes the enum
                ' name, which maps back here.
                Select Case .GetValue.ToUpper
                    Case "RA" : gv_InfoSigla.GiStudio.ConnectMode = e__GideskConnectMode.RA
                    Case "RB" : gv_InfoSigla.GiStudio.ConnectMode = e__GideskConnectMode.RB
                    Case "LA" : gv_InfoSigla.GiStudio.ConnectMode = e__GideskConnectMode.LA
                    Case "LB" : gv_InfoSigla.GiStudio.ConnectMode = e__GideskConnectMode.LB
                    Case Else : gv_InfoSigla.GiStudio.ConnectMode = e__GideskConnectMode.RA
                End Select
                '.GIScreenMode=1|0
                '1=WideScreen (1280)
                '0=classico (1024)
                .EntryName = "ScreenMode"
                .DefaultValue = "0"
                gv_InfoSigla.GiDesk.ScreenMode = .GetValue
                'Sezione giserver
                .SectionName = "giserver"
                '.nomeserver
                'non gestito
                .EntryName = "NomeServer"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiServer.ServerName = .GetValue
                '.ipserver
                'non gestito
                .EntryName = "IPserver"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiServer.ServerIP = .GetValue
                'Sezione GISTALLER
                .SectionName = "GISTALLER"
                .EntryName = "Versione"
                .DefaultValue = "0.0.0.0"
                gv_InfoSigla.Gistaller.Version = GisHelperFx.CommonFX.CFX_String2VGist(.GetValue)
                '.DataAggiornamento
                .EntryName = "DataAggiornamento"
                .DefaultValue = String.Empty
                gv_InfoSigla.Gistaller.LastUp_Date = .GetValue
                '.OraAggiornamento
                .EntryName = "OraAggiornamento"
                .DefaultValue = String.Empty
                gv_InfoSigla.Gistaller.LastUp_Time = .GetValue
                'Sezione GISlocal
                .SectionName = "GISlocal"
                '.GISroot
                .EntryName = "GisRoot"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiSLocal.GisRootPath = .GetValue
                'Sezione GISTUDIO
                .SectionName = "GISTUDIO"
                '.GIStmpNetPath="0"
                '[V4]
                .EntryName = "GIStmpNetPath"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiStudio.GIStmpNetPath = .GetValue
                'Sezione GISTUDIO
                .SectionName = "GISTUDIO"
                '.DiscoLavoro="d:"
                'JIRA-304
                .EntryName = "DiscoLavoro"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiStudio.AppliWorkingDrive = .GetValue
                '.DirLavoro="WINNT"
                'JIRA-304
                .EntryName = "DirLavoro"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiStudio.AppliWorkingDir = .GetValue
                '.PCLViewCmd="PCLVIEW.EXE"
                .EntryName = "PCLViewCmd"
                .DefaultValue = String.Empty
                ' '${GISYSTEM}' is expanded to ElvoVexRootDir & 'GiDesk\Gis' & k__dsp & 'System'
                ' when read. Set_SiglaIni_Sigla therefore writes the expanded path back, not the
                ' placeholder.
                gv_InfoSigla.GiStudio.PCLViewCmd = .GetValue.Replace("${GISYSTEM}", _
                                                                     gv_gistallersysdata.ElvoVexRootDir & "GiDesk\Gis" & k__dsp & "System")
                '.PCLViewParms=
                .EntryName = "PCLViewParms"
                .DefaultValue = String.Empty
                gv_InfoSigla.GiStudio.PCLViewParms = .GetValue
                'Sezione GISTERMINAL
                .SectionName = "GISTERMINAL"
                '.ServiceType=ApplicationServer
                .EntryName = "ServiceType"
                ' ServiceType is kept as text, with the enum name of NotActive as its default, and
                ' Set_SiglaIni_Sigla writes the text back unchanged.
                .DefaultValue = e__TerminalServices.NotActive.ToString
                gv_InfoSigla.GisTerminal.ServiceType = .GetValue
                'chiusura Object
            End With
            'Ritorno TRUE
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    Public Function Get_SiglaIni_Gis(ByVal p_Sigla As String) As Boolean
        ' Reads version data from the single shared ini under 'GiDesk\Gis', not from the sigla
        ' folder, so p_Sigla is used only for tracing. A missing file is first created with seed
        ' values. gv_InfoSigla is not cleared here; the GiDesk and GiDeskTECNO versions are added
        ' to what Get_SiglaIni_Sigla loaded.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Get_SiglaIni_Gis] --> p_sigla: " & p_Sigla)
            End If
            ' gv_gideskini is overwritten with the Gis ini path, so after Get_SiglaIni it no
            ' longer holds the sigla template built by Get_SiglaIni_Sigla.
            gv_gideskini = gv_gistallersysdata.ElvoVexRootDir & _
                           "GiDesk\Gis" & _
                            k__dsp & "ini" & _
                            k__dsp & _
                            "sigla.ini"
            '
            '20.10.05
            gv_gpSiglaIniGis = New GisIniFile.GetPut
            '
            'CHeck file, if NOT EXISTS Create SECTION only
            If Not File.Exists(gv_gideskini) Then
                Dim FileProp As System.IO.StreamWriter
                ' The three section headers are written first so the file exists before the ini
                ' object writes entries into it.
                FileProp = New StreamWriter(gv_gideskini)
                FileProp.WriteLine("[GIDESK]")
                FileProp.WriteLine("[GIDESKTECNO]")
                FileProp.WriteLine("[GISTALLER]")
                FileProp.Close()
                With gv_gpSiglaIniGis
                    .FileName = gv_gideskini
                    '---------
                    ';Versione di GisDesk
                    '-------------------
                    '[GIDESK]
                    '
                    'Versione=3.0.0116.0901
                    .SectionName = "GIDESK"
                    .EntryName = "Versione"
                    'se il file NON esiste, settare
                    'un valore minimo x.xx.xxxx.xxxx
                    .SetValue = "3.4.0000.0000"
                    ' Each seed entry is set with SetValue and then PutValue, and success is
                    ' checked only once, after Commit.
                    .PutValue()
                    '
                    ';Data/ora di aggiornamento dei file binari di GisDesk
                    ';Il valore viene automaticamente preso dalla lettura della data ultimo aggiornamento
                    ';del file IMAGEGIS.VBR all'atto della lettura
                    '.VersionFileTime=6da4c28e-2491-47b7-a0cf-8970dbb1a0d2
                    .EntryName = "VersionFileTime"
                    .SetValue = "0"
                    .PutValue()
                    '
                    ';Versione di GISDeskTECNO
                    '-------------------
                    '[GIDESKTECNO]
                    '
                    'Versione=3.0.0116.0901
                    .SectionName = "GIDESKTECNO"
                    .EntryName = "Versione"
                    'se il file NON esiste, settare
                    'un valore minimo x.xx.xxxx.xxxx
                    .SetValue = "3.5.0000.0000"
                    .PutValue()
                    '
                    ';Data/ora di aggiornamento dei file binari di GisDesk
                    ';Il valore viene automaticamente preso dalla lettura della data ultimo aggiornamento
                    ';del file IMAGEGIS.VBR all'atto della lettura
                    '.VersionFileTime=6da4c28e-2491-47b7-a0cf-8970dbb1a0d2
                    .EntryName = "VersionFileTime"
                    .SetValue = "0"
                    .PutValue()
                    '
                    ';------------------------------------------------------------
                    ';Date/ora di ultimo aggiornamento di GIS.
                    ';------------------------------------------------------------
                    '.[GISTALLER]
                    .SectionName = "GISTALLER"
                    '.DataAggiornamento="04.02.16"
                    .EntryName = "DataAggiornamento"
                    ' The seed records the creation moment in the local culture's long date and
                    ' time formats.
                    .SetValue = Now.ToLongDateString
                    .PutValue()
                    '.OraAggiornamento="17:17:21.781"
                    .EntryName = "OraAggiornamento"
                    .SetValue = Now.ToLongTimeString
                    .PutValue()
                    '.Versione
                    .EntryName = "Versione"
                    .SetValue = "0.0.0.0"
                    .PutValue()
                    '    
                    .Commit()
                    '
                    If Not .IsLastOpOk Then
                        ' A failed Commit shows a critical message box and returns False through
                        ' anomaly 112, before any value is read.
                        MsgBox("GSYS: Impossibile creare il file ini della sigla: " & gv_gideskini, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
                        Return ShowAnomaly(112)
                    End If
                    '    
                End With
            End If
            'Leggo il file ini, come minimo ci sarà la sola [GISTALLER]
            With gv_gpSiglaIniGis
                'Sezione GIDESK
                .FileName = gv_gideskini
                .SectionName = "GIDESK"
                '.Versione="3.0.0116.0901"
                .EntryName = "Versione"
                .DefaultValue = "0.0.0.0"
                ' Reading runs whether the file was just created or already existed, so on first
                ' use the seeded '3.4.0000.0000' and '3.5.0000.0000' become the GiDesk and
                ' GiDeskTECNO versions.
                gv_InfoSigla.GiDesk.Version = GisHelperFx.CommonFX.CFX_String2VGist(.GetValue)
                '.VersionFileTime="6da4c28e-2491-47b7-a0cf-8970dbb1a0d2"
                '20.10.05
                .EntryName = "VersionFileTime"
                .DefaultValue = "0"
                ' VersionFileTime is kept as text, with '0' as its DefaultValue.
                gv_InfoSigla.GiDesk.VersionFileTime = .GetValue
                'Sezione GidDeskTecno
                .SectionName = "GIDESKTECNO"
                '.Versione="3.0.0116.0901"
                .EntryName = "Versione"
                .DefaultValue = "0.0.0.0"
                gv_InfoSigla.GiDeskTECNO.Version = GisHelperFx.CommonFX.CFX_String2VGist(.GetValue)
                '.VersionFileTime="6da4c28e-2491-47b7-a0cf-8970dbb1a0d2"
                '20.10.05
                .EntryName = "VersionFileTime"
                .DefaultValue = "0"
                gv_InfoSigla.GiDeskTECNO.VersionFileTime = .GetValue
                'chiusura Object
            End With

            'Ritorno TRUE
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    Public Function Get_SessionName() As String
        ' Returns the SESSIONNAME environment variable after cleaning it, and stores the result in
        ' gv_sessionname as well.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Get_SessionName()]")
            End If
            gv_sessionname = Environment.GetEnvironmentVariable("SESSIONNAME")
            ' A missing variable comes back as Nothing and is handled first, so Trim is never
            ' called on Nothing; both missing and blank values give 'Console'.
            If gv_sessionname Is Nothing Then
                gv_sessionname = "Console"
                Return gv_sessionname
            End If
            ' A value made only of spaces counts as blank. Any other value has '#' and spaces
            ' removed, so 'RDP-Tcp#3' becomes 'RDP-Tcp3'.
            If gv_sessionname.Trim().Length = 0 Then
                'Poco plausibile
                gv_sessionname = "Console"
                Return gv_sessionname
            End If
            'Toglie # e spazi
            gv_sessionname = gv_sessionname.Replace("#", String.Empty).Replace(" ", String.Empty)
            '
            Return gv_sessionname
        Catch ex As Exception
            Throw
        End Try
    End Function

    '
    Public Function Set_SiglaIni() As Boolean
        ' Writes the sigla ini before the Gis ini and stops at the first failure. Both writers
        ' come from the last Get_SiglaIni, so that call must have run first.
        Try
            If Not Set_SiglaIni_Sigla() Then
                Return False
            End If
            If Not Set_SiglaIni_Gis() Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    Public Function Set_SiglaIni_Sigla() As Boolean
        ' Writes gv_InfoSigla back through gv_gpSiglaIniSigla, whose FileName is still the one set
        ' by Get_SiglaIni_Sigla, and commits once at the end. Only part of what was read is
        ' written: the ISCOBOL section and the GISTALLER dates are left as they are in the file.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Set_SiglaIni_Sigla()] --> gv_InfoSigla.Sigla: " & gv_InfoSigla.Sigla)
            End If
            With gv_gpSiglaIniSigla
                'GISTALLER
                .SectionName = "GISTALLER"
                .EntryName = "Versione"
                .SetValue = GisHelperFx.CommonFX.CFX_Ver2String(gv_InfoSigla.Gistaller.Version)
                .PutValue()
                '
                'GIDESK
                .SectionName = "GIDESK"
                '.TipoClient=ACUTHIN ora è obbligatorio così
                .EntryName = "TipoClient"
                .DefaultValue = "NULL"
                ' Unknown is written as 'Unknown', which reads back as Unknown because it matches
                ' neither 'acuthin' nor 'acucvm'.
                Select Case gv_InfoSigla.GiDesk.ClientType
                    Case e__GideskConfig.AcuThin: .SetValue = "AcuThin" : .PutValue()
                    Case e__GideskConfig.AcuCVM: .SetValue = "AcuCVM" : .PutValue()
                    Case Else : .SetValue = "Unknown" : .PutValue()
                End Select
                '
                'Connessione="RA|LA|RB|LB"
                .EntryName = "Connessione"
                ' The enum name, such as 'RA', is written so that the upper-case match in
                ' Get_SiglaIni_Sigla maps it back.
                .SetValue = gv_InfoSigla.GiStudio.ConnectMode.ToString
                .PutValue()
                '.GIScreenMode=1|0
                '1=WideScreen (1280)
                '0=classico (1024)
                .EntryName = "ScreenMode"
                .SetValue = gv_InfoSigla.GiDesk.ScreenMode
                .PutValue()
                'Sezione giserver
                .SectionName = "giserver"
                '.nomeserver
                .EntryName = "NomeServer"
                .SetValue = gv_InfoSigla.GiServer.ServerName
                .PutValue()
                '.ipserver
                .EntryName = "IPserver"
                .SetValue = gv_InfoSigla.GiServer.ServerIP
                .PutValue()
                'giStudio
                .SectionName = "GISTUDIO"
                .EntryName = "GIStmpNetPath"
                .SetValue = gv_InfoSigla.GiStudio.GIStmpNetPath
                .PutValue()
                'JIRA-304
                .EntryName = "DiscoLavoro"
                .SetValue = gv_InfoSigla.GiStudio.AppliWorkingDrive
                .PutValue()
                'JIRA-304
                .EntryName = "DirLavoro"
                .SetValue = gv_InfoSigla.GiStudio.AppliWorkingDir
                .PutValue()
                '.PCLViewCmd="PCLVIEW.EXE"
                .EntryName = "PCLViewCmd"
                .SetValue = gv_InfoSigla.GiStudio.PCLViewCmd
                .PutValue()
                '.PCLViewParms=
                .EntryName = "PCLViewParms"
                .SetValue = gv_InfoSigla.GiStudio.PCLViewParms
                .PutValue()
                'SezioneACUCORP
                .SectionName = "ACUCORP"
                '.Version="6031"
                '[V4]
                .EntryName = "Version"
                .SetValue = gv_InfoSigla.AcuCorp.Version
                .PutValue()
                '.VersionFolder="600"
                '[V4]
                .EntryName = "VersionFolder"
                .SetValue = gv_InfoSigla.AcuCorp.VersionFolder
                .PutValue()
                '.ComandoThin="..\GiDesk\AcuCorp\${VERSIONE}\ac1.1201\bin\aculocnt.exe"
                .EntryName = "ComandoThin"
                .SetValue = gv_InfoSigla.AcuCorp.AcuThinCmd
                .PutValue()
                '.OpzioniThin="-e:SI_SEi_ -i:5000 -h:PC0-1 -g:0t5000 -d:0t0 -r:y"
                .EntryName = "OpzioniThin"
                .SetValue = gv_InfoSigla.AcuCorp.AcuThinParms
                .PutValue()
                '.PortaThin="5000"
                .EntryName = "PortaThin"
                ' The port is written as plain digits so that the reader's Convert.ToInt32 accepts
                ' it.
                .SetValue = gv_InfoSigla.AcuCorp.AcuThinPortNo.ToString
                .PutValue()
                '.ComandoCVM="..\GiDesk\AcuCorp\${VERSIONE}\ac1.1201\bin\acucblgn.exe"
                .EntryName = "ComandoCVM"
                .SetValue = gv_InfoSigla.AcuCorp.CVMCmd
                .PutValue()
                '.[OpzioniCVM]
                '[V4]
                .EntryName = "OpzioniCVM"
                .SetValue = gv_InfoSigla.AcuCorp.CVMParms
                .PutValue()
                'GisLocal
                .SectionName = "GISlocal"
                .EntryName = "GisRoot"
                .SetValue = gv_InfoSigla.GiSLocal.GisRootPath
                .PutValue()
                'Service Type
                .SectionName = "GISTERMINAL"
                .EntryName = "ServiceType"
                .SetValue = gv_InfoSigla.GisTerminal.ServiceType
                .PutValue()
                ' Commit runs once after every entry is set, and IsLastOpOk after it becomes the
                ' return value, so a failed write returns False instead of throwing.
                .Commit()
                Return .IsLastOpOk
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Writes the Gis ini's version entries from gv_InfoSigla with the writer created by
    ''' Get_SiglaIni_Gis, committing once at the end. The GISTALLER Versione is written here too,
    ''' although Get_SiglaIni_Gis never reads it back from this file.
    ''' </summary>
    Public Function Set_SiglaIni_Gis() As Boolean
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Set_SiglaIni_Gis()] --> gv_InfoSigla.Sigla: " & gv_InfoSigla.Sigla)
            End If
            With gv_gpSiglaIniGis

                '
                ';Versione di GISTALLER
                '-------------------
                '[GISTALLER]
                '
                'Versione=3.0.0116.0901
                .SectionName = "GISTALLER"
                .EntryName = "Versione"
                .SetValue = GisHelperFx.CommonFX.CFX_Ver2String(gv_InfoSigla.Gistaller.Version)
                .PutValue()
                '
                ';Versione di GisDesk
                '-------------------
                '[GIDESK]
                '
                'Versione=3.0.0116.0901
                .SectionName = "GIDESK"
                .EntryName = "Versione"
                .SetValue = GisHelperFx.CommonFX.CFX_Ver2String(gv_InfoSigla.GiDesk.Version)
                .PutValue()
                '
                ';Data/ora di aggiornamento dei file binari di GisDesk
                ';Il valore viene automaticamente preso dalla lettura della data ultimo aggiornamento
                ';del file IMAGEGIS.VBR all'atto della lettura
                '.VersionFileTime=6da4c28e-2491-47b7-a0cf-8970dbb1a0d2
                .EntryName = "VersionFileTime"
                .SetValue = gv_InfoSigla.GiDesk.VersionFileTime
                .PutValue()
                '
                'Versione di GISDeskTECNO
                '-------------------
                '[GIDESKTECNO]
                '
                'Versione=3.0.0116.0901
                .SectionName = "GIDESKTECNO"
                .EntryName = "Versione"
                .SetValue = GisHelperFx.CommonFX.CFX_Ver2String(gv_InfoSigla.GiDeskTECNO.Version)
                .PutValue()
                '
                ';Data/ora di aggiornamento dei file binari di GisDesk
                ';Il valore viene automaticamente preso dalla lettura della data ultimo aggiornamento
                ';del file IMAGEGIS.VBR all'atto della lettura
                '.VersionFileTime=6da4c28e-2491-47b7-a0cf-8970dbb1a0d2
                .EntryName = "VersionFileTime"
                .SetValue = gv_InfoSigla.GiDeskTECNO.VersionFileTime
                .PutValue()
                '
                .Commit()
                Return .IsLastOpOk
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    'Ritorna il path del logger nella cartella TEMP
    'esempio: q:\cartellatemporanea\GSysFile632148192345678901.log
    Public Function Get_NewLogPathname() As String
        ' Builds a TEMP path from 'GSysFile', the current tick count and '.log'. If that file
        ' exists, it sleeps 32 ms and tries again; ticks advance every 100 ns, so the next name
        ' differs. The loop ends only when it finds a free name.
        Try
            If gv_TraceOn Then
                MsgBox("[TraceOn Get_NewLogPathname()]")
            End If
            Dim v_ticks As String = String.Empty
            Dim v_filepath As String = String.Empty
            Do
                v_ticks = Now.Ticks.ToString
                v_filepath = Path.Combine(Environment.GetEnvironmentVariable("TEMP"), _
                                          "GSysFile" & v_ticks & ".log")
                ' The existence check makes sure an earlier log is never reopened and overwritten
                ' by UpdateGISTALLERSYS.
                If Not File.Exists(v_filepath) Then
                    Return v_filepath
                End If
                '
                Thread.Sleep(32)
                'Max 32 millisecondi
            Loop
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    'Scrive le righe PRODUCT e APPLISTART lette da Get_GISTALLERSYS
    Private Sub WriteProductLines(ByVal p_writer As IO.StreamWriter)
        ' Both writers use this method so that PRODUCT and APPLISTART lines are emitted the same
        ' way. With zero counts nothing is written, and values are written exactly as stored.
        Try
            With gv_gistallersysdata
                For i As Integer = 0 To .ProductCount - 1
                    p_writer.WriteLine("@PROP::PRODUCT=" & .GISPRODUCT(i))
                Next
                For i As Integer = 0 To .AppliSTARTCount - 1
                    p_writer.WriteLine("@PROP::APPLISTART=" & .GISAPPLISTART(i))
                Next
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '
    Private Sub WriteLogLine(ByVal p_line As String)
        ' Does nothing when gv_LoggingOn is False, so m_logger may be Nothing then. AutoFlush is
        ' set on every call because the calling methods can swap m_logger between writers.
        Try
            If gv_LoggingOn Then
                m_logger.AutoFlush = True
                m_logger.WriteLine(p_line)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Always returns False so that callers can write 'Return ShowAnomaly(n)'. With logging on it
    ''' shows nothing; with logging off it shows the number in an exclamation box.
    ''' </summary>
    Public Function ShowAnomaly(ByVal p_errno As Integer) As Boolean
        Try
            'GSYS101-109
            'GSYS111-112
            If gv_LoggingOn Then
                Return False
            Else
                MsgBox("Anomalia in gestione SysFiles: " & p_errno.ToString, MsgBoxStyle.Exclamation, "GIS")
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

End Module
