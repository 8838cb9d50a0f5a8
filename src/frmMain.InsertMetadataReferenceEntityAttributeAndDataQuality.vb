' Saves metadata held in form-level collections and lookup tables into the Jet database: reference
' information, entity and attribute details, and data quality. Every routine opens its own
' connection, inserts a parent row, reads the new key back with SELECT Max(id), and then writes
' link rows that join that key to child keys. Attribute, DataQualProcess and DQSourceInfo append
' their new keys to attributekey, dataqualprocessid and DQSourceInfoID. EA_General and DQ_General
' later read those lists, so the child routines must run first. MR_General stores its key in
' MetadataReference, and EA_General stores its key in EAKey.
Imports System.Data.OleDb
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the reference section in a fixed order. First come the extension rows, then the
    ''' security and access-constraint rows, then the contact, and then the MRGeneral row that
    ''' points at all of them. The extension link rows come last because they need the MRGeneral
    ''' key.
    ''' </summary>
    Private Sub MR_General()
        Dim numrows As Integer
        Dim sqlstr As String = ""
        ' Collects the MR_Extensions_RecordID of every extension row inserted in the first loop.
        ' These keys are linked to the MRGeneral row only after that row exists.
        Dim Ext As New ArrayList
        Dim DBreader As IDataReader
        Dim SecurityID As String = ""
        Dim UseConstraintID As String = ""
        Dim sqlSecurity As String
        Dim sqlControl As String

        ' OleDb binds "?" placeholders by position, not by name, so the AddWithValue calls below
        ' must follow the column order listed here.
        sqlSecurity = "INSERT INTO SupSecurity(SecurityClassSystem, SecurityClass, HandlingDesc) " _
                            & " VALUES (?, ?, ?)"

        sqlControl = "INSERT INTO SupAccessConstraints(UseConstraint, AccessConstraint) " _
                            & " VALUES (?, ?)"

        ' The |DataDirectory| token is replaced by the application's data directory when the
        ' connection opens. Every routine in this class opens the same database file this way.
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            Conn.Open()
            numrows = 0
            ' One command object is reused for every statement in the routine. That reuse is why
            ' Parameters.Clear follows each execution; otherwise the old values would stay bound
            ' to the next statement's placeholders.
            Dim Cmd As New System.Data.OleDb.OleDbCommand

            If metalink.Count > 0 Then
                For numrows = 0 To metalink.Count - 1
                    ' Pads metaprof one entry per pass while it is shorter than metalink, so index
                    ' numrows always exists. For example, with 3 links and 1 profile, passes 0 and
                    ' 1 each append "No Value" (count goes 2, then 3) and pass 2 appends nothing.
                    ' Links past the supplied profiles therefore get "No Value".
                    If metaprof.Count <= 0 Or metaprof.Count < metalink.Count Then
                        metaprof.Add("No Value")
                    End If
                    sqlstr = " INSERT INTO MRExtensions(Online_Linkage, ProfileName) " _
                         & " VALUES (?, ?)"

                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", metalink.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", metaprof.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()


                    ' The largest key is taken as the row just inserted. This holds only while no
                    ' other writer adds a row between the INSERT and this SELECT, and while keys
                    ' keep increasing.
                    sqlstr = "SELECT Max(MR_Extensions_RecordID) FROM MRExtensions;"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    DBreader = Cmd.ExecuteReader
                    Cmd.Dispose()
                    If DBreader.Read Then
                        ' Convert.ToString turns a DBNull into an empty string, so a missing
                        ' maximum is stored as "" rather than throwing.
                        Ext.Add(Convert.ToString(DBreader.Item(0)))
                    End If
                    DBreader.Close()
                Next
            End If

            Cmd.CommandText = sqlSecurity
            Cmd.Connection = Conn
            ' The security row takes its three values from metainfo keys in column order. A
            ' missing key in metainfo makes Item return Nothing, and the ToString call then fails
            ' before anything is inserted.
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metscs").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metsc").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metshd").ToString)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()


            sqlstr = "SELECT Max(SecurityID) From SupSecurity;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                ' SecurityID is kept as a string and bound as the last MRGeneral parameter. If no
                ' row is read, it stays "".
                SecurityID = Convert.ToString(DBreader.Item(0))
            End If
            DBreader.Close()

            Cmd.CommandText = sqlControl
            Cmd.Connection = Conn
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metuc").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metac").ToString)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()


            sqlstr = "SELECT Max(AccessUseConstraintID) FROM SupAccessConstraints;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                ' UseConstraintID is bound to the AccessConstraintID column of MRGeneral, one
                ' position before SecurityID.
                UseConstraintID = Convert.ToString(DBreader.Item(0))
            End If
            DBreader.Close()


            ' The address and phone values are passed as the form's own collections, while the
            ' person and organisation values come from metainfo. The contactkey read just below is
            ' used as the MRGeneral ContactID.
            ContactInformation(metainfo.Item("cntper").ToString, metainfo.Item("cntorg").ToString, metainfo.Item("cntpos").ToString, metainfo.Item("cnttdd").ToString, _
                metainfo.Item("cntfax").ToString, metainfo.Item("hours").ToString, metainfo.Item("cntinst").ToString, metaaddresstype, metaaddress, metacity, metastate, metapostal, metacountry, metaemail, metaphone)
            sqlstr = "INSERT INTO MRGeneral (MetadataDate, ReviewDate, FutureReviewDate, ContactID, MetadataStandardName," _
                    & "MetadataVersion, MetadataTimeConvention, AccessConstraintID, SecurityID) " _
                    & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"

            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metd").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metrd").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metfrd").ToString)
            ' contactkey is read right after the ContactInformation call, so that call has to run
            ' first in this routine.
            Cmd.Parameters.AddWithValue("?", contactkey)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metstdn").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("metstdv").ToString)
            Cmd.Parameters.AddWithValue("?", metainfo.Item("mettc").ToString)
            ' The two values bound last are the keys captured earlier in this routine. Their order
            ' here must match AccessConstraintID, then SecurityID in the column list.
            Cmd.Parameters.AddWithValue("?", UseConstraintID)
            Cmd.Parameters.AddWithValue("?", SecurityID)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()


            sqlstr = "SELECT Max(MetadataReferenceID) FROM MRGeneral;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                ' MetadataReference is a form-level field, so the key stays available after this
                ' routine returns. Here it is the first value of every LinkMRExtensions row below.
                MetadataReference = Convert.ToString(DBreader.Item(0))
            End If
            DBreader.Close()


            ' With no online linkages, Ext is empty and no link rows are written. The MRGeneral
            ' row is still created.
            If Ext.Count > 0 Then
                For numrows = 0 To Ext.Count - 1
                    sqlstr = "INSERT INTO LinkMRExtensions (MetadataReferenceID, MR_Extensions_RecordID) " _
                         & " VALUES (?, ?)"

                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", MetadataReference)
                    Cmd.Parameters.AddWithValue("?", Ext.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If

        Finally
            ' The Finally block closes the connection whether the inserts succeed or throw. Rows
            ' already inserted before a failure stay in the database, because no transaction is
            ' used.
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the entity-attribute overview row and keeps its key in EAKey. It then writes one
    ''' entity row plus one link per label, and links every attribute key that earlier Attribute
    ''' calls gathered.
    ''' </summary>
    Private Sub EA_General()
        Dim sqlstr As String = ""
        Dim DBreader As IDataReader
        Dim entity As String = ""
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            Conn.Open()
            Dim numrows As Integer = 0
            Dim Cmd As New System.Data.OleDb.OleDbCommand

            sqlstr = "INSERT INTO EAGeneral (EntityAttributeOverview) " _
                  & " VALUES (?)"

            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            Cmd.Parameters.AddWithValue("?", eainfo.Item("eaover").ToString)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()


            sqlstr = "SELECT Max(EntityAttributeInfoID) FROM EAGeneral;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                ' EAKey is shared at form level and is the first value of both the entity and
                ' attribute link rows below.
                EAKey = Convert.ToString(DBreader.Item(0))
            End If
            DBreader.Close()

            If etylabel.Count > 0 Then
                For numrows = 0 To etylabel.Count - 1
                    ' Appends "NO VALUE" whenever etydef has at most numrows + 1 items, which
                    ' guarantees that item numrows exists. For example, with 3 labels and no
                    ' definitions, passes 0, 1 and 2 each append one, giving counts 1, 2 and 3.
                    ' etysource follows the same rule.
                    If etydef.Count <= numrows + 1 Then
                        etydef.Add("NO VALUE")
                    End If
                    If etysource.Count <= numrows + 1 Then
                        etysource.Add("NO VALUE")
                    End If
                    sqlstr = "INSERT INTO EAEntity (EntityTypeLabel, EntityTypeDef, EntityTypeDefSource) " _
                             & " VALUES (?, ?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", etylabel.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", etydef.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", etysource.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()


                    sqlstr = "SELECT Max(EA_Entity_RecordID) FROM EAEntity;"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    DBreader = Cmd.ExecuteReader
                    Cmd.Dispose()
                    If DBreader.Read Then
                        ' entity is overwritten on every pass, so each link row uses the entity
                        ' inserted in that same pass.
                        entity = Convert.ToString(DBreader.Item(0))
                    End If
                    DBreader.Close()

                    sqlstr = "INSERT INTO LinkEAEntity (EntityAttributeInfoID, EA_Entity_RecordID) " _
                                & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", EAKey)
                    Cmd.Parameters.AddWithValue("?", entity)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()

                Next
            End If

            ' attributekey is filled by Attribute, one key per saved attribute. Those calls must
            ' come before this routine, or no attribute links are written.
            If attributekey.Count > 0 Then
                For numrows = 0 To attributekey.Count - 1
                    sqlstr = "INSERT INTO LinkEAAttribute (EntityAttributeInfoID, EA_Attribute_RecordID) " _
                    & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", EAKey)
                    Cmd.Parameters.AddWithValue("?", attributekey.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If
        Finally
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
        ' attributekey is cleared only when the routine completes. If an exception escapes, the
        ' Finally block still runs, but this line is skipped and the keys remain for a later call.
        attributekey.Clear()
    End Sub


    ''' <summary>
    ''' Inserts one attribute row, adds its key to attributekey, and then stores its enumerated,
    ''' range and unrepresentable domains. All three domain kinds are linked through
    ''' LinkAttributeDomain. The domain lists are consumed and then emptied, so they must be
    ''' refilled before the next attribute.
    ''' </summary>
    Private Sub Attribute(ByRef attrlab As String, ByRef attdef As String, ByRef attsource As String, ByRef attype As String, ByRef atwidth As String)
        Dim sqlstr As String = ""
        Dim numrows As Integer = 0
        Dim attributeID, enumdom, rangedom As String
        Dim DBreader As IDataReader
        ' The command is created before the connection. It is reused for all inserts and max-key
        ' reads in this routine.
        Dim Cmd As New System.Data.OleDb.OleDbCommand
        attributeID = ""
        rangedom = ""
        enumdom = ""
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            Conn.Open()
            sqlstr = "INSERT INTO EAAttribute (Attriblabel, attribDef, AttribDefSource, AttribType, AttribWidth) " _
                         & " VALUES (?, ?, ?, ?, ?)"

            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            Cmd.Parameters.AddWithValue("?", attrlab)
            Cmd.Parameters.AddWithValue("?", attdef)
            Cmd.Parameters.AddWithValue("?", attsource)
            Cmd.Parameters.AddWithValue("?", attype)
            Cmd.Parameters.AddWithValue("?", atwidth)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()


            sqlstr = "SELECT Max(EA_Attribute_RecordID) FROM EAAttribute;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                attributeID = Convert.ToString(DBreader.Item(0))
                ' The key is recorded for EA_General only when the read succeeds. attributeID is
                ' also used for every domain link in this call.
                attributekey.Add(attributeID)
            End If
            DBreader.Close()

            '****Enumeration***
            If domainvalue.Count > 0 Then
                For numrows = 0 To domainvalue.Count - 1
                    ' Unlike the entity padding, this appends only while domaindef has fewer than
                    ' numrows + 1 items, so equal-length lists get no filler. For example, with 2
                    ' values and 1 definition, only pass 1 appends "NO VALUE".
                    If domaindef.Count < numrows + 1 Then
                        domaindef.Add("NO VALUE")
                    End If
                    If domainsource.Count < numrows + 1 Then
                        domainsource.Add("NO VALUE")
                    End If
                    sqlstr = "INSERT INTO EnumeratedDomain (DomainValue, DomainValueDef, DomainValueDefSource) " _
                        & " VALUES (?, ?, ?)"

                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", domainvalue.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", domaindef.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", domainsource.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()


                    sqlstr = "SELECT Max(EnuDomainID) FROM EnumeratedDomain;"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    DBreader = Cmd.ExecuteReader
                    Cmd.Dispose()
                    If DBreader.Read Then
                        enumdom = Convert.ToString(DBreader.Item(0))
                    End If
                    DBreader.Close()
                    ' Each enumerated value is linked inside the loop, one link row per value.
                    sqlstr = "INSERT INTO LinkAttributeDomain (EA_Attribute_RecordID, EnuDomainID) " _
                                  & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", attributeID)
                    Cmd.Parameters.AddWithValue("?", enumdom)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If

            '****Range***
            If minrange.Count > 0 Then
                For numrows = 0 To minrange.Count - 1
                    If maxrange.Count < numrows + 1 Then
                        maxrange.Add("NO VALUE")
                    End If
                    If units.Count < numrows + 1 Then
                        units.Add("NO VALUE")
                    End If

                    If measurement.Count < numrows + 1 Then
                        ' A missing measurement resolution is padded with the number 0 rather than
                        ' text, because the value is converted with CDbl below.
                        measurement.Add(0)
                    End If

                    sqlstr = "INSERT INTO RangeDomain (RangeDomainMin, RangeDomainMax, Units, MeasurementRes) " _
                        & " VALUES (?, ?, ?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", minrange.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", maxrange.Item(numrows).ToString)
                    Cmd.Parameters.AddWithValue("?", units.Item(numrows).ToString)
                    ' CDbl converts the text form of the entry. An entry that is not numeric
                    ' throws InvalidCastException, and the range rows for later passes are not
                    ' written.
                    Cmd.Parameters.AddWithValue("?", CDbl(measurement.Item(numrows).ToString))
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()


                    sqlstr = "SELECT Max(RangeDomainID) FROM RangeDomain;"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    DBreader = Cmd.ExecuteReader
                    Cmd.Dispose()
                    If DBreader.Read Then
                        ' rangedom is replaced only when the max is not empty. Otherwise it keeps
                        ' the key from the previous pass, or "" on the first pass.
                        If Convert.ToString(DBreader.Item(0)) <> "" Then
                            rangedom = Convert.ToString(DBreader.Item(0))
                        End If
                    End If
                    DBreader.Close()
                    ' The range link fills the RangeDomainID column instead of EnuDomainID, so one
                    ' link table holds both kinds of domain.
                    sqlstr = "INSERT INTO LinkAttributeDomain (EA_Attribute_RecordID, RangeDomainID) " _
                                & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", attributeID)
                    Cmd.Parameters.AddWithValue("?", rangedom)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If

            '******unrepresentable******
            If unrepdomain.Count > 0 Then
                ' Unrepresentable domains have no row of their own; the text is stored straight in
                ' the link row beside the attribute key.
                For numrows = 0 To unrepdomain.Count - 1
                    sqlstr = "INSERT INTO LinkAttributeDomain (EA_Attribute_RecordID, UnrepresentableDomain) " _
                            & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", attributeID)
                    Cmd.Parameters.AddWithValue("?", unrepdomain.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If
        Finally
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
        ' These clears run only on success. After an exception the old domain values stay and
        ' would be attached to the next attribute that is saved.
        domainvalue.Clear()
        domaindef.Clear()
        domainsource.Clear()
        minrange.Clear()
        maxrange.Clear()
        units.Clear()
        measurement.Clear()
        unrepdomain.Clear()
    End Sub

    ''' <summary>
    ''' Inserts the data-quality summary row from the Dataqual entries. It then links that row to
    ''' every process key and source key that DataQualProcess and DQSourceInfo have appended.
    ''' </summary>
    Private Sub DQ_General()
        Dim sqlstr As String = ""
        Dim numrows As Integer = 0
        Dim DBreader As IDataReader
        Dim Cmd As New System.Data.OleDb.OleDbCommand
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            Conn.Open()

            sqlstr = "INSERT INTO DQGeneral (AttribAccuracyReport, LogicalConsistencyReport, CompletenessReport, HorizAccuracyReport, VerticalPositionalReport, CloudCover) " _
                & " VALUES (?, ?, ?, ?, ?, ?)"

            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            Cmd.Parameters.AddWithValue("?", Dataqual.Item("attraccr").ToString)
            Cmd.Parameters.AddWithValue("?", Dataqual.Item("logic").ToString)
            Cmd.Parameters.AddWithValue("?", Dataqual.Item("complete").ToString)
            Cmd.Parameters.AddWithValue("?", Dataqual.Item("horizpar").ToString)
            Cmd.Parameters.AddWithValue("?", Dataqual.Item("vertaccr").ToString)
            Cmd.Parameters.AddWithValue("?", Dataqual.Item("cloud").ToString)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()


            sqlstr = "SELECT Max(DQ_General_RecordID) FROM DQGeneral;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                ' Convert.ToInt32 is used here, so a DBNull maximum would throw instead of
                ' yielding "", unlike the string reads elsewhere.
                DQGeneralRecordID = Convert.ToInt32(DBreader.Item(0))
            End If
            DBreader.Close()

            ' dataqualprocessid is filled by DataQualProcess. Each entry becomes one
            ' LinkDQGeneralProcesses row for this summary.
            If dataqualprocessid.Count > 0 Then
                For numrows = 0 To dataqualprocessid.Count - 1
                    sqlstr = "INSERT INTO LinkDQGeneralProcesses (DQ_General_RecordID, ProcessID) " _
                                & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    ' The integer key is passed as text, matching how the other keys in this class
                    ' are bound.
                    Cmd.Parameters.AddWithValue("?", CStr(DQGeneralRecordID))
                    Cmd.Parameters.AddWithValue("?", dataqualprocessid.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If
            ' DQSourceInfoID is filled by DQSourceInfo, with one LinkDQGeneralSource row per
            ' entry.
            If DQSourceInfoID.Count > 0 Then
                For numrows = 0 To DQSourceInfoID.Count - 1
                    sqlstr = "INSERT INTO LinkDQGeneralSource (DQ_General_RecordID, SourceInfo_RecordID) " _
                                & " VALUES (?, ?)"
                    Cmd.CommandText = sqlstr
                    Cmd.Connection = Conn
                    Cmd.Parameters.AddWithValue("?", CStr(DQGeneralRecordID))
                    Cmd.Parameters.AddWithValue("?", DQSourceInfoID.Item(numrows).ToString)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                Next
            End If
        Finally
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Inserts one processing step and appends its new ProcessID to dataqualprocessid for
    ''' DQ_General to link later. The process gets a ContactID only when datacity holds entries.
    ''' </summary>
    Private Sub DataQualProcess(ByRef desc As String, ByRef sourceusd As String, ByRef dateprocess As String, ByRef timeprocess As String, ByRef citeabbrev As String, ByRef Exist As Boolean)
        Dim sqlstr As String = ""
        Dim DBreader As IDataReader
        Dim Cmd As New System.Data.OleDb.OleDbCommand
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            Conn.Open()
            ' A non-empty datacity selects the six-column insert, which binds contactkey as
            ' ContactID. Otherwise the ContactID column is left out of the insert.
            If datacity.Count > 0 Then
                sqlstr = "INSERT INTO DQProcesses (Description, SourceUsedAbbrev, DateOfProcess, TimeOfProcess, CiteProducedAbbrev, ContactID) " _
                         & " VALUES (?, ?, ?, ?, ?, ?)"
                ' Parameters are added before CommandText is set, which works because binding is
                ' by position when the command runs.
                Cmd.Parameters.AddWithValue("?", desc)
                Cmd.Parameters.AddWithValue("?", sourceusd)
                Cmd.Parameters.AddWithValue("?", dateprocess)
                Cmd.Parameters.AddWithValue("?", timeprocess)
                Cmd.Parameters.AddWithValue("?", citeabbrev)
                Cmd.Parameters.AddWithValue("?", contactkey)

            Else
                sqlstr = "INSERT INTO DQProcesses (Description, SourceUsedAbbrev, DateOfProcess, TimeOfProcess, CiteProducedAbbrev) " _
                         & " VALUES (?, ?, ?, ?, ?)"
                Cmd.Parameters.AddWithValue("?", desc)
                Cmd.Parameters.AddWithValue("?", sourceusd)
                Cmd.Parameters.AddWithValue("?", dateprocess)
                Cmd.Parameters.AddWithValue("?", timeprocess)
                Cmd.Parameters.AddWithValue("?", citeabbrev)
            End If

            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()

            sqlstr = "SELECT Max(ProcessID) FROM DQProcesses;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                dataqualprocessid.Add(Convert.ToString(DBreader.Item(0)))
            End If
            DBreader.Close()
        Finally
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one source record and appends its new key to DQSourceInfoID for DQ_General. A
    ''' citation row is created first when every citation field is filled, and show decides whether
    ''' the timekey period is attached.
    ''' </summary>
    Private Sub DQSourceInfo(ByRef Source As String, ByRef Media As String, ByRef CiteAbbrev As String, ByRef contribution As String, ByRef show As Boolean)
        Dim Citation As Boolean
        Dim CitationID As Integer
        Dim sqlstr As String = ""
        Dim DBreader As IDataReader
        Dim Cmd As New System.Data.OleDb.OleDbCommand
        Citation = False
        ' InsertInfo is called with Dataqual before any of its citation fields are read below.
        InsertInfo("dataqual.txt", Dataqual)
        Dim Conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            Conn.Open()
            ' A citation is written only if all twelve fields are non-empty; a single blank field
            ' skips it. VB And does not short-circuit, so every lookup is evaluated and a missing
            ' key throws here.
            If Dataqual.Item("origin").ToString <> "" And Dataqual.Item("pubdate").ToString <> "" And Dataqual.Item("pubtime").ToString <> "" _
            And Dataqual.Item("title").ToString <> "" And Dataqual.Item("edition").ToString <> "" _
            And Dataqual.Item("geoform").ToString <> "" _
            And Dataqual.Item("sername").ToString <> "" And Dataqual.Item("issue").ToString <> "" And Dataqual.Item("pubplace").ToString <> "" _
            And Dataqual.Item("publish").ToString <> "" And Dataqual.Item("othercit").ToString <> "" _
            And Dataqual.Item("onlink").ToString <> "" Then

                sqlstr = "INSERT INTO Supcitation(Originator, PublicationDate, PublicationTime, Title, Edition, Format, SeriesName, IssueID, PublicationPlace, Publisher, Others, OnlineLinkages) " _
                        & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                Cmd.CommandText = sqlstr
                Cmd.Connection = Conn
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("origin").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("pubdate").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("pubtime").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("title").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("edition").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("geoform").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("sername").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("issue").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("pubplace").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("publish").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("othercit").ToString)
                Cmd.Parameters.AddWithValue("?", Dataqual.Item("onlink").ToString)
                Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()

                'get citationid for the added citation
                sqlstr = "SELECT Max(CitationID) FROM SupCitation;"
                Cmd.CommandText = sqlstr
                Cmd.Connection = Conn
                DBreader = Cmd.ExecuteReader
                Cmd.Dispose()
                If DBreader.Read Then
                    CitationID = Convert.ToInt32(DBreader.Item(0))
                End If
                DBreader.Close()
                ' Citation stays False when any field was blank. The source row is then inserted
                ' without a CitationID.
                Citation = True

            End If

            ' Four insert shapes follow, one for each combination. Citation adds CitationID at the
            ' front, and show adds TimePeriodID from timekey between SourceMedia and
            ' SourceCiteAbbrev. The parameter order in each branch has to match its own column
            ' list.
            If Citation = True Then
                If show = False Then
                    sqlstr = "INSERT INTO DQSourceInfo (CitationID, SourceScale, SourceMedia, SourceCiteAbbrev, SourceContribution) " _
                        & " VALUES (?, ?, ?, ?, ?)"
                    Cmd.Parameters.AddWithValue("?", CStr(CitationID))
                    Cmd.Parameters.AddWithValue("?", Source)
                    Cmd.Parameters.AddWithValue("?", Media)
                    Cmd.Parameters.AddWithValue("?", CiteAbbrev)
                    Cmd.Parameters.AddWithValue("?", contribution)

                Else
                    sqlstr = "INSERT INTO DQSourceInfo (CitationID, SourceScale, SourceMedia, TimePeriodID, SourceCiteAbbrev, SourceContribution) " _
                        & " VALUES (?, ?, ?, ?, ?, ?)"
                    Cmd.Parameters.AddWithValue("?", CStr(CitationID))
                    Cmd.Parameters.AddWithValue("?", Source)
                    Cmd.Parameters.AddWithValue("?", Media)
                    Cmd.Parameters.AddWithValue("?", timekey)
                    Cmd.Parameters.AddWithValue("?", CiteAbbrev)
                    Cmd.Parameters.AddWithValue("?", contribution)

                End If

            Else
                If show = False Then
                    sqlstr = "INSERT INTO DQSourceInfo (SourceScale, SourceMedia, SourceCiteAbbrev, SourceContribution) " _
                        & " VALUES (?, ?, ?, ?)"
                    Cmd.Parameters.AddWithValue("?", Source)
                    Cmd.Parameters.AddWithValue("?", Media)
                    Cmd.Parameters.AddWithValue("?", CiteAbbrev)
                    Cmd.Parameters.AddWithValue("?", contribution)
                Else

                    sqlstr = "INSERT INTO DQSourceInfo (SourceScale, SourceMedia, TimePeriodID, SourceCiteAbbrev, SourceContribution) " _
                        & " VALUES (?, ?, ?, ?, ?)"
                    Cmd.Parameters.AddWithValue("?", Source)
                    Cmd.Parameters.AddWithValue("?", Media)
                    Cmd.Parameters.AddWithValue("?", timekey)
                    Cmd.Parameters.AddWithValue("?", CiteAbbrev)
                    Cmd.Parameters.AddWithValue("?", contribution)
                End If

            End If
            ' CommandText is set only after the branch has chosen the SQL and bound its
            ' parameters, so all four shapes share this single execution.
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()

            sqlstr = "SELECT Max(SourceInfo_RecordID) FROM DQSourceInfo;"
            Cmd.CommandText = sqlstr
            Cmd.Connection = Conn
            DBreader = Cmd.ExecuteReader
            Cmd.Dispose()
            If DBreader.Read Then
                ' The new source key is kept as a string. DQ_General later links it to the
                ' data-quality summary row.
                DQSourceInfoID.Add(Convert.ToString(DBreader.Item(0)))
            End If
            DBreader.Close()
        Finally
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Sub

End Class
