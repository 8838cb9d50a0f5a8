''' <summary>
''' Parses sample metadata files into the test's working database through frmMain's handlers and
''' reads the stored rows back with Driver.Query. Each test builds its input from the shared sample
''' with Driver.Sample, whose replacement pairs change the link, the ID, the Esri block or the
''' process steps. It then clicks Parse, Test Parse or Reset and checks both the message box texts
''' and the table contents. Driver answers every message box with MessageAnswer, Yes unless a test
''' sets it, and that answer decides whether a record already stored is replaced.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' The ID the sample carries in its Esri block, where it stands in braces; IDGeneral stores it
    ''' without them, as the Esri test checks.
    ''' </summary>
    Private Const MetaID As String = "11111111-2222-3333-4444-555555555555"

    ''' <summary>The number of rows in every table of the test's working database.</summary>
    Private Shared Function Counts(ByVal d As Driver) As Dictionary(Of String, Long)
        ' Reads every table name from sqlite_master, which works because the working .mdb is a
        ' SQLite file, then runs one COUNT(*) per table; CLng makes each count a Long so that two
        ' snapshots compare equal.
        Return d.Query("SELECT name FROM sqlite_master WHERE type = 'table'").Cast(Of String).ToDictionary(Function(t) t, Function(t) CLng(d.Query("SELECT COUNT(*) FROM " & t)(0)))
    End Function

    Private Shared Function Second(ByVal d As Driver) As String
        ' Swaps the link and the first eight digits of the ID, so this file gives a second record
        ' whose ID is 22222222-2222-3333-4444-555555555555.
        Return d.Sample("two.xml", "http://example.org/sample", "http://example.org/second", "11111111-2222", "22222222-2222")
    End Function

    <Fact>
    Public Sub ParseToDatabaseStoresEachFileAsARecord()
        Using d As New Driver
            d.Form.lstXMLFiles.Items.Add(d.Sample("one.xml"))
            d.Form.lstXMLFiles.Items.Add(Second(d))
            d.Click("mnuParse_Click")
            ' One completion message for the whole list, not one per file.
            Assert.Equal({"Complete Inserting to Database!"}, d.Messages)
            ' RecordNum orders the records as the files were listed, so each file's own link comes
            ' back in turn.
            Assert.Equal(New Object() {"http://example.org/sample", "http://example.org/second"},
                         d.Query("SELECT OnlineLinkages FROM IDGeneral JOIN SupCitation ON IDGeneral.CitationID = SupCitation.CitationID ORDER BY RecordNum"))
            ' The first record points at its rows in every section.
            Dim record As String = " FROM IDGeneral JOIN {0} ON IDGeneral.{1} = {0}.{2} WHERE ID_General_RecordID = '" & MetaID & "'"
            ' Each query follows one IDGeneral key to its section table for the first record only
            ' and takes the first row; the key names are used as the schema spells them.
            Assert.Equal("Equirectangular", d.Query("SELECT MapProjName" & String.Format(record, "SRGeneral", "SpatialRefenceID", "SpatialReferenceID"))(0))
            Assert.Equal("Consistent", d.Query("SELECT LogicalConsistencyReport" & String.Format(record, "DQGeneral", "DQ_General_RecordID", "DQ_General_RecordID"))(0))
            Assert.Equal("Gauge attributes", d.Query("SELECT EntityAttributeOverview" & String.Format(record, "EAGeneral", "EntityAttributeInfoID", "EntityAttributeInfoID"))(0))
            Assert.Equal(New Object() {"LEVEL", "STATION"}, d.Query("SELECT Attriblabel FROM IDGeneral JOIN LinkEAAttribute ON IDGeneral.EntityAttributeInfoID = LinkEAAttribute.EntityAttributeInfoID" &
                " JOIN EAAttribute ON LinkEAAttribute.EA_Attribute_RecordID = EAAttribute.EA_Attribute_RecordID WHERE ID_General_RecordID = '" & MetaID & "' ORDER BY Attriblabel"))
            Assert.Equal("Downloadable Data", d.Query("SELECT ResourceDescription" & String.Format(record, "DIGeneral", "DistributionInfoID", "DistributionInfoID"))(0))
            Assert.Equal("Vector", d.Query("SELECT DirectSpatialRef" & String.Format(record, "DOGeneral", "DataOrganizationID", "DataOrganizationID"))(0))
            Assert.Equal("20080120", d.Query("SELECT MetadataDate" & String.Format(record, "MRGeneral", "MetadataReferenceID", "MetadataReferenceID"))(0))
            ' An Equirectangular reference is stored in ARCCS, under the SRGCS row of its record.
            Assert.Equal(New Object() {5L, 5L}, d.Query("SELECT ZoneIdentifier FROM SRGCS JOIN ARCCS ON SRGCS.ARCCSID = ARCCS.ARCCSID"))
            ' Each attribute keeps its own values: STATION is linked to both of its enumerated
            ' values, and LEVEL, which names no definition source, does not take STATION's.
            Assert.Equal(New Object() {"A", "A", "I", "I"}, d.Query("SELECT DomainValue FROM EAAttribute JOIN LinkAttributeDomain ON EAAttribute.EA_Attribute_RecordID = LinkAttributeDomain.EA_Attribute_RecordID" &
                " JOIN EnumeratedDomain ON LinkAttributeDomain.EnuDomainID = EnumeratedDomain.EnuDomainID WHERE Attriblabel = 'STATION' ORDER BY DomainValue"))
            ' Two rows, one per file, each holding an empty string.
            Assert.Equal(New Object() {"", ""}, d.Query("SELECT AttribDefSource FROM EAAttribute WHERE Attriblabel = 'LEVEL'"))
            ' The source's type is its media.
            Assert.Equal(New Object() {"paper", "paper"}, d.Query("SELECT SourceMedia FROM DQSourceInfo"))
        End Using
    End Sub

    <Fact>
    Public Sub EachProcessStepKeepsItsDescriptionWhenAContactHasNoEmail()
        Using d As New Driver
            ' The first step's contact has two addresses and no e-mail; a second step follows.
            d.Form.lstXMLFiles.Items.Add(d.Sample("steps.xml",
                "<cntemail>di@example.org</cntemail>", "<cntaddr><addrtype>physical</addrtype><address>5 Main St</address><city>Capital</city><state>IL</state><postal>62705</postal><country>USA</country></cntaddr>",
                "</procstep>", "</procstep><procstep><procdesc>Checked</procdesc><procdate>2008</procdate></procstep>"))
            d.Click("mnuParse_Click")
            Assert.Equal({"Complete Inserting to Database!"}, d.Messages)
            ' Ordered by ProcessID the steps come back in file order; a lost description or a
            ' single row would mean the first step's contact, with two addresses and no e-mail,
            ' upset the parsing of the steps.
            Assert.Equal(New Object() {"Digitized", "Checked"}, d.Query("SELECT Description FROM DQProcesses ORDER BY ProcessID"))
        End Using
    End Sub

    <Fact>
    Public Sub AnsweringYesReplacesTheStoredRecordAndNoKeepsIt()
        Using d As New Driver
            d.Form.lstXMLFiles.Items.Add(d.Sample("one.xml"))
            d.Click("mnuParse_Click")
            Dim stored As Dictionary(Of String, Long) = Counts(d)
            ' One file parsed once gives exactly one IDGeneral row; this snapshot is what each
            ' later parse is compared against.
            Assert.Equal(1, stored("IDGeneral"))

            ' The same file, still selected, is parsed once more.
            d.Click("mnuParse_Click")
            ' MessageAnswer is still Yes, so the question is answered Yes and the record is
            ' replaced before the second completion message.
            Assert.Equal({"Complete Inserting to Database!", "The file already exists, do you want to update the file?", "Complete Inserting to Database!"}, d.Messages)
            ' Every row of the old record is gone: each table holds as many rows as before.
            Assert.Equal(stored, Counts(d))
            ' A single SRGCS and ARCCS pair shows the old record's rows in both tables were
            ' removed, not left beside the new ones.
            Assert.Equal(1L, d.Query("SELECT COUNT(*) FROM SRGCS JOIN ARCCS ON SRGCS.ARCCSID = ARCCS.ARCCSID")(0))

            d.Messages.Clear()
            ' From here on the replace question is answered No.
            d.MessageAnswer = "No"
            Dim kept As List(Of Object) = d.Query("SELECT RecordNum FROM IDGeneral ORDER BY RecordNum")
            d.Click("mnuParse_Click")
            Assert.Equal(2, d.Messages.Count)
            Assert.Equal(stored, Counts(d))
            ' The same counts and the same RecordNum values show the stored record was left as it
            ' was rather than deleted and written again.
            Assert.Equal(kept, d.Query("SELECT RecordNum FROM IDGeneral ORDER BY RecordNum"))
        End Using
    End Sub

    <Fact>
    Public Sub MetaIdReachesIDGeneralWhereverEsriStands()
        Using d As New Driver
            ' The Esri block exactly as the sample writes it, with LF line ends and its
            ' indentation, so that Replace can find it.
            Dim esri As String = "<Esri>" & vbLf & "    <CreaDate>20080120</CreaDate>" & vbLf & "    <MetaID>{" & MetaID & "}</MetaID>" & vbLf & "  </Esri>"
            ' Guards the replacements below: if the sample's text differed, they would change
            ' nothing and the test would prove nothing.
            Assert.Contains(esri, File.ReadAllText(d.Sample("probe.xml")))
            ' Removes the block from its place and puts it right after the opening metadata tag.
            d.Form.lstXMLFiles.Items.Add(d.Sample("first.xml", esri, "", "<metadata>", "<metadata>" & esri))
            ' Drops the block altogether and gives the file its own link.
            d.Form.lstXMLFiles.Items.Add(d.Sample("none.xml", esri, "", "http://example.org/sample", "http://example.org/none"))
            d.Click("mnuParse_Click")
            ' The moved block still yields the ID, and the file without a block stores an empty
            ' ID.
            Assert.Equal(New Object() {MetaID, ""}, d.Query("SELECT ID_General_RecordID FROM IDGeneral ORDER BY RecordNum"))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyListParsesNothing()
        Using d As New Driver
            d.Click("mnuParse_Click")
            d.Click("mnuTestParse_Click")
            ' Parse and Test Parse each refuse an empty list with a message of their own,
            ' differing only in capitals.
            Assert.Equal({"No files to parse!", "No Files to Parse!"}, d.Messages)
            ' Nothing was written, so SupContact stays empty.
            Assert.Equal(0L, d.Query("SELECT COUNT(*) FROM SupContact")(0))
        End Using
    End Sub

    <Fact>
    Public Sub TestParseShowsTheSectionsAndWritesTheirFiles()
        Using d As New Driver
            d.Form.lstXMLFiles.Items.Add(d.Sample("one.xml"))
            ' Old output files are deleted first so the checks below see only what this click
            ' writes; File.Delete does nothing for a file that is absent.
            For Each name As String In {"Identification.txt", "dataqual.txt", "spdoinfo.txt", "spref.txt", "eainfo.txt", "distinfo.txt", "metainfo.txt"}
                File.Delete(Path.Combine(Application.StartupPath, name))
            Next
            d.Click("mnuTestParse_Click")
            Assert.Equal({"Test Parse Complete!"}, d.Messages)
            Dim preview As String = d.Form.txtPreview.Text
            ' Each of the seven sections is headed by its name between five plus signs.
            For Each section As String In {"Information", "Dataqual", "spdoinfo", "spref", "eainfo", "distinfo", "metainfo"}
                Assert.Contains("+++++" & section & "+++++", preview)
            Next
            Assert.Contains("Key = title, Value = River Gauges", preview)
            Assert.Contains("Key = mapprojn, Value = Equirectangular", preview)
            Assert.Contains("Key = title, Value = River Gauges", File.ReadAllLines(Path.Combine(Application.StartupPath, "Identification.txt")))
            Assert.Contains("Key = eaover, Value = Gauge attributes", File.ReadAllLines(Path.Combine(Application.StartupPath, "eainfo.txt")))
            Assert.Contains("Key = metd, Value = 20080120", File.ReadAllLines(Path.Combine(Application.StartupPath, "metainfo.txt")))
            ' The other four section files only need to hold some line.
            For Each name As String In {"dataqual.txt", "spdoinfo.txt", "spref.txt", "distinfo.txt"}
                Assert.NotEmpty(File.ReadAllLines(Path.Combine(Application.StartupPath, name)))
            Next
            ' Test Parse writes text files only and adds no database rows.
            Assert.Equal(0L, d.Query("SELECT COUNT(*) FROM IDGeneral")(0))
        End Using
    End Sub

    <Fact>
    Public Sub ResetDatabaseEmptiesTheWorkingDatabase()
        Using d As New Driver
            d.Form.lstXMLFiles.Items.Add(d.Sample("one.xml"))
            d.Click("mnuParse_Click")
            Assert.Equal(1L, d.Query("SELECT COUNT(*) FROM IDGeneral")(0))
            ' Without the blank database the reset cannot copy it, and says so.
            Dim blank As String = Path.Combine(d.DataFolder, "Blank.mdb")
            ' With Blank.mdb moved aside the reset has nothing to copy.
            File.Move(blank, blank & ".away")
            d.Click("btnResetDatabase_Click")
            ' The parse's completion message and then the reset's error, which names Blank.mdb.
            Assert.Equal(2, d.Messages.Count)
            Assert.Contains("Blank.mdb", d.Messages(1))
            ' The failed reset left the parsed record in place.
            Assert.Equal(1L, d.Query("SELECT COUNT(*) FROM IDGeneral")(0))
            File.Move(blank & ".away", blank)
            d.Click("btnResetDatabase_Click")
            ' With the blank file back, the reset leaves every table empty.
            Assert.True(Counts(d).Values.All(Function(n) n = 0))
        End Using
    End Sub

End Class
