Imports System.IO
Imports GisTypeLib.Enums
Imports Xunit

''' <summary>
''' Each test starts from a new folder made by NewRoot, so files from one test never reach another.
''' </summary>
Public Class SiglaIniTests

    'GISTALLER_V8.SYS letto e sigla.ini di AB con p_lines; il sigla.ini condiviso manca
    Private Function NewSigla(ByVal ParamArray p_lines() As String) As String
        ' The GISTALLER read comes first, because it sets the ElvoVex root under which the sigla
        ' folders are looked up.
        Dim v_root As String = NewRoot()
        Assert.True(Get_GISTALLERSYS(m_logger))
        ' AB's own sigla.ini goes under ElvoVex\GiDesk\AB\ini; NewRoot left the Gis ini folder
        ' empty, so the shared sigla.ini is absent.
        Dim v_ini As String = Path.Combine(v_root, "ElvoVex", "GiDesk", "AB", "ini")
        Directory.CreateDirectory(v_ini)
        File.WriteAllLines(Path.Combine(v_ini, "sigla.ini"), p_lines)
        Return v_root
    End Function

    <Fact>
    Public Sub Get_SiglaIni_reads_the_sigla_and_creates_the_shared_file()
        ' The lower-case section and values check case-insensitive reading; VersionFolder, the
        ' port, the GiDesk versions and ServiceType have no entry here.
        Dim v_root As String = NewSigla("[gidesk]", "TipoClient=acuCVM", "connessione=lb",
                                        "[ACUCORP]", "Version=8000",
                                        "[GISTUDIO]", "PCLViewCmd=${GISYSTEM}\pclview.exe",
                                        "[GISTALLER]", "Versione=3.0.0116.0901")
        Assert.True(Get_SiglaIni("AB"))
        With gv_InfoSigla
            Assert.Equal("AB", .Sigla)
            Assert.Equal(e__GideskConfig.AcuCVM, .GiDesk.ClientType)
            Assert.Equal(e__GideskConnectMode.LB, .GiStudio.ConnectMode)
            Assert.Equal("8000", .AcuCorp.Version)
            ' Neither value is in the file: both come from Get_SiglaIni itself.
            Assert.Equal("700", .AcuCorp.VersionFolder)
            Assert.Equal(16001, .AcuCorp.AcuThinPortNo)
            ' ${GISYSTEM} expands to the Gis\System folder under the ElvoVex GiDesk folder.
            Assert.Equal(v_root & "\ElvoVex\GiDesk\Gis\System\pclview.exe", .GiStudio.PCLViewCmd)
            Assert.Equal("NotActive", .GisTerminal.ServiceType)
            Assert.Equal(New Version(3, 0, 116, 901), .Gistaller.Version)
            Assert.Equal(New Version(3, 4, 0, 0), .GiDesk.Version)
            Assert.Equal(New Version(3, 5, 0, 0), .GiDeskTECNO.Version)
        End With
        ' Reading the sigla created the shared Gis sigla.ini.
        Assert.True(File.Exists(Path.Combine(v_root, "ElvoVex", "GiDesk", "Gis", "ini", "sigla.ini")))
        'Valori sconosciuti
        File.WriteAllLines(Path.Combine(v_root, "ElvoVex", "GiDesk", "AB", "ini", "sigla.ini"),
                           {"[GIDESK]", "TipoClient=thick", "Connessione=XX"})
        Assert.True(Get_SiglaIni("AB"))
        ' An unknown client type gives Unknown, and an unknown connection name gives RA, the zero
        ' value.
        Assert.Equal(e__GideskConfig.Unknown, gv_InfoSigla.GiDesk.ClientType)
        Assert.Equal(e__GideskConnectMode.RA, gv_InfoSigla.GiStudio.ConnectMode)
    End Sub

    <Fact>
    Public Sub Set_SiglaIni_writes_back_what_Get_SiglaIni_reads()
        ' The leading comment line checks that writing back keeps lines it does not set.
        Dim v_root As String = NewSigla("; sigla AB", "[GISTALLER]", "Versione=3.0.0116.0901")
        Assert.True(Get_SiglaIni("AB"))
        With gv_InfoSigla
            .GiDesk.ClientType = e__GideskConfig.AcuThin
            .GiStudio.ConnectMode = e__GideskConnectMode.LA
            .AcuCorp.AcuThinPortNo = 17000
            .GiServer.ServerName = "srv1"
            .GiDesk.Version = New Version(3, 6, 1, 2)
        End With
        ' Writes the changed values; the reread gets each one back, the enums included by name.
        Assert.True(Set_SiglaIni())
        Assert.True(Get_SiglaIni("AB"))
        With gv_InfoSigla
            Assert.Equal(e__GideskConfig.AcuThin, .GiDesk.ClientType)
            Assert.Equal(e__GideskConnectMode.LA, .GiStudio.ConnectMode)
            Assert.Equal(17000, .AcuCorp.AcuThinPortNo)
            Assert.Equal("srv1", .GiServer.ServerName)
            Assert.Equal(New Version(3, 6, 1, 2), .GiDesk.Version)
        End With
        ' The GISTALLER version sits in the shared Gis file, and AB's comment is still in its own
        ' file.
        Dim v_gis() As String = File.ReadAllLines(Path.Combine(v_root, "ElvoVex", "GiDesk", "Gis", "ini", "sigla.ini"))
        Assert.Contains("Versione=3.0.0116.0901", v_gis)
        Assert.Contains("; sigla AB", File.ReadAllLines(Path.Combine(v_root, "ElvoVex", "GiDesk", "AB", "ini", "sigla.ini")))
    End Sub

    <Fact>
    Public Sub GetPut_reads_entries_whatever_their_case_or_the_default()
        Dim v_file As String = Path.Combine(NewRoot(), "test.ini")
        ' The ;GisRoot line is a comment and is skipped; the spaces around the name and value are
        ' trimmed.
        File.WriteAllLines(v_file, {"[GISlocal]", ";GisRoot=no", "GisRoot = c:\gis ", "[Other]", "X=1"})
        Dim v_gp As New GisIniFile.GetPut
        With v_gp
            .FileName = v_file
            ' Section and entry names match whatever their case.
            .SectionName = "gislocal"
            .EntryName = "GISROOT"
            .DefaultValue = "def"
            Assert.Equal("c:\gis", .GetValue)
            ' X is only in [Other], so the search stops at the next section and returns the
            ' default.
            .EntryName = "X"
            Assert.Equal("def", .GetValue)
            .SectionName = "None"
            Assert.Equal("def", .GetValue)
            ' Setting a missing file clears the lines, so even [Other] now gives the default.
            .FileName = v_file & ".none"
            .SectionName = "Other"
            Assert.Equal("def", .GetValue)
        End With
    End Sub

    <Fact>
    Public Sub GetPut_Commit_writes_entries_and_sections_and_keeps_other_lines()
        Dim v_file As String = Path.Combine(NewRoot(), "test.ini")
        File.WriteAllLines(v_file, {"[A]", "; nota", "One=1", "", "[B]", "Two=2"})
        Dim v_gp As New GisIniFile.GetPut
        With v_gp
            .FileName = v_file
            ' The replaced line takes the name as written in EntryName, ONE rather than One.
            .SectionName = "a" : .EntryName = "ONE" : .SetValue = "uno" : .PutValue()
            ' A new entry goes after the last non-blank line of its section, before the blank
            ' line.
            .EntryName = "Three" : .SetValue = "3" : .PutValue()
            ' A missing section is appended at the end together with its entry.
            .SectionName = "C" : .EntryName = "Four" : .SetValue = "4" : .PutValue()
            .Commit()
            Assert.True(.IsLastOpOk)
            Assert.Equal({"[A]", "; nota", "ONE=uno", "Three=3", "", "[B]", "Two=2", "[C]", "Four=4"},
                         File.ReadAllLines(v_file))
            'Cartella inesistente
            .FileName = Path.Combine(v_file, "no", "test.ini")
            ' The path runs through a file, so writing fails; Commit catches the error, and
            ' IsLastOpOk is what reports it.
            .Commit()
            Assert.False(.IsLastOpOk)
        End With
    End Sub

    <Fact>
    Public Sub CommonFX_version_text_round_trip()
        ' Leading zeros parse away, 0116 giving 116, and come back padded when the version is
        ' turned into text.
        Dim v_version As Version = GisHelperFx.CommonFX.CFX_String2VGist("3.0.0116.0901")
        Assert.Equal(New Version(3, 0, 116, 901), v_version)
        Assert.Equal("3.0.0116.0901", GisHelperFx.CommonFX.CFX_Ver2String(v_version))
    End Sub
End Class
