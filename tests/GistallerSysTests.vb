Imports System.IO
Imports GisTypeLib.Enums
Imports Xunit

''' <summary>
''' Each test sets the shared globals itself, since their values persist between tests that run one
''' at a time.
''' </summary>
Public Class GistallerSysTests

    <Fact>
    Public Sub Get_GISTALLERSYS_fills_the_data_from_the_file()
        Dim v_root As String = NewRoot()
        ' Cleared first, so the check at the end proves that this read set it.
        gv_IsInitialized = False
        Assert.True(Get_GISTALLERSYS(m_logger))
        With gv_gistallersysdata
            Assert.True(.IsValid)
            ' The 24 sample lines less 2 PRODUCT lines and 1 APPLISTART line leave 21.
            Assert.Equal(21, .LineCount)
            ' Index 1, because the comment line ;NON MODIFICARE is kept at index 0.
            Assert.Equal("[SECTION_VERSION]", .GISTALLERSYSLines(1))
            Assert.Equal(2, .ProductCount)
            Assert.Equal("GISTUDIO", .GISPRODUCT(1))
            Assert.Equal(1, .AppliSTARTCount)
            Assert.Equal("AB", .GISAPPLISTART(0))
            Assert.Equal("8.1.0200.0100", .GISDVDLEVEL)
            Assert.True(.IsWinOSx64)
            Assert.Equal(Environment.GetEnvironmentVariable("TEMP"), .GISTEMP)
            Assert.Equal(e__SelCobolMode.SERVERCOBOL, .GISELCOBOLMODE)
            Assert.Equal("localhost", .AcuHostIPName)
            Assert.Equal(5000, .AthinDefaultPort)
            Assert.Equal("localhost", .FZserverHostIP)
            Assert.Equal(21, .FZserverDefaultPort)
            Assert.Equal(e__TerminalServices.Application, .TerminalServiceType)
            Assert.Equal(3, .GistDebugLevel)
            Assert.Equal(e__DebugLevel.Medio, .DebugLevel)
            ' NewRoot put the root in SYSTEMDRIVE and ElvoVex in SYSTEMDIR.
            Assert.Equal(v_root & "\ElvoVex\", .ElvoVexRootDir)
            Assert.Equal("d:\", .AppliRootDir)
        End With
        Assert.True(gv_IsInitialized)
    End Sub

    <Fact>
    Public Sub Get_GISTALLERSYS_returns_False_on_each_anomaly_and_closes_the_file()
        'Righe del file e ErrorMessage atteso, 102-109
        Dim v_cases As (Lines As IEnumerable(Of String), Message As String)() = {
            (Enumerable.Repeat(";", 129), "File GISTALLER_V8.SYS anomalo"),
            (Enumerable.Repeat("@PROP::PRODUCT=X", 33), "File GISTALLER_V8.SYS anomalo"),
            (Enumerable.Repeat("@PROP::APPLISTART=X", 33), "File GISTALLER_V8.SYS anomalo"),
            ({"@PROP::ACUCONNECTION=localhost:x"}, "AthinDefaultPort non numerico: x"),
            ({"@PROP::FZSERVER=localhost:y"}, "FZserverDefaultPort non numerico: y"),
            ({"@PROP::TERMSRV=2"}, "Tipo Terminal Service non gestito: 2"),
            ({"@PROP::DEBUGLEVEL=alto"}, "DebugLevel sconosciuto: alto"),
            ({"@PROP::DEBUGLEVEL=5"}, "DebugLevel sconosciuto: 5")}
        ' Each case is a file holding only its own lines, so one anomaly is checked at a time; the
        ' first three are too many lines, PRODUCT tags or APPLISTART tags.
        For Each v_case In v_cases
            NewRoot(Function(p_root) v_case.Lines)
            ' Reset so that a True left by an earlier read cannot hide a failed one.
            gv_IsInitialized = False
            Assert.False(Get_GISTALLERSYS(m_logger))
            Assert.Equal(v_case.Message, gv_gistallersysdata.ErrorMessage)
            Assert.False(gv_gistallersysdata.IsValid)
            Assert.False(gv_IsInitialized)
            'Il file non resta aperto
            File.Open(gsys__gistallersysPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Next
        'File mancante (101)
        File.Delete(gsys__gistallersysPath)
        ' The path still points at the file just deleted.
        Assert.False(Get_GISTALLERSYS(m_logger))
        Assert.Equal("Impossibile accedere al file: " & gsys__gistallersysPath, gv_gistallersysdata.ErrorMessage)
    End Sub

    <Fact>
    Public Sub ModifyOneTagLine_and_Set_GistallerSysLines_repair_a_wrong_tag()
        ' TERMSRV=2 makes the read fail while every other line stays valid.
        NewRoot(Function(p_root) SampleLines(p_root).Select(Function(p_line) p_line.Replace("TERMSRV=1", "TERMSRV=2")))
        Assert.False(Get_GISTALLERSYS(m_logger))
        ' Works after the failed read: the tag is given with its equals sign, and only the value
        ' after it changes, leaving @PROP::TERMSRV=0.
        Assert.True(ModifyOneTagLine("TERMSRV=", "0"))
        ' Writes the held lines back to the file, keeping the comment, the blank line, the PRODUCT
        ' lines and the APPLISTART line.
        Assert.True(Set_GistallerSysLines(m_logger))
        Assert.True(Get_GISTALLERSYS(m_logger))
        'Le righe dopo la riga vuota, i prodotti e gli APPLISTART restano
        With gv_gistallersysdata
            Assert.Equal(e__TerminalServices.NotActive, .TerminalServiceType)
            Assert.Equal(2, .ProductCount)
            Assert.Equal(1, .AppliSTARTCount)
        End With
        Assert.Contains("@PROP::TERMSRV=0", File.ReadAllLines(gsys__gistallersysPath))
        'Tag sconosciuto
        Assert.False(ModifyOneTagLine("NOTAG=", "1"))
        Assert.Equal("[>>>GSYSERROR<<<],  non trovo il tag: NOTAG=", gv_gistallersysdata.ErrorMessage)
    End Sub

    <Fact>
    Public Sub UpdateGISTALLERSYS_rewrites_the_file_from_the_fields()
        NewRoot()
        Assert.True(Get_GISTALLERSYS(m_logger))
        ' Only text fields change; the reread shows derived values rebuilt from them, acuhost:6000
        ' giving acuhost and 6000, and 4 giving Avanzato.
        gv_gistallersysdata.GISDVDLEVEL = "9.0.0001.0002"
        gv_gistallersysdata.GISACUCONNECTION = "acuhost:6000"
        gv_gistallersysdata.GISDEBUGLEVEL = "4"
        Assert.True(UpdateGISTALLERSYS(m_logger))
        Assert.True(Get_GISTALLERSYS(m_logger))
        With gv_gistallersysdata
            Assert.Equal("9.0.0001.0002", .GISDVDLEVEL)
            Assert.Equal("acuhost", .AcuHostIPName)
            Assert.Equal(6000, .AthinDefaultPort)
            Assert.Equal(e__DebugLevel.Avanzato, .DebugLevel)
            ' Fields left alone survive the rewrite, the products and APPLISTART included.
            Assert.Equal(e__SelCobolMode.SERVERCOBOL, .GISELCOBOLMODE)
            Assert.Equal(21, .FZserverDefaultPort)
            Assert.Equal("GISTUDIO", .GISPRODUCT(1))
            Assert.Equal("AB", .GISAPPLISTART(0))
        End With
    End Sub

    <Fact>
    Public Sub Get_SessionName_defaults_to_Console_and_drops_hash_and_spaces()
        ' SESSIONNAME belongs to the whole process, so it is restored in Finally for the other
        ' tests.
        Dim v_saved As String = Environment.GetEnvironmentVariable("SESSIONNAME")
        Try
            gv_TraceOn = False
            ' An unset or blank variable gives Console.
            Environment.SetEnvironmentVariable("SESSIONNAME", Nothing)
            Assert.Equal("Console", Get_SessionName())
            Environment.SetEnvironmentVariable("SESSIONNAME", "  ")
            Assert.Equal("Console", Get_SessionName())
            ' The hash sign and spaces are dropped, so RDP-Tcp #12 gives RDP-Tcp12, which is also
            ' kept in gv_sessionname.
            Environment.SetEnvironmentVariable("SESSIONNAME", "RDP-Tcp #12")
            Assert.Equal("RDP-Tcp12", Get_SessionName())
            Assert.Equal("RDP-Tcp12", gv_sessionname)
        Finally
            Environment.SetEnvironmentVariable("SESSIONNAME", v_saved)
        End Try
    End Sub

    <Fact>
    Public Sub Get_NewLogPathname_gives_a_new_log_under_TEMP()
        gv_TraceOn = False
        Dim v_path As String = Get_NewLogPathname()
        ' The log lies directly under TEMP, is named GSysFile plus digits plus .log, and has not
        ' been created yet.
        Assert.Equal(Environment.GetEnvironmentVariable("TEMP"), Path.GetDirectoryName(v_path))
        Assert.Matches("^GSysFile[0-9]+\.log$", Path.GetFileName(v_path))
        Assert.False(File.Exists(v_path))
    End Sub
End Class
