' Deletes one metadata reference record or one distribution information record from the Jet
' database MetadataSpatialGDB.mdb, together with the supporting rows that hang off it. Each method
' opens its own connection and first runs SELECTs that gather the foreign-key IDs of dependent
' rows into locals and lists. It then issues DELETEs keyed by those gathered IDs, so every lookup
' must finish before the row holding the keys is removed. The record to delete comes from the
' class members DeleteMRID and DeleteDIID, which must be set before the call. Throughout, a key of
' 0 means there is nothing to delete, and that step is skipped.
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Delete Methods"

    ''' <summary>
    ''' Removes the MRGeneral row for DeleteMRID along with its access constraint, security,
    ''' contact, contact link rows and extension rows, reading every key before deleting anything.
    ''' </summary>
    Private Sub DeleteMRRecord()
        Dim sSQL As String
        Dim X As Integer
        ' Holds MR_Extensions_RecordID values for the reference; the list is used twice, first to
        ' clear LinkMRExtensions and then to clear MRExtensions.
        Dim linkMRext As New ArrayList
        Dim linkAddress As New ArrayList
        Dim DeleteMRExtID As Long
        Dim DeleteContactID As Long
        Dim linkphone As New ArrayList
        Dim linkemail As New ArrayList
        Dim DeleteSecurityID As Long
        ' |DataDirectory| resolves to the application's data directory; the Using block closes the
        ' connection on every exit path, including an exception partway through the deletes.
        Using MRconn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
            MRconn.Open()
            ' A single command object serves every statement in the method; each step only swaps
            ' its CommandText.
            Dim SelectMRExtCmd As New OleDbCommand()
            Dim SelectMRExtReader As IDataReader
            ' DeleteMRID is concatenated as a number; a reference may have many extension link
            ' rows, so all of them are read.
            sSQL = "SELECT MR_Extensions_RecordID FROM LinkMRExtensions WHERE MetadataReferenceID=" & DeleteMRID & ";"
            SelectMRExtCmd.CommandText = sSQL
            SelectMRExtCmd.Connection = MRconn
            SelectMRExtReader = SelectMRExtCmd.ExecuteReader
            While SelectMRExtReader.Read()
                ' Convert.ToString turns DBNull into an empty string, so NULL IDs are skipped;
                ' rows 12, NULL, 15 give the list {12, 15}.
                If Not Convert.ToString(SelectMRExtReader(0)) = "" Then
                    linkMRext.Add(Convert.ToInt64(SelectMRExtReader(0)))
                End If
            End While
            ' The reader must be closed before the command runs again, because an OleDb connection
            ' allows only one open data reader at a time.
            SelectMRExtReader.Close()
            ' SecurityID, AccessConstraintID and ContactID are each read by a separate query; only
            ' the first row counts, and when no row matches the ID becomes 0.
            sSQL = "SELECT SecurityID FROM MRGeneral WHERE MetadataReferenceID=" & DeleteMRID & ";"
            SelectMRExtCmd.CommandText = sSQL
            SelectMRExtCmd.Connection = MRconn
            SelectMRExtReader = SelectMRExtCmd.ExecuteReader
            If SelectMRExtReader.Read() Then
                DeleteSecurityID = Convert.ToInt64(SelectMRExtReader(0))
            Else
                DeleteSecurityID = 0
            End If
            SelectMRExtReader.Close()
            ' The AccessConstraintID is stored in DeleteMRExtID and is later matched against
            ' AccessUseConstraintID in SupAccessConstraints.
            sSQL = "SELECT AccessConstraintID FROM MRGeneral WHERE MetadataReferenceID=" & DeleteMRID & ";"
            SelectMRExtCmd.CommandText = sSQL
            SelectMRExtCmd.Connection = MRconn
            SelectMRExtReader = SelectMRExtCmd.ExecuteReader
            SelectMRExtCmd.Dispose()
            If SelectMRExtReader.Read() Then
                DeleteMRExtID = Convert.ToInt64(SelectMRExtReader(0))
            Else
                DeleteMRExtID = 0
            End If
            SelectMRExtReader.Close()
            sSQL = "SELECT ContactID FROM MRGeneral WHERE MetadataReferenceID=" & DeleteMRID & ";"
            SelectMRExtCmd.CommandText = sSQL
            SelectMRExtCmd.Connection = MRconn
            SelectMRExtReader = SelectMRExtCmd.ExecuteReader
            SelectMRExtCmd.Dispose()
            If SelectMRExtReader.Read() Then
                DeleteContactID = Convert.ToInt64(SelectMRExtReader(0))
            Else
                DeleteContactID = 0
            End If
            SelectMRExtReader.Close()
            ' Contact children are gathered only when the reference has a contact; the SQL IS NOT
            ' NULL filter and the empty-string check both keep NULL IDs out of the lists.
            If Not DeleteContactID = 0 Then
                sSQL = "SELECT AddressID FROM LinkContactAddress WHERE ContactID=" & DeleteContactID & " and AddressID IS NOT NULL;"
                SelectMRExtCmd.CommandText = sSQL
                SelectMRExtCmd.Connection = MRconn
                SelectMRExtReader = SelectMRExtCmd.ExecuteReader
                SelectMRExtCmd.Dispose()
                While SelectMRExtReader.Read()
                    If Not Convert.ToString(SelectMRExtReader(0)) = "" Then
                        linkAddress.Add(Convert.ToInt64(SelectMRExtReader(0)))
                    End If
                End While
                SelectMRExtReader.Close()
                sSQL = "SELECT Email_ID FROM LinkContactEmail WHERE ContactID=" & DeleteContactID & " and Email_ID IS NOT NULL;"
                SelectMRExtCmd.CommandText = sSQL
                SelectMRExtCmd.Connection = MRconn
                SelectMRExtReader = SelectMRExtCmd.ExecuteReader
                SelectMRExtCmd.Dispose()
                While SelectMRExtReader.Read()
                    If Not Convert.ToString(SelectMRExtReader(0)) = "" Then
                        linkemail.Add(Convert.ToInt64(SelectMRExtReader(0)))
                    End If
                End While
                SelectMRExtReader.Close()
                sSQL = "SELECT PhoneID FROM LinkContactPhone WHERE ContactID=" & DeleteContactID & " and PhoneID IS NOT NULL;"
                SelectMRExtCmd.CommandText = sSQL
                SelectMRExtCmd.Connection = MRconn
                SelectMRExtReader = SelectMRExtCmd.ExecuteReader
                SelectMRExtCmd.Dispose()
                While SelectMRExtReader.Read()
                    If Not Convert.ToString(SelectMRExtReader(0)) = "" Then
                        linkphone.Add(Convert.ToInt64(SelectMRExtReader(0)))
                    End If
                End While
                SelectMRExtReader.Close()
            End If
            ' Deleting starts only after all lookups are done; for example, with SecurityID 0 and
            ' ContactID 5, the security step is skipped while the contact and its links are
            ' removed.
            If Not DeleteMRExtID = 0 Then 'Delete MR Ext
                sSQL = "DELETE FROM SupAccessConstraints WHERE AccessUseConstraintID=" & DeleteMRExtID & ";"
                SelectMRExtCmd.CommandText = sSQL
                SelectMRExtCmd.Connection = MRconn
                SelectMRExtCmd.ExecuteNonQuery()
            End If
            If Not DeleteSecurityID = 0 Then 'Delete Security Info
                sSQL = "DELETE FROM SupSecurity WHERE SecurityID=" & DeleteSecurityID & ";"
                SelectMRExtCmd.CommandText = sSQL
                SelectMRExtCmd.Connection = MRconn
                SelectMRExtCmd.ExecuteNonQuery()
            End If
            If Not DeleteContactID = 0 Then 'Delete Contact Info
                ' The contact row goes before its link rows; those link rows are found by the IDs
                ' gathered earlier, not by ContactID.
                sSQL = "DELETE FROM SupContact WHERE ContactID=" & DeleteContactID & ";"
                SelectMRExtCmd.CommandText = sSQL
                SelectMRExtCmd.Connection = MRconn
                SelectMRExtCmd.ExecuteNonQuery()
            End If
            If linkAddress.Count > 0 Then
                For X = 0 To (linkAddress.Count - 1)
                    ' Deleting by AddressID removes every link row that points at that address,
                    ' whichever contact owns it; if address 7 is linked to contacts 3 and 9, both
                    ' rows go. Only link rows are removed here, and the address records themselves
                    ' are left in place.
                    sSQL = "DELETE FROM LinkContactAddress WHERE AddressID=" & linkAddress(X) & ";"
                    SelectMRExtCmd.CommandText = sSQL
                    SelectMRExtCmd.Connection = MRconn
                    SelectMRExtCmd.ExecuteNonQuery()
                    SelectMRExtCmd.Dispose()
                Next
            End If
            If linkphone.Count > 0 Then
                For X = 0 To (linkphone.Count - 1)
                    sSQL = "DELETE FROM LinkContactPhone WHERE PhoneID=" & linkphone(X) & ";"
                    SelectMRExtCmd.CommandText = sSQL
                    SelectMRExtCmd.Connection = MRconn
                    SelectMRExtCmd.ExecuteNonQuery()
                    SelectMRExtCmd.Dispose()
                Next
            End If
            If linkemail.Count > 0 Then
                For X = 0 To (linkemail.Count - 1)
                    sSQL = "DELETE FROM LinkContactEmail WHERE Email_ID=" & linkemail(X) & ";"
                    SelectMRExtCmd.CommandText = sSQL
                    SelectMRExtCmd.Connection = MRconn
                    SelectMRExtCmd.ExecuteNonQuery()
                    SelectMRExtCmd.Dispose()
                Next
            End If
            ' The LinkMRExtensions rows are cleared before MRGeneral and before the MRExtensions
            ' rows they point to.
            If linkMRext.Count > 0 Then
                For X = 0 To (linkMRext.Count - 1)
                    sSQL = "DELETE FROM LinkMRExtensions WHERE MR_Extensions_RecordID=" & linkMRext(X) & ";"
                    SelectMRExtCmd.CommandText = sSQL
                    SelectMRExtCmd.Connection = MRconn
                    SelectMRExtCmd.ExecuteNonQuery()
                    SelectMRExtCmd.Dispose()
                Next
            End If
            ' The MRGeneral row is removed only now, because the security, constraint and contact
            ' keys were all read from it.
            sSQL = "DELETE FROM MRGeneral WHERE MetadataReferenceID=" & DeleteMRID & ";"
            SelectMRExtCmd.CommandText = sSQL
            SelectMRExtCmd.Connection = MRconn
            SelectMRExtCmd.ExecuteNonQuery()
            SelectMRExtCmd.Dispose()
            ' The extension records are deleted last, after their link rows, reusing the IDs
            ' collected at the start.
            If linkMRext.Count > 0 Then
                For X = 0 To (linkMRext.Count - 1)
                    sSQL = "DELETE FROM MRExtensions WHERE MR_Extensions_RecordID=" & linkMRext(X) & ";"
                    SelectMRExtCmd.CommandText = sSQL
                    SelectMRExtCmd.Connection = MRconn
                    SelectMRExtCmd.ExecuteNonQuery()
                    SelectMRExtCmd.Dispose()
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Removes the DIGeneral row for DeleteDIID together with its time period, its standard order
    ''' process, digital form and online/offline options, and every linked contact with that
    ''' contact's address, email and phone link rows.
    ''' </summary>
    Private Sub DeleteDIRecord()
        Dim sSQL As String
        Dim X As Integer
        Dim contactIDs As New ArrayList
        Dim linkAddress As New ArrayList
        Dim DeleteTimePeriodID As Long
        Dim DeleteDigitalFormID As Long
        Dim linkphone As New ArrayList
        Dim linkemail As New ArrayList
        Dim DeleteOnlineOptionID As Long
        Dim DeleteOfflineOptionID As Long
        ' VB initialises Long locals to 0, so when no order process is found the digital form and
        ' option IDs stay 0 and their deletes are skipped.
        Dim DISOPID As Long

        Using DIconn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
            DIconn.Open()
            Dim SelectDICmd As New OleDbCommand()
            Dim SelectDIReader As IDataReader
            ' Only the first matching DIGeneral row is used; with no row the time period ID is 0.
            sSQL = "SELECT TimePeriodID FROM DIGeneral WHERE DistributionInfoID=" & DeleteDIID & ";"
            SelectDICmd.CommandText = sSQL
            SelectDICmd.Connection = DIconn
            SelectDIReader = SelectDICmd.ExecuteReader
            If SelectDIReader.Read() Then
                DeleteTimePeriodID = Convert.ToInt64(SelectDIReader(0))
            Else
                DeleteTimePeriodID = 0
            End If
            SelectDIReader.Close()
            sSQL = "SELECT StandardOrderProcessID FROM DIGeneral WHERE DistributionInfoID=" & DeleteDIID & ";"
            SelectDICmd.CommandText = sSQL
            SelectDICmd.Connection = DIconn
            SelectDIReader = SelectDICmd.ExecuteReader
            If SelectDIReader.Read() Then
                DISOPID = Convert.ToInt64(SelectDIReader(0))
            Else
                DISOPID = 0
            End If
            SelectDIReader.Close()
            ' The keys form a chain, DIGeneral to DIStandardOrderProcess to DIDigitalForm to the
            ' option tables, and the lower levels are read only when an order process ID exists.
            If Not DISOPID = 0 Then
                sSQL = "SELECT DigitalFormID FROM DIStandardOrderProcess WHERE standardOrderProcessID=" & DISOPID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDIReader = SelectDICmd.ExecuteReader
                If SelectDIReader.Read() Then
                    DeleteDigitalFormID = Convert.ToInt64(SelectDIReader(0))
                Else
                    DeleteDigitalFormID = 0
                End If
            End If
            SelectDIReader.Close()
            If Not DISOPID = 0 Then
                ' Runs whenever an order process was found; the online and offline option IDs come
                ' from the first DIDigitalForm row with DeleteDigitalFormID, or are 0 when there
                ' is no such row.
                sSQL = "SELECT OnlineOptionID FROM DIDigitalForm WHERE DigitalFormID=" & DeleteDigitalFormID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDIReader = SelectDICmd.ExecuteReader
                If SelectDIReader.Read() Then
                    DeleteOnlineOptionID = Convert.ToInt64(SelectDIReader(0))
                Else
                    DeleteOnlineOptionID = 0
                End If
                SelectDIReader.Close()
                sSQL = "SELECT OfflineOptionID FROM DIDigitalForm WHERE DigitalFormID=" & DeleteDigitalFormID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDIReader = SelectDICmd.ExecuteReader
                If SelectDIReader.Read() Then
                    DeleteOfflineOptionID = Convert.ToInt64(SelectDIReader(0))
                Else
                    DeleteOfflineOptionID = 0
                End If
                SelectDIReader.Close()
            End If
            ' Unlike a metadata reference, which has a single ContactID, a distribution record can
            ' have several contacts, so all of them are collected.
            sSQL = "SELECT ContactID FROM LinkTableDIContact WHERE DistributionInfoID=" & DeleteDIID & ";"
            SelectDICmd.CommandText = sSQL
            SelectDICmd.Connection = DIconn
            SelectDIReader = SelectDICmd.ExecuteReader
            While SelectDIReader.Read()
                If Not Convert.ToString(SelectDIReader(0)) = "" Then
                    contactIDs.Add(Convert.ToInt64(SelectDIReader(0)))
                End If
            End While
            SelectDIReader.Close()
            If contactIDs.Count > 0 Then
                ' The addresses, emails and phones of every contact go into shared lists; contacts
                ' 4 and 6 with phones {20} and {21, 22} give linkphone {20, 21, 22}.
                For X = 0 To (contactIDs.Count - 1)
                    sSQL = "SELECT AddressID FROM LinkContactAddress WHERE ContactID=" & contactIDs(X) & " and AddressID IS NOT NULL;"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDIReader = SelectDICmd.ExecuteReader
                    SelectDICmd.Dispose()
                    While SelectDIReader.Read()
                        If Not Convert.ToString(SelectDIReader(0)) = "" Then
                            linkAddress.Add(Convert.ToInt64(SelectDIReader(0)))
                        End If
                    End While
                    SelectDIReader.Close()
                    sSQL = "SELECT Email_ID FROM LinkContactEmail WHERE ContactID=" & contactIDs(X) & " and Email_ID IS NOT NULL;"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDIReader = SelectDICmd.ExecuteReader
                    SelectDICmd.Dispose()
                    While SelectDIReader.Read()
                        If Not Convert.ToString(SelectDIReader(0)) = "" Then
                            linkemail.Add(Convert.ToInt64(SelectDIReader(0)))
                        End If
                    End While
                    SelectDIReader.Close()
                    sSQL = "SELECT PhoneID FROM LinkContactPhone WHERE ContactID=" & contactIDs(X) & " and PhoneID IS NOT NULL;"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDIReader = SelectDICmd.ExecuteReader
                    SelectDICmd.Dispose()
                    While SelectDIReader.Read()
                        If Not Convert.ToString(SelectDIReader(0)) = "" Then
                            linkphone.Add(Convert.ToInt64(SelectDIReader(0)))
                        End If
                    End While
                    SelectDIReader.Close()
                Next
            End If
            ' DIGeneral can be removed first because every key it held was already copied into
            ' locals.
            sSQL = "DELETE FROM DIGeneral WHERE DistributionInfoID=" & DeleteDIID & ";"
            SelectDICmd.CommandText = sSQL
            SelectDICmd.Connection = DIconn
            SelectDICmd.ExecuteNonQuery()
            ' The order process row goes next; its DigitalFormID was already read into
            ' DeleteDigitalFormID.
            If Not DISOPID = 0 Then
                sSQL = "DELETE FROM DIStandardOrderProcess WHERE StandardOrderProcessID=" & DISOPID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDICmd.ExecuteNonQuery()
            End If
            If Not DeleteTimePeriodID = 0 Then
                sSQL = "DELETE FROM SupTimePeriod WHERE TimePeriodID=" & DeleteTimePeriodID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDICmd.ExecuteNonQuery()
            End If
            ' The digital form is deleted before its option rows; the option IDs were captured
            ' earlier, so the order here does not lose them.
            If Not DeleteDigitalFormID = 0 Then
                sSQL = "DELETE FROM DiDigitalForm WHERE DigitalFormID=" & DeleteDigitalFormID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDICmd.ExecuteNonQuery()
            End If
            If Not DeleteOnlineOptionID = 0 Then
                sSQL = "DELETE FROM DIOnlineOption WHERE OnlineOptionID=" & DeleteOnlineOptionID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDICmd.ExecuteNonQuery()
            End If
            If Not DeleteOfflineOptionID = 0 Then
                sSQL = "DELETE FROM DIOfflineOption WHERE OfflineOptionID=" & DeleteOfflineOptionID & ";"
                SelectDICmd.CommandText = sSQL
                SelectDICmd.Connection = DIconn
                SelectDICmd.ExecuteNonQuery()
            End If
            If contactIDs.Count > 0 Then
                For X = 0 To (contactIDs.Count - 1)
                    ' Deleting by ContactID removes every LinkTableDIContact row for that contact,
                    ' not only the one for DeleteDIID; if contact 4 is linked to distribution
                    ' records 1 and 2, deleting record 1 removes both links before the SupContact
                    ' row is dropped.
                    sSQL = "DELETE FROM LinkTableDIContact WHERE ContactID=" & contactIDs(X) & ";"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDICmd.ExecuteNonQuery()
                    SelectDICmd.Dispose()
                    sSQL = "DELETE FROM SupContact WHERE ContactID=" & contactIDs(X) & ";"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDICmd.ExecuteNonQuery()
                    SelectDICmd.Dispose()
                Next
            End If
            If linkAddress.Count > 0 Then
                For X = 0 To (linkAddress.Count - 1)
                    ' As in DeleteMRRecord, the link rows are matched by AddressID, PhoneID and
                    ' Email_ID, so any other contact's link to the same address, phone or email is
                    ' removed too.
                    sSQL = "DELETE FROM LinkContactAddress WHERE AddressID=" & linkAddress(X) & ";"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDICmd.ExecuteNonQuery()
                    SelectDICmd.Dispose()
                Next
            End If
            If linkphone.Count > 0 Then
                For X = 0 To (linkphone.Count - 1)
                    sSQL = "DELETE FROM LinkContactPhone WHERE PhoneID=" & linkphone(X) & ";"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDICmd.ExecuteNonQuery()
                    SelectDICmd.Dispose()
                Next
            End If
            If linkemail.Count > 0 Then
                For X = 0 To (linkemail.Count - 1)
                    sSQL = "DELETE FROM LinkContactEmail WHERE Email_ID=" & linkemail(X) & ";"
                    SelectDICmd.CommandText = sSQL
                    SelectDICmd.Connection = DIconn
                    SelectDICmd.ExecuteNonQuery()
                    SelectDICmd.Dispose()
                Next
            End If
        End Using
    End Sub

#End Region

End Class
