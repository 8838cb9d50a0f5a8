' Deletes one metadata record's identification data and, separately, its data organization data
' from the Jet database MetadataSpatialGDB.mdb, as members of frmMain. DeleteIDRecord finds the
' IDGeneral row from the form's TrimMetaID and OnlineLinkage values and reads every foreign key
' that row holds. It then removes the dependent keyword, browse graphic, citation, time period,
' spatial domain, security, access constraint and contact rows, and deletes the IDGeneral row
' last. Along the way it copies the data quality, data organization, spatial reference, entity
' attribute, distribution and metadata reference ids into form-level fields instead of deleting
' their rows. DeleteDORecord works from DeleteDOID, one of those fields, so calling it after
' DeleteIDRecord removes the data organization rows of the same record.
Imports System.Data.OleDb
Imports System.Xml.Schema

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Delete Metadata Functions"
    ''*****************************************************************************
    ''* Description: Delete record(s) associated with selected RecordNum. 
    ''* Calls: none
    ''*****************************************************************************
    Private Sub DeleteIDRecord()

        Dim index As Integer
        Dim strSQL As String = ""
        ' Each of these stays 0 when IDGeneral returns no row for the record. Later, 0 is the
        ' marker that skips the matching DELETE. GraphicsRowid is the exception: its deletes run
        ' whatever its value.
        Dim ContactRowid, CitationRowid, SecurityRowid, AccessConstraintRowid, _
        GraphicsRowid, SpatialDomainRowid, TimeRowid As Long
        ' These lists are filled before any DELETE runs, so every id is collected while the rows
        ' that point to it still exist. An empty list makes its delete loop do nothing.
        Dim AddressList, EmailList, PhoneList, ThesaurusList, KeywordList As New ArrayList

        ' ADO.NET resolves |DataDirectory| to the application's data directory. No transaction
        ' wraps the deletes, so if a statement throws, the rows already deleted stay deleted; the
        ' Using block still closes the connection.
        Using cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
            cn.Open()
            Dim cmd As New OleDbCommand
            Dim dr As IDataReader

            ' OleDb parameters are positional, so the two AddWithValue calls must stay in the same
            ' order as the ? markers: record id first, then online linkage. The join on CitationID
            ' ties the record to the citation that holds that linkage.
            strSQL = "SELECT RecordNum FROM IDGeneral, SupCitation WHERE" & " IDGeneral.ID_General_RecordID=?" & " and SupCitation.Onlinelinkages=?" & " and IDGeneral.CitationID=SupCitation.CitationID;"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            ' If() turns a Nothing field into an empty string, so the parameter always carries a
            ' value instead of none.
            cmd.Parameters.AddWithValue("?", If(TrimMetaID, String.Empty))
            cmd.Parameters.AddWithValue("?", If(OnlineLinkage, String.Empty))
            dr = cmd.ExecuteReader
            cmd.Dispose()
            ' When no row matches, DeleteRecordnum keeps whatever value it already held, and every
            ' later query and delete uses that value.
            If dr.Read Then
                DeleteRecordnum = Convert.ToInt64(dr(0))
            End If
            dr.Close()
            ' The queries that follow put their values straight into the SQL text. Clearing the
            ' parameters here stops them from carrying the two leftover values.
            cmd.Parameters.Clear()

            ' Example: with RecordNum 42 the text becomes SELECT CitationID FROM IDGeneral WHERE
            ' RecordNum=42;. Each following lookup reads one more column of that same row in the
            ' same way.
            strSQL = "SELECT CitationID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                CitationRowid = Convert.ToInt64(dr(0))
            Else
                CitationRowid = 0
            End If

            dr.Close()
            ' The data quality, organization, spatial reference, entity attribute, distribution
            ' and metadata reference ids go into form-level fields, not locals. This method never
            ' deletes their rows; they are left for other routines such as DeleteDORecord, which
            ' reads DeleteDOID.
            strSQL = "SELECT DQ_General_RecordID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                DeleteDQID = Convert.ToInt64(dr(0))
            Else
                DeleteDQID = 0
            End If
            dr.Close()
            strSQL = "SELECT DataOrganizationID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                DeleteDOID = Convert.ToInt64(dr(0))
            Else
                DeleteDOID = 0
            End If
            dr.Close()

            strSQL = "SELECT SpatialRefenceID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                DeleteSRID = Convert.ToInt64(dr(0))
            Else
                DeleteSRID = 0
            End If
            dr.Close()
            strSQL = "SELECT EntityAttributeInfoID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                DeleteEAID = Convert.ToInt64(dr(0))
            Else
                DeleteEAID = 0
            End If
            dr.Close()
            strSQL = "SELECT DistributionInfoID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                DeleteDIID = Convert.ToInt64(dr(0))
            Else
                DeleteDIID = 0
            End If
            dr.Close()
            strSQL = "SELECT MetadataReferenceID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                DeleteMRID = Convert.ToInt64(dr(0))
            Else
                DeleteMRID = 0
            End If
            dr.Close()

            strSQL = "SELECT TimePeriodID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                TimeRowid = Convert.ToInt64(dr(0))
            Else
                TimeRowid = 0
            End If
            dr.Close()
            'get contact id from idGeneral table
            strSQL = "SELECT ContactID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                ContactRowid = Convert.ToInt64(dr(0))
            Else
                ContactRowid = 0
            End If
            dr.Close()

            ' With no contact there are no address, email or phone links to gather. The three
            ' lists stay empty and their delete loops later do nothing.
            If ContactRowid <> 0 Then

                'get addressid from linkContactAddress
                strSQL = "SELECT AddressID FROM LinkContactAddress WHERE ContactID=" & ContactRowid & " and AddressID IS NOT NULL;"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                dr = cmd.ExecuteReader
                cmd.Dispose()
                While dr.Read
                    ' Convert.ToString turns a DBNull into an empty string, so this test skips
                    ' null ids before the Int64 conversion would see them.
                    If Convert.ToString(dr(0)) <> "" Then
                        AddressList.Add(Convert.ToInt64(dr(0)))
                    End If
                End While
                dr.Close()
                'get email id from linkcontactemail
                strSQL = "SELECT Email_ID FROM LinkContactEmail WHERE ContactID=" & ContactRowid & " and Email_ID IS NOT NULL;"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                dr = cmd.ExecuteReader
                cmd.Dispose()
                While dr.Read
                    If Convert.ToString(dr(0)) <> "" Then
                        EmailList.Add(Convert.ToInt64(dr(0)))
                    End If
                End While
                dr.Close()
                'get phone id from linkcontactphone
                strSQL = "SELECT PhoneID FROM LinkContactPhone WHERE ContactID=" & ContactRowid & " and PhoneID IS NOT NULL;"

                cmd.CommandText = strSQL
                cmd.Connection = cn
                dr = cmd.ExecuteReader
                cmd.Dispose()
                While dr.Read
                    If Convert.ToString(dr(0)) <> "" Then
                        PhoneList.Add(Convert.ToInt64(dr(0)))
                    End If
                End While
                dr.Close()
            End If

            strSQL = "SELECT SpatialDomainID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                SpatialDomainRowid = Convert.ToInt64(dr(0))
            Else
                SpatialDomainRowid = 0
            End If
            dr.Close()
            strSQL = "SELECT SecurityID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                SecurityRowid = Convert.ToInt64(dr(0))
            Else
                SecurityRowid = 0
            End If
            dr.Close()
            strSQL = "SELECT AccessUseConstraintID FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            cmd.Dispose()
            If dr.Read Then
                AccessConstraintRowid = Convert.ToInt64(dr(0))
            Else
                AccessConstraintRowid = 0
            End If
            dr.Close()
            ' DISTINCT returns each thesaurus id once, even when several keywords of the record
            ' share it. As a result, the LinkThesaurus delete runs once per thesaurus.
            strSQL = "SELECT distinct LinkIDGeneralIDKeywords.ThesaurusID FROM LinkIDGeneralIDKeywords WHERE LinkIDGeneralIDKeywords.RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            While dr.Read
                If Convert.ToString(dr(0)) <> "" Then
                    ThesaurusList.Add(Convert.ToInt64(dr(0)))
                End If
            End While
            cmd.Dispose()
            dr.Close()
            ' Unlike the thesaurus query, this one keeps duplicates. A repeated keyword id only
            ' makes a later DELETE match no rows.
            strSQL = "SELECT LinkIDGeneralIDKeywords.KeywordID FROM LinkIDGeneralIDKeywords WHERE LinkIDGeneralIDKeywords.RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            While dr.Read
                If Convert.ToString(dr(0)) <> "" Then
                    KeywordList.Add(Convert.ToInt64(dr(0)))
                End If
            End While
            cmd.Dispose()
            dr.Close()
            strSQL = "SELECT LinkIDGeneralIDBrowseGraphic.GraphicID FROM LinkIDGeneralIDBrowseGraphic WHERE LinkIDGeneralIDBrowseGraphic.RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            ' Only the first graphic row is read. If the record has none, GraphicsRowid keeps its
            ' default 0, and the two graphic deletes below run with GraphicID=0.
            If dr.Read Then
                GraphicsRowid = Convert.ToInt64(dr(0))
            End If
            dr.Close()

            'delete all the theasurus
            If ThesaurusList.Count > 0 Then
                For index = 0 To ThesaurusList.Count - 1
                    strSQL = "DELETE FROM LinkThesaurus WHERE ThesaurusID=" & ThesaurusList(index) & ";"
                    cmd.CommandText = strSQL
                    cmd.Connection = cn
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next index
            End If
            'delete all the keywords
            If KeywordList.Count > 0 Then
                ' The keyword rows themselves are removed first, matching on KeywordID alone; the
                ' record's link rows to them go in the next loop.
                For index = 0 To KeywordList.Count - 1
                    strSQL = "DELETE FROM ThesaurusKeyword WHERE KeywordID=" & KeywordList(index) & ";"
                    cmd.CommandText = strSQL
                    cmd.Connection = cn
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next index
            End If
            'delete all the keywords
            If KeywordList.Count > 0 Then
                ' The RecordNum condition limits this loop to the links of this record, pairing
                ' each keyword id from KeywordList with DeleteRecordnum.
                For index = 0 To KeywordList.Count - 1
                    strSQL = "DELETE FROM LinkIDGeneralIDKeywords WHERE RecordNum=" & DeleteRecordnum & " and keywordID=" & KeywordList(index) & ";"
                    cmd.CommandText = strSQL
                    cmd.Connection = cn
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next index
            End If

            'delete browse graphics from IdBrowseGraphic table
            strSQL = "DELETE FROM IDBrowseGraphic WHERE GraphicID=" & GraphicsRowid & ";"
            ' Both graphic deletes use the same id: first the graphic row, then every link row
            ' that points to it.
            cmd.CommandText = strSQL
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
            'delete browse graphics from linkIDGeneralIDBrowseGraphic table
            strSQL = "DELETE FROM LinkIDGeneralIDBrowseGraphic WHERE GraphicID=" & GraphicsRowid & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
            ' Each single-row delete from here on runs only when its id was read as nonzero; an id
            ' of 0 means the IDGeneral lookup found no row.
            If CitationRowid <> 0 Then

                'delete citation for this RecordNum
                strSQL = "DELETE FROM SupCitation WHERE CitationID=" & CitationRowid & ";"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                cmd.ExecuteNonQuery()
            End If
            If TimeRowid <> 0 Then

                'delete time period for this RecordNum
                strSQL = "DELETE FROM SupTimePeriod WHERE TimePeriodID=" & TimeRowid & ";"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                cmd.ExecuteNonQuery()
            End If
            If SpatialDomainRowid <> 0 Then

                'delete spatial domain for this RecordNum
                strSQL = "DELETE FROM IDSpatialDomain WHERE SpatialDomainID=" & SpatialDomainRowid & ";"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                cmd.ExecuteNonQuery()
            End If
            If SecurityRowid <> 0 Then

                'delete security info for this RecordNum
                strSQL = "DELETE FROM SupSecurity WHERE SecurityID=" & SecurityRowid & ";"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                cmd.ExecuteNonQuery()
            End If
            If AccessConstraintRowid <> 0 Then

                'delete access and use constraint for this RecordNum
                strSQL = "DELETE FROM SupAccessConstraints WHERE AccessUseConstraintID=" & AccessConstraintRowid & ";"
                cmd.CommandText = strSQL
                cmd.Connection = cn
                cmd.ExecuteNonQuery()
            End If
            'delete address from LinkContactAddress table
            If AddressList.Count > 0 Then
                ' Only link rows are removed, and they match on AddressID alone. A link from
                ' another contact to the same address therefore goes too. No address, phone or
                ' email row outside the link tables is deleted here.
                For index = 0 To AddressList.Count - 1
                    strSQL = "DELETE FROM LinkContactAddress WHERE AddressID=" & AddressList(index) & ";"
                    cmd.CommandText = strSQL
                    cmd.Connection = cn
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next index
            End If
            'Delete phone from LinkContactPhone table
            If PhoneList.Count > 0 Then
                ' Same pattern as the address loop: every LinkContactPhone row carrying each
                ' collected PhoneID is removed.
                For index = 0 To PhoneList.Count - 1
                    strSQL = "DELETE FROM LinkContactPhone WHERE PhoneID=" & PhoneList(index) & ";"
                    cmd.CommandText = strSQL
                    cmd.Connection = cn
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next index
            End If
            'Delete Email from LinkContactEmail table
            If EmailList.Count > 0 Then
                ' Same pattern again, keyed on Email_ID in LinkContactEmail.
                For index = 0 To EmailList.Count - 1
                    strSQL = "DELETE FROM LinkContactEmail WHERE Email_ID=" & EmailList(index) & ";"
                    cmd.CommandText = strSQL
                    cmd.Connection = cn
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next index
            End If
            ' The contact row goes only after its address, phone and email links have been
            ' removed.
            If ContactRowid <> 0 Then

                'delete ContactID from SupContact table
                strSQL = "DELETE FROM SupContact WHERE ContactID=" & ContactRowid & ";"

                cmd.CommandText = strSQL
                cmd.Connection = cn
                cmd.ExecuteNonQuery()
            End If
            ' The IDGeneral row is removed last. Every id it held was read at the start, so no
            ' earlier step needs it to still exist.
            strSQL = "DELETE FROM IDGeneral WHERE RecordNum=" & DeleteRecordnum & ";"
            cmd.CommandText = strSQL
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
        End Using

    End Sub

    ''*****************************************************************************
    ''* Description: Delete record(s) associated with selected RecordNum. 
    ''* Calls: none
    ''*****************************************************************************
    Private Sub DeleteDORecord()

        Dim strSQL As String
        ' Keeps its default 0 when no link row exists for DeleteDOID. In that case the two
        ' PVObject deletes below run with PVObject_RecordID=0.
        Dim PVObjID As Long

        ' Opens its own connection to the same database file; nothing is shared with
        ' DeleteIDRecord except the form-level DeleteDOID field.
        Using cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
            cn.Open()
            Dim cmd As New OleDbCommand
            Dim dr As IDataReader

            ' DeleteDOID is the form-level field that DeleteIDRecord fills from
            ' IDGeneral.DataOrganizationID. Only the first linked PVObject id is read, so other
            ' PVObjects linked to the same organization are not removed here.
            strSQL = "SELECT PVObject_RecordID FROM LinkDOGeneralPVObject WHERE DataOrganizationID=" & DeleteDOID & ";"

            cmd.CommandText = strSQL
            cmd.Connection = cn
            dr = cmd.ExecuteReader
            If dr.Read Then
                PVObjID = Convert.ToInt64(dr(0))
            End If
            dr.Close()

            ' The PVObject row goes first, then its link row, then the DOGeneral row. The link is
            ' read before any delete, so its id is still available.
            strSQL = "DELETE FROM PVObject WHERE PVObject_RecordID=" & PVObjID & ";"

            cmd.CommandText = strSQL
            cmd.Connection = cn
            cmd.ExecuteNonQuery()

            ' This delete matches on PVObject_RecordID alone, so it removes every link to that
            ' object, even one tied to another organization.
            strSQL = "DELETE FROM LinkDOGeneralPVObject WHERE PVObject_RecordID=" & PVObjID & ";"

            cmd.CommandText = strSQL
            cmd.Connection = cn
            cmd.ExecuteNonQuery()


            ' The organization row is deleted even when no PVObject link was found for it.
            strSQL = "DELETE FROM DOGeneral WHERE DataOrganizationID=" & DeleteDOID & ";"

            cmd.CommandText = strSQL
            cmd.Connection = cn
            cmd.ExecuteNonQuery()
        End Using

    End Sub

#End Region

End Class
