' Writes metadata held in form-level collections into a Jet database, one row per section, and
' links the rows through their numeric keys. Each INSERT is built as SQL text with its values
' escaped by SqlText and run on its own OleDbConnection. Each insert is followed by a SELECT
' Max(ID) on the same table, and that result is kept as the new row's key. DO_General stores DOKey
' and DI_General stores distributionkey, and ID_General writes both into the IDGeneral row, so
' those two must run first for that row to point at the rows just written. DI_General relies on
' TimePeriod to set the timekey field before its own DIGeneral insert.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example
    ''' O'Neil becomes O''Neil. A Nothing argument comes back as Nothing, which the callers' &amp;
    ''' concatenation then treats as an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Queues one INSERT per supporting table in CommandName, runs them and reads each new key,
    ''' then inserts the IDGeneral row that refers to all of those keys.
    ''' </summary>
    Private Sub ID_General()
        'Insert Data Into Tables
        Dim strSQL As String
        Dim securitysql, timesql, constraintsql, citsql, consql, brsgraphsql As String
        Dim keyReader As IDataReader
        Dim constidkey, securitykey As String  'For ID_GENERAL Table
        Dim sdomain As String   'For ID_General Table
        ' This local shadows the form-level timekey that TimePeriod sets, so TimePeriod's result
        ' never reaches this method and this method's time key never reaches DI_General.
        Dim timekey As String 'For ID_General Table
        Dim spatialdomainkey As String
        Dim citationkey As String


        strSQL = ""
        ' Each key starts as the text null. A section whose insert fails, or that has no matching
        ' Case below, therefore puts the quoted string 'null' into its IDGeneral column.
        constidkey = "null"
        spatialdomainkey = "null"
        securitykey = "null"
        citationkey = "null"
        timekey = "null"

        ' Each value goes through SqlText and sits inside quotes, so even the bounding coordinates
        ' are sent as text literals rather than numbers.
        sdomain = "INSERT INTO IDSpatialDomain(West_Bounding, East_Bounding, North_Bounding, South_Bounding, Left_Boundary, Right_Boundary, Top_Boundary, Bottom_Boundary) " & _
        " VALUES ('" & SqlText(Information("westbc").ToString) & "', '" & _
        SqlText(Information("eastbc").ToString) & "', '" & _
        SqlText(Information("northbc").ToString) & "', '" & _
        SqlText(Information("southbc").ToString) & "', '" & _
        SqlText(Information("leftbc").ToString) & "', '" & _
        SqlText(Information("rightbc").ToString) & "', '" & _
        SqlText(Information("topbc").ToString) & "', '" & _
        SqlText(Information("bottombc").ToString) & "')"

        ' The statement is only queued here and runs after the connection opens. The dictionary
        ' key must match a Case label exactly, because that label decides which Max(ID) query
        ' follows and which key variable is filled.
        CommandName.Add("SpatialInfoCmd", sdomain)


        securitysql = "INSERT INTO SupSecurity(SecurityClassSystem, SecurityClass, HandlingDesc) " & _
        " VALUES ('" & SqlText(Information("secsys").ToString) _
        & "', '" & SqlText(Information("secclass").ToString) _
        & "', '" & SqlText(Information("sechandle").ToString) & "')"
        CommandName.Add("SupSecurityCmd", securitysql)

        timesql = "INSERT INTO SupTimePeriod(CalendarDate, BeginDate, EndDate, Currentness) " & _
        " VALUES ('" & SqlText(Information("caldate").ToString) _
        & "', '" & SqlText(Information("begdate").ToString) _
        & "', '" & SqlText(Information("enddate").ToString) _
        & "', '" & SqlText(Information("current").ToString) & "')"
        CommandName.Add("SupTimeSQLCmd", timesql)

        constraintsql = "INSERT INTO SupAccessConstraints(UseConstraint, AccessConstraint) " & _
        " VALUES ('" & SqlText(Information("useconst").ToString) _
        & "', '" & SqlText(Information("accconst").ToString) & "')"
        CommandName.Add("ConstraintCmd", constraintsql)

        brsgraphsql = "INSERT INTO IDBrowseGraphic(FileName, Description, FileType) " & _
        " VALUES ('" & SqlText(Information("browsen").ToString) _
        & "', '" & SqlText(Information("browsed").ToString) _
        & "', '" & SqlText(Information("browset").ToString) & "')"
        CommandName.Add("IDBrsGraphSQLCmd", brsgraphsql)


        citsql = "INSERT INTO SupCitation(Originator, PublicationDate, PublicationTime, Title, Edition, Format, SeriesName, IssueID, PublicationPlace, Publisher, Others, OnlineLinkages) " & _
        " VALUES ('" & SqlText(Information("origin").ToString) _
        & "', '" & SqlText(Information("pubdate").ToString) _
        & "', '" & SqlText(Information("pubtime").ToString) _
        & "', '" & SqlText(Information("title").ToString) _
        & "', '" & SqlText(Information("edition").ToString) _
        & "', '" & SqlText(Information("geoform").ToString) _
        & "', '" & SqlText(Information("sername").ToString) _
        & "', '" & SqlText(Information("issue").ToString) _
        & "', '" & SqlText(Information("pubplace").ToString) _
        & "', '" & SqlText(Information("publish").ToString) _
        & "', '" & SqlText(Information("othercit").ToString) _
        & "', '" & SqlText(Information("onlink").ToString) & "')"
        CommandName.Add("CitationCmd", citsql)

        consql = "INSERT INTO SupContact(Contact_Person, Organization, StaffPosition, TDDPhone, FaxNumber, HoursOfService, ContactInstructions) " & _
        " VALUES ('" & SqlText(Information("cntper").ToString) _
        & "', '" & SqlText(Information("cntorg").ToString) _
        & "', '" & SqlText(Information("cntpos").ToString) _
        & "', '" & SqlText(Information("cnttdd").ToString) _
        & "', '" & SqlText(Information("cntfax").ToString) _
        & "', '" & SqlText(Information("hours").ToString) _
        & "', '" & SqlText(Information("cntinst").ToString) & "')"
        ' This SQL is queued, but its Case never executes it. It calls ContactInformation with the
        ' same contact fields plus the address fields instead.
        CommandName.Add("ContactInfo", consql)

        ' ADO.NET replaces |DataDirectory| with the application's data directory. Each method here
        ' opens its own connection and disposes it in a Finally.
        Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try

            connection.Open()

            'Process Citation Sections
            Dim descitem As DictionaryEntry
            Dim commd As OleDbCommand

            Dim enumDESC As IDictionaryEnumerator
            ' No order is imposed on the entries here. Each SQL case fills its own key variable
            ' and none reads another's, so the order of processing does not change the keys.
            enumDESC = CommandName.GetEnumerator()
            Do While enumDESC.MoveNext
                ' Current returns Object. Assigning it to a DictionaryEntry, and passing Value as
                ' command text below, relies on the implicit conversions that Option Strict Off
                ' allows.
                descitem = enumDESC.Current
                commd = New OleDbCommand(descitem.Value)
                ' A key with no matching Case still gets a command object, but that command is
                ' never executed.
                Select Case CStr(descitem.Key)
                    Case "SupSecurityCmd"
                        commd.Connection = connection
                        ' A failed insert is shown in a message box and its key is not read, so
                        ' the key keeps "null" rather than the newest earlier row's key.
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        ' The new key is read back as the largest SecurityID, which relies on IDs
                        ' rising with each insert and on no other row arriving between the two
                        ' statements.
                        strSQL = "SELECT Max(SecurityID) FROM SupSecurity;"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        ' The command is disposed once the reader exists; the reader itself is
                        ' read and then closed below.
                        commd.Dispose()
                        If keyReader.Read Then
                            ' The aggregate returns one row, so Read succeeds. Convert.ToString
                            ' turns a NULL maximum into an empty string.
                            securitykey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                    Case "ConstraintCmd"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        ' Same pattern as the security case: insert, then take Max of the identity
                        ' column as this row's key.
                        strSQL = "SELECT Max(AccessUseConstraintID) FROM SupAccessConstraints;"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()
                        If keyReader.Read Then
                            constidkey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                    Case "SupTimeSQLCmd"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        ' This time row belongs to IDGeneral only; DI_General gets its time row
                        ' separately through TimePeriod.
                        strSQL = "SELECT Max(TimePeriodID) FROM SupTimePeriod;"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()
                        If keyReader.Read Then
                            timekey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                    Case "SpatialInfoCmd"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        ' The spatial domain key fills the SpatialDomainID column of the IDGeneral
                        ' row.
                        strSQL = "SELECT Max(SpatialDomainID) FROM IDSpatialDomain;"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()
                        If keyReader.Read Then
                            spatialdomainkey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                    Case "CitationCmd"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        ' The citation key fills the CitationID column of the IDGeneral row.
                        strSQL = "SELECT Max(CitationID) FROM SupCitation;"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()
                        If keyReader.Read Then
                            citationkey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                    Case "IDBrsGraphSQLCmd"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        ' The graphic key goes to the form-level graphickey rather than a local,
                        ' so it is still available after this method returns.
                        strSQL = "SELECT Max(GraphicID) FROM IDBrowseGraphic;"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()
                        If keyReader.Read Then
                            graphickey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                        ' Pairs the form's recnum with the new graphic key, both as quoted text;
                        ' for example recnum 7 and GraphicID 12 give VALUES ('7', '12'). This
                        ' insert has no Try, so if it fails the exception leaves the loop and the
                        ' IDGeneral row is not written.
                        strSQL = "INSERT INTO LinkIDGeneralIDBrowseGraphic(RecordNum, GraphicID)  VALUES ('" & recnum & "', '" & graphickey & "')"
                        commd.CommandText = strSQL
                        commd.Connection = connection
                        commd.ExecuteNonQuery()
                    Case "ContactInfo"
                        ' The contact fields are read from Information again and passed with the
                        ' form's address fields. The IDGeneral insert below takes its ContactID
                        ' from contactkey.
                        Call ContactInformation(Information("cntper").ToString, Information("cntorg").ToString, Information("cntpos").ToString, _
                            Information("cnttdd").ToString, Information("cntfax").ToString, Information("hours").ToString, Information("cntinst").ToString, _
                                AddressType, Address, City, State, Postal, Country, Email, PhoneNumber)
                End Select
            Loop
            Dim command As OleDbCommand
            command = New OleDbCommand
            ' TimePeriod's record ID comes from TrimMetaID. The key values are placed in quotes
            ' without SqlText. DOKey and distributionkey hold whatever DO_General and DI_General
            ' last stored.
            strSQL = "INSERT INTO IDGeneral (" & _
                   "ID_General_RecordID, Abstract, Purpose, Supplemental, Progress, " & _
                    "UpdateFrequency, CitationID, TimePeriodID, ContactID, SpatialDomainID, AccessUseConstraintID, " & _
                    "SecurityID, DataSetCredit, Native_Data_Env, DQ_General_RecordID, DataOrganizationID, " & _
                    "SpatialRefenceID, EntityAttributeInfoID, DistributionInfoID, MetadataReferenceID) " & _
                    " VALUES ('" & TrimMetaID & "', '" & _
                    SqlText(Information("abstract").ToString) & "', '" & _
                    SqlText(Information("purpose").ToString) & "', '" & _
                    SqlText(Information("supplinf").ToString) & "', '" & _
                    SqlText(Information("progress").ToString) & "', '" & _
                    SqlText(Information("update").ToString) & "', '" & _
                    citationkey & "', '" & timekey & "', '" & contactkey & "', '" & _
                    spatialdomainkey & "', '" & constidkey & "', '" & _
                    securitykey & "', '" & _
                    SqlText(Information("datacred").ToString) & "', '" & _
                    SqlText(Information("native").ToString) & "', '" & _
                    DQGeneralRecordID & "', '" & _
                    DOKey & "', '" & Referencekey & "', '" & EAKey & "', '" & distributionkey & "', '" & MetadataReference & "')"
            command.CommandText = strSQL
            command.Connection = connection
            ' Unlike the queued inserts, a failure here is not caught; it propagates after the
            ' Finally disposes the connection.
            command.ExecuteNonQuery()

        Finally

            If connection IsNot Nothing Then
                connection.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Queues the online and offline option inserts and runs them first. It then chains
    ''' DIDigitalForm, DIStandardOrderProcess, a time period and DIGeneral, each taking the previous
    ''' row's key. Finally it links DIGeneral to every contact in distcontactID.
    ''' </summary>
    Private Sub DI_General()

        Dim DISql As String
        Dim keyReader As IDataReader
        Dim distitsql As String


        DISql = ""

        'Distribution's Online Option Table
        distitsql = "INSERT INTO DIOnlineOption(NetworkAddress, AccessInstructions, OnlineCompOperatingSys)" & _
        " VALUES ('" & SqlText(distinfo("networkr").ToString) _
        & "', '" & SqlText(distinfo("accinstr").ToString) _
        & "', '" & SqlText(distinfo("oncomp").ToString) & "')"
        DICommand.Add("DIOnline", distitsql)
        'Distribution's Offline Option Table
        distitsql = "INSERT INTO DIOfflineOption(Media, RecordingDensity, DensityUnits, RecordingFormat,CompatibilityInfo) " & _
        " VALUES ('" & SqlText(distinfo("offmedia").ToString) _
        & "', '" & CStr(CDbl(distinfo("recden").ToString)) _
        & "', '" & SqlText(distinfo("recdenu").ToString) _
        & "', '" & SqlText(distinfo("recfmt").ToString) _
        & "', '" & SqlText(distinfo("compat").ToString) & "')"
        DICommand.Add("DIOffline", distitsql)

        Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")

        Try
            connection.Open()
            Dim itemt As DictionaryEntry
            Dim commd As OleDbCommand

            Dim enumDIval As IDictionaryEnumerator
            enumDIval = DICommand.GetEnumerator()
            ' onlineidkey and offlineidkey are form-level and are not reset in this method, so a
            ' failed insert leaves whatever value they already held.
            Do While enumDIval.MoveNext
                itemt = enumDIval.Current
                commd = New OleDbCommand(itemt.Value)
                Select Case CStr(itemt.Key)
                    Case "DIOnline"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        DISql = "SELECT Max(OnlineOptionID) From DIOnlineOption;"
                        commd.CommandText = DISql
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()

                        If keyReader.Read Then
                            onlineidkey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                    Case "DIOffline"
                        commd.Connection = connection
                        Try
                            commd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue Do
                        End Try
                        DISql = "SELECT Max(OfflineOptionID) From DIOfflineOption;"
                        commd.CommandText = DISql
                        commd.Connection = connection
                        keyReader = commd.ExecuteReader
                        commd.Dispose()
                        If keyReader.Read Then
                            offlineidkey = Convert.ToString(keyReader(0))
                        End If
                        keyReader.Close()
                End Select
            Loop
            'Distribution's Digital Form Table
            DISql = "INSERT INTO DIDigitalForm(FormatName, Version, VersionDate, Specification, InfoContent, FileDecompTech, TransferSize, OnlineOptionID, OfflineOptionID) " & _
            " VALUES ('" & SqlText(distinfo("formname").ToString) _
            & "', '" & SqlText(distinfo("formvern").ToString) _
            & "', '" & SqlText(distinfo("formverd").ToString) _
            & "', '" & SqlText(distinfo("formspec").ToString) _
            & "', '" & SqlText(distinfo("formcont").ToString) _
            & "', '" & SqlText(distinfo("filedec").ToString) _
            & "', '" & CStr(CDbl(distinfo("transize").ToString)) _
            & "', '" & onlineidkey _
            & "', '" & offlineidkey & "')"

            Dim dicommandt As OleDbCommand
            dicommandt = New OleDbCommand
            dicommandt.CommandText = DISql
            dicommandt.Connection = connection
            ' This insert and the ones after it have no Try, so any failure ends the method
            ' through the Finally.
            dicommandt.ExecuteNonQuery()

            DISql = "SELECT Max(DigitalFormID) From DIDigitalForm;"
            dicommandt.CommandText = DISql
            dicommandt.Connection = connection
            keyReader = dicommandt.ExecuteReader
            dicommandt.Dispose()
            If keyReader.Read Then
                digitalformkey = Convert.ToString(keyReader(0))
            End If
            keyReader.Close()

            ' The digital form key is placed before the fee and ordering text to match the column
            ' list's order.
            DISql = "INSERT INTO DIStandardOrderProcess(NonDigitalFormDescription, DigitalFormID, Fees, OrderingInstructions, TurnAround) " & _
            " VALUES ('" & SqlText(distinfo("nondig").ToString) _
            & "', '" & digitalformkey _
            & "', '" & SqlText(distinfo("fees").ToString) _
            & "', '" & SqlText(distinfo("ordering").ToString) _
            & "', '" & SqlText(distinfo("turnarnd").ToString) & "')"


            dicommandt.CommandText = DISql
            dicommandt.Connection = connection
            dicommandt.ExecuteNonQuery()

            DISql = "SELECT Max(StandardOrderProcessID) From DIStandardOrderProcess;"
            dicommandt.CommandText = DISql
            dicommandt.Connection = connection
            keyReader = dicommandt.ExecuteReader
            dicommandt.Dispose()

            If keyReader.Read Then
                distandardkey = Convert.ToString(keyReader(0))
            End If
            keyReader.Close()

            'Call time period function
            Call TimePeriod(distinfo("caldate").ToString, distinfo("begdate").ToString, _
        distinfo("enddate").ToString, distinfo("current").ToString)

            ' This DIGeneral row ties together the standard order key and the time key read just
            ' before it.
            DISql = "INSERT INTO DIGeneral(ResourceDescription, DistributionLiability, StandardOrderProcessID, CustomOrderProcess, TechnicalPrerequisites, TimePeriodID) " & _
            " VALUES ('" & SqlText(distinfo("resdesc").ToString) _
            & "', '" & SqlText(distinfo("distliab").ToString) _
            & "', '" & distandardkey _
            & "', '" & SqlText(distinfo("custom").ToString) _
            & "', '" & SqlText(distinfo("techpreq").ToString) _
            & "', '" & timekey & "')"


            dicommandt.CommandText = DISql
            dicommandt.Connection = connection
            dicommandt.ExecuteNonQuery()

            DISql = "SELECT Max(DistributionInfoID) From DIGeneral;"
            dicommandt.CommandText = DISql
            dicommandt.Connection = connection
            keyReader = dicommandt.ExecuteReader
            dicommandt.Dispose()
            If keyReader.Read Then
                ' distributionkey is form-level, and ID_General writes it into IDGeneral's
                ' DistributionInfoID.
                distributionkey = Convert.ToString(keyReader(0))
            End If
            keyReader.Close()

            'Enter the Distribution Contact ID
            Dim icon As Integer

            icon = 0

            ' Each entry yields one link row, and all of them carry the same distributionkey. For
            ' example, contacts 4 and 9 with key 15 give ('15', '4') and ('15', '9'). With no
            ' entries, no link row is written.
            If distcontactID.Count > 0 Then


                For icon = 0 To distcontactID.Count - 1

                    DISql = "INSERT INTO LinkTableDIContact(DistributionInfoID, ContactID) " & _
                       " VALUES ('" & distributionkey _
                       & "', '" & distcontactID(icon).ToString & "')"


                    dicommandt.CommandText = DISql
                    dicommandt.Connection = connection
                    dicommandt.ExecuteNonQuery()
                Next
            End If

        Finally

            If connection IsNot Nothing Then
                connection.Dispose()
            End If

        End Try


    End Sub
    ''' <summary>
    ''' Inserts a PVObject row and a DOGeneral row, reads back both keys, and links them. DOKey is
    ''' left for ID_General to write into IDGeneral.
    ''' </summary>
    Private Sub DO_General()

        Dim PVObjectSql As String

        Dim DOGeneralSql As String
        Dim DISql As String
        Dim DOReader As IDataReader
        Dim PVkey As String

        DISql = ""
        PVkey = ""
        ' The counts are escaped and quoted like text, so no numeric check is made before the
        ' insert.
        PVObjectSql = "INSERT INTO PVObject(PointVectorObjectType, PointVectorObjectCount, RasterObjectType, RowCount, ColumnCount, VerticalCount) " & _
       " VALUES ('" & SqlText(spdoinfo("sdtstype").ToString) _
       & "', '" & SqlText(spdoinfo("ptvctcnt").ToString) _
       & "', '" & SqlText(spdoinfo("rasttype").ToString) _
       & "', '" & SqlText(spdoinfo("rowcount").ToString) _
       & "', '" & SqlText(spdoinfo("colcount").ToString) _
       & "', '" & SqlText(spdoinfo("vrtcount").ToString) & "')"

        DOGeneralSql = "INSERT INTO DOGeneral(IndirectSpatialRef, DirectSpatialRef) " & _
        " VALUES ('" & SqlText(spdoinfo("indsprdf").ToString) _
        & "', '" & SqlText(spdoinfo("direct").ToString) & "')"

        Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            connection.Open()

            Dim DOcommand As OleDbCommand
            DOcommand = New OleDbCommand
            DOcommand.CommandText = PVObjectSql
            DOcommand.Connection = connection
            ' There is no Try around these statements, so a failing insert stops the method, and
            ' the Finally still disposes the connection.
            DOcommand.ExecuteNonQuery()


            DISql = "SELECT Max(PVObject_RecordID) From PVObject;"
            DOcommand.CommandText = DISql
            DOcommand.Connection = connection
            DOReader = DOcommand.ExecuteReader
            DOcommand.Dispose()
            If DOReader.Read Then
                ' PVkey starts as an empty string, so the link row gets '' if no value is read
                ' back.
                PVkey = Convert.ToString(DOReader(0))
            End If
            DOReader.Close()

            DOcommand.CommandText = DOGeneralSql
            DOcommand.Connection = connection
            DOcommand.ExecuteNonQuery()


            DISql = "SELECT Max(DataOrganizationID) From DOGeneral;"
            DOcommand.CommandText = DISql
            DOcommand.Connection = connection
            DOReader = DOcommand.ExecuteReader
            DOcommand.Dispose()
            If DOReader.Read Then
                ' DOKey is form-level and keeps its value after this method returns, for use in
                ' the IDGeneral insert.
                DOKey = Convert.ToString(DOReader(0))
            End If

            DOReader.Close()

            ' This link row pairs the DOGeneral key with the PVObject key read just above; for
            ' example DOKey 3 and PVkey 8 give VALUES ('3', '8').
            DISql = "INSERT INTO LinkDOGeneralPVObject(DataOrganizationID, PVObject_RecordID) " & _
       " VALUES ('" & DOKey _
       & "', '" & PVkey & "')"
            DOcommand.CommandText = DISql
            DOcommand.Connection = connection
            DOcommand.ExecuteNonQuery()

        Finally

            If connection IsNot Nothing Then
                connection.Dispose()
            End If

        End Try


    End Sub
    ''' <summary>
    ''' This method inserts one SupTimePeriod row and stores its key in the timekey field for
    ''' DI_General. A failed insert is reported and leaves timekey empty.
    ''' </summary>
    Private Sub TimePeriod(ByVal Calendar As String, ByVal BeginDate As String, ByVal EndDate As String, ByVal Currentness As String)

        Dim timecmd As String
        Dim keyReader As IDataReader

        ' Each parameter goes through SqlText, so callers pass raw text.
        timecmd = "INSERT INTO SupTimePeriod(CalendarDate, BeginDate, EndDate, Currentness) " & _
            " VALUES ('" & SqlText(Calendar) _
            & "', '" & SqlText(BeginDate) _
            & "', '" & SqlText(EndDate) _
            & "', '" & SqlText(Currentness) & "')"

        ' This method opens its own connection, separate from the one DI_General already has open.
        Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")

        Try


            connection.Open()
            Dim timeCommand As OleDbCommand
            timeCommand = New OleDbCommand(timecmd)
            timeCommand.Connection = connection
            Try
                timeCommand.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox(ex.Message)
                ' Exit Sub inside the Try still runs the Finally, so the connection is disposed
                ' even on this path.
                timekey = ""
                Exit Sub
            End Try

            ' The key is read back as the largest TimePeriodID, the same way as in ID_General.
            timecmd = "SELECT Max(TimePeriodID) FROM SupTimePeriod;"

            timeCommand.CommandText = timecmd
            timeCommand.Connection = connection
            keyReader = timeCommand.ExecuteReader

            If keyReader.Read Then
                ' timekey is form-level, and DI_General reads it for the DIGeneral TimePeriodID
                ' column right after this call.
                timekey = Convert.ToString(keyReader(0))
            End If
        Finally

            If connection IsNot Nothing Then
                connection.Dispose()
            End If

        End Try

    End Sub
End Class
