' Removes a metadata record, and the rows that hang off it, from a Jet database file in the
' application's data directory. DeleteEARecord starts from the entity/attribute ID in DeleteEAID,
' and DeleteDQRecord starts from the data-quality ID in DeleteDQID; both values must be set before
' the call. Each routine opens its own OleDb connection and works in two phases. First it runs
' SELECT queries that gather child keys into ArrayLists. Then it issues DELETE statements driven
' by those lists, so keys found only through link tables are still known after the link rows are
' gone. The connection is disposed in a Finally block, and any exception goes on to the caller.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Delete Record and Child Records in Entity and Attribute Table"


    'Delete the current record
    Private Sub DeleteEARecord()
        Dim strSQL As String
        Dim arrKey As New ArrayList
        Dim arrEntityRecord As New ArrayList
        Dim arrDomain As New ArrayList
        Dim arrRangeDomain As New ArrayList
        Dim iLoop As Integer

        ' ADO.NET replaces |DataDirectory| with the application's data directory, so the .mdb file
        ' is found there rather than by a fixed path.
        Dim objConn As OleDb.OleDbConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")

        ' There is no Catch and no transaction. Each DELETE takes effect as it runs, so if a
        ' statement fails part-way, the earlier deletes stay applied and the exception reaches the
        ' caller.
        Try
            objConn.Open()

            'delete associated data entries
            Dim objComm As OleDb.OleDbCommand = New OleDb.OleDbCommand()
            Dim dr As IDataReader

            ' DeleteEAID is joined into the SQL text as is, so it must be a numeric value for the
            ' query to parse.
            strSQL = "SELECT EA_Attribute_RecordID FROM LinkEAAttribute WHERE EntityAttributeInfoID=" & DeleteEAID & ";"
            objComm.CommandText = strSQL
            objComm.Connection = objConn
            ' Each reader is closed before the shared command runs again on this connection,
            ' because the connection serves one open reader at a time.
            dr = objComm.ExecuteReader()

            'Populate arrKey with EA_Attribute_RecordID
            While dr.Read()
                'WSWG5.0 NSDI-ISO Profile Section 5.2.4 Data entity and attribute information
                'EAAttribute
                'If the value is added, to avoid blank value, add keyword check here
                If Convert.ToString(dr.Item(0)) = "" Then
                Else
                    ' This line is reached only for non-NULL values: Convert.ToString turns DBNull
                    ' into an empty string, which the If above skips. For link rows holding 12,
                    ' NULL and 15, arrKey ends as {12, 15}. A non-numeric text value would make
                    ' Convert.ToInt64 throw.
                    arrKey.Add(Convert.ToInt64(dr.Item(0)))
                End If
            End While

            dr.Close()

            ' Entity record IDs are collected the same way as attribute IDs, from the entity link
            ' table for the same DeleteEAID.
            strSQL = "SELECT EA_Entity_RecordID FROM LinkEAEntity WHERE EntityAttributeInfoID=" & DeleteEAID & ";"
            objComm.CommandText = strSQL
            objComm.Connection = objConn
            dr = objComm.ExecuteReader()

            'Populate arrEntityRecord with EA_Entity_RecordID
            While dr.Read()
                'WSWG5.0 NSDI-ISO Profile Section 5.2.4 Data entity and attribute information
                'EAEntity
                'If the value is added, to avoid blank value, add keyword check here
                If Convert.ToString(dr.Item(0)) = "" Then
                Else
                    arrEntityRecord.Add(Convert.ToInt64(dr.Item(0)))
                End If
            End While

            dr.Close()

            'Check for Domain and RangeDomain table and get the ID
            'arrKey.Count is number of records
            If arrKey.Count > 0 Then
                ' Domain IDs are looked up per attribute now, while the LinkAttributeDomain rows
                ' still exist. They are deleted further down, and after that the mapping to
                ' EnumeratedDomain and RangeDomain would be lost.
                For iLoop = 0 To arrKey.Count - 1
                    ' The IS NOT NULL filter already keeps NULLs out, so the blank check below is
                    ' a second guard. If two attributes point at the same domain, its ID is added
                    ' twice, and the second DELETE later affects zero rows.
                    strSQL = "SELECT EnuDomainID FROM LinkAttributeDomain WHERE EA_Attribute_RecordID=" & arrKey.Item(iLoop) & " and EnuDomainID IS NOT NULL;"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()

                    'Populate arrDomain with EnuDomainID
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrDomain.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While

                    dr.Close()

                    ' Range domain IDs come from the same link rows as enumerated domains, read
                    ' with a separate query per attribute.
                    strSQL = "SELECT RangeDomainID FROM LinkAttributeDomain WHERE EA_Attribute_RecordID=" & arrKey.Item(iLoop) & "and RangeDomainID IS NOT NULL;"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()

                    'Populate arrRangeDomain with RangeDomainID
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrRangeDomain.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While

                    dr.Close()
                Next
            End If

            'Delete all related records
            If arrKey.Count > 0 Then
                ' For each attribute, the link row is removed first, then the attribute row, then
                ' its domain link rows. The domain IDs are already held in arrDomain and
                ' arrRangeDomain, so removing the links does not stop the domain deletes below.
                For iLoop = 0 To arrKey.Count - 1
                    strSQL = "DELETE FROM LinkEAAttribute WHERE EA_Attribute_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()

                    strSQL = "DELETE FROM EAAttribute WHERE EA_Attribute_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()

                    strSQL = "DELETE FROM LinkAttributeDomain WHERE EA_Attribute_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If
            If arrDomain.Count > 0 Then
                For iLoop = 0 To arrDomain.Count - 1
                    ' Enumerated domain rows are removed by the IDs gathered before their link
                    ' rows were deleted.
                    strSQL = "DELETE FROM EnumeratedDomain WHERE EnuDomainID=" & arrDomain.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If
            'Delete RangeDomain
            If arrRangeDomain.Count > 0 Then
                For iLoop = 0 To arrRangeDomain.Count - 1
                    ' Range domain rows are removed by the IDs captured in the collection phase.
                    strSQL = "DELETE FROM RangeDomain WHERE RangeDomainID=" & arrRangeDomain.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If
            'EntityRecord
            If arrEntityRecord.Count > 0 Then
                For iLoop = 0 To arrEntityRecord.Count - 1
                    ' For each entity record, the link row goes before the EAEntity row itself.
                    strSQL = "DELETE FROM LinkEAEntity WHERE EA_Entity_RecordID=" & arrEntityRecord.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()

                    strSQL = "DELETE FROM EAEntity WHERE EA_Entity_RecordID=" & arrEntityRecord.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            'Delete EAGeneral
            strSQL = "DELETE FROM EAGeneral WHERE EntityAttributeInfoID=" & DeleteEAID & ";"

            ' The EAGeneral parent row is removed last, after all child rows. This runs even when
            ' no attributes or entities were found, so a record with no children is still deleted.
            objComm.CommandText = strSQL
            objComm.Connection = objConn
            objComm.ExecuteNonQuery()
            objComm.Dispose()
        Finally
            ' Disposing the connection also closes it, whether the body finished or threw.
            If Not objConn Is Nothing Then
                objConn.Dispose()
            End If
        End Try
    End Sub


#End Region

#Region "Delete Record and Child Records in DQ and Report Table"
    'Delete the current record and related records
    Private Sub DeleteDQRecord()
        Dim strSQL As String
        Dim arrKey As New ArrayList
        Dim arrProcessKey As New ArrayList
        Dim arrCitationKey As New ArrayList
        Dim arrTimeKey As New ArrayList
        Dim arrContact As New ArrayList
        Dim arrPhone As New ArrayList
        Dim arrEmail As New ArrayList
        Dim arrAddress As New ArrayList
        Dim iLoop As Integer

        ' This routine uses the same database file as DeleteEARecord, through its own connection.
        Dim objConn As OleDb.OleDbConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
        Try
            objConn.Open()

            'delete associated data entries
            Dim objComm As OleDb.OleDbCommand = New OleDb.OleDbCommand()
            Dim dr As IDataReader

            'Get all SourceInfo_RecordID
            strSQL = "SELECT SourceInfo_RecordID FROM LinkDQGeneralSource WHERE DQ_General_RecordID=" & DeleteDQID & ";"
            ' Source-info IDs linked to DeleteDQID are collected first. Citation and time-period
            ' keys are reached only through them.
            objComm.CommandText = strSQL
            objComm.Connection = objConn
            dr = objComm.ExecuteReader()
            objComm.Dispose()
            'Populate arrKey with SourceInfo_RecordID
            While dr.Read()
                'If the value is added, to avoid blank value, add keyword check here
                If Convert.ToString(dr.Item(0)) = "" Then
                Else
                    arrKey.Add(Convert.ToInt64(dr.Item(0)))
                End If
            End While
            dr.Close()

            'Populate arrProcessKey with Processes
            strSQL = "SELECT ProcessID FROM LinkDQGeneralProcesses WHERE DQ_General_RecordID=" & DeleteDQID & ";"
            ' Process IDs linked to the same DQ record are collected. Contact keys are reached
            ' only through them.
            objComm.CommandText = strSQL
            objComm.Connection = objConn
            dr = objComm.ExecuteReader()
            objComm.Dispose()

            'Populate array with ProcessID
            While dr.Read()
                'If the value is added, to avoid blank value, add keyword check here
                If Convert.ToString(dr.Item(0)) = "" Then
                Else
                    arrProcessKey.Add(Convert.ToInt64(dr.Item(0)))
                End If
            End While
            dr.Close()

            If arrKey.Count > 0 Then
                ' For each source, two separate queries read the citation and time-period keys
                ' from its DQSourceInfo row. A source whose CitationID is NULL adds nothing to
                ' arrCitationKey but can still add a time period.
                For iLoop = 0 To arrKey.Count - 1

                    'Collect Citation ID
                    strSQL = "SELECT CitationID FROM DQSourceInfo WHERE SourceInfo_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()
                    objComm.Dispose()
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrCitationKey.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While
                    dr.Close()

                    'Collect Time Period key
                    strSQL = "SELECT TimePeriodID FROM DQSourceInfo WHERE SourceInfo_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()
                    objComm.Dispose()
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrTimeKey.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While
                    dr.Close()
                Next iLoop
            End If


            'Collect ContactID from DQProcesses to find the contact in SupContact
            If arrProcessKey.Count > 0 Then
                ' Contact IDs are looked up per process, while the DQProcesses rows still exist.
                For iLoop = 0 To arrProcessKey.Count - 1
                    strSQL = "SELECT ContactID FROM DQProcesses WHERE ProcessID=" & arrProcessKey.Item(iLoop) & " and ContactID IS NOT NULL;"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()
                    objComm.Dispose()
                    ' Only the first matching row is read, so each process adds at most one
                    ' contact. There is no blank check here; the IS NOT NULL in the SQL keeps
                    ' DBNull out of Convert.ToInt64. For example, with three processes where one
                    ' has a NULL contact, arrContact gets two entries.
                    If dr.Read() Then
                        arrContact.Add(Convert.ToInt64(dr.Item(0)))
                    End If
                    dr.Close()
                Next iLoop
            End If

            'Collect AddressID using ContactID
            If arrContact.Count > 0 Then
                ' For each contact, the address, email and phone IDs are gathered from the three
                ' contact link tables, each with its own query and reader.
                For iLoop = 0 To arrContact.Count - 1
                    strSQL = "SELECT AddressID FROM LinkContactAddress WHERE ContactID=" & arrContact.Item(iLoop) & " and AddressID IS NOT NULL;"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()
                    objComm.Dispose()
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrAddress.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While
                    dr.Close()

                    'Collect Email using ContactID
                    strSQL = "SELECT Email_ID FROM LinkContactEmail WHERE ContactID=" & arrContact.Item(iLoop) & " and Email_ID IS NOT NULL;"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()
                    objComm.Dispose()
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrEmail.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While
                    dr.Close()
                    'Collect Phone using ContactID
                    strSQL = "SELECT PhoneID FROM LinkContactPhone WHERE ContactID=" & arrContact.Item(iLoop) & "and PhoneID IS NOT NULL;"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    dr = objComm.ExecuteReader()
                    objComm.Dispose()
                    While dr.Read()
                        'If the value is added, to avoid blank value, add keyword check here
                        If Convert.ToString(dr.Item(0)) = "" Then
                        Else
                            arrPhone.Add(Convert.ToInt64(dr.Item(0)))
                        End If
                    End While
                    dr.Close()
                Next iLoop
            End If

            'Delete everything
            'Delete DQGeneral first because existed SourceInfo_RecordID, processID in LinkDQGeneralSource, LinkDQGeneralProcesses table
            strSQL = "DELETE FROM DQGeneral WHERE DQ_General_RecordID=" & DeleteDQID & ";"
            ' All child keys are already held in memory at this point, so removing the parent row
            ' first loses nothing the later deletes need.
            objComm.CommandText = strSQL
            objComm.Connection = objConn
            objComm.ExecuteNonQuery()
            objComm.Dispose()

            'Delete SourceInfo part first, then search citationID, Delete Citation part
            If arrKey.Count > 0 Then
                ' For each source, the link row from DQGeneral is removed, then the DQSourceInfo
                ' row itself.
                For iLoop = 0 To arrKey.Count - 1
                    strSQL = "DELETE FROM LinkDQGeneralSource WHERE SourceInfo_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                    strSQL = "DELETE FROM DQSourceInfo WHERE SourceInfo_RecordID=" & arrKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            'Make Sure citation table is deleted
            'Delete the supplement citation information
            If arrCitationKey.Count > 0 Then
                ' Citation rows are removed using the keys read from DQSourceInfo before those
                ' rows were deleted above.
                For iLoop = 0 To arrCitationKey.Count - 1
                    strSQL = "DELETE FROM SupCitation WHERE CitationID=" & arrCitationKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            'Delete the supplement TimePeriod information
            If arrTimeKey.Count > 0 Then
                For iLoop = 0 To arrTimeKey.Count - 1
                    ' Time-period rows are removed by the keys gathered per source. A key listed
                    ' twice just deletes zero rows the second time.
                    strSQL = "DELETE FROM SupTimePeriod WHERE TimePeriodID=" & arrTimeKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            'Delete the Processes in DQProcess
            If arrProcessKey.Count > 0 Then
                ' For each process, the link row goes first, then the DQProcesses row, mirroring
                ' the source deletes above.
                For iLoop = 0 To arrProcessKey.Count - 1
                    strSQL = "DELETE FROM LinkDQGeneralProcesses WHERE ProcessID=" & arrProcessKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()

                    strSQL = "DELETE FROM DQProcesses WHERE ProcessID=" & arrProcessKey.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            'contact part

            'Delete supplement contact info
            If arrContact.Count > 0 Then
                For iLoop = 0 To arrContact.Count - 1
                    ' Contact rows are removed using the IDs read from DQProcesses before those
                    ' processes were deleted.
                    strSQL = "DELETE FROM SupContact WHERE ContactID=" & arrContact.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            If arrAddress.Count > 0 Then
                For iLoop = 0 To arrAddress.Count - 1
                    ' Link rows are matched by AddressID, not by ContactID, so every link row
                    ' pointing at that address goes, including rows belonging to other contacts.
                    ' The statements here target only the three contact link tables; none targets
                    ' address, phone or email rows directly.
                    strSQL = "DELETE FROM LinkContactAddress WHERE AddressID=" & arrAddress.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            If arrPhone.Count > 0 Then
                For iLoop = 0 To arrPhone.Count - 1
                    ' Phone link rows are matched by PhoneID, so the same rule as for addresses
                    ' applies to phones shared between contacts.
                    strSQL = "DELETE FROM LinkContactPhone WHERE PhoneID=" & arrPhone.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If

            If arrEmail.Count > 0 Then
                For iLoop = 0 To arrEmail.Count - 1
                    ' Email link rows are matched by Email_ID, which completes the contact cleanup
                    ' before the Finally block disposes the connection.
                    strSQL = "DELETE FROM LinkContactEmail WHERE Email_ID=" & arrEmail.Item(iLoop) & ";"
                    objComm.CommandText = strSQL
                    objComm.Connection = objConn
                    objComm.ExecuteNonQuery()
                    objComm.Dispose()
                Next iLoop
            End If
        Finally
            ' The connection is disposed even when a query throws, so the database file is not
            ' left with an open connection from this routine.
            If Not objConn Is Nothing Then
                objConn.Dispose()
            End If
        End Try
    End Sub

#End Region

End Class
