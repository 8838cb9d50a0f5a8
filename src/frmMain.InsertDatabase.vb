Imports System.Data.OleDb
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Databinding and dumping data to database"
    '======================================================================
    'AddToDatabase()
    'Inserts data into the database from this form point
    Private Sub AddToDatabase()
        Call InsertDatabase()
    End Sub
#End Region
#Region "Print the hash table to the preview tab"
    Private Sub PrintHash()
        Dim linkHash As DictionaryEntry
        'to preview tab we need to clear the previous results
        txtPreview.Text = ""
        Dim pText As String
        pText = ""

        ' Sections are printed in a fixed order. Hashtable enumeration order is unspecified, so
        ' entries within a section do not follow document order.
        pText = pText & "+++++Information+++++" & vbCrLf & vbCrLf
        For Each linkHash In Information
            ' Both key and value pass through TrimComplete, so multi-line values appear on a
            ' single preview line.
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next
        pText = pText & vbCrLf & "+++++Dataqual+++++" & vbCrLf & vbCrLf
        For Each linkHash In Dataqual
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next
        pText = pText & vbCrLf & "+++++spdoinfo+++++" & vbCrLf & vbCrLf
        For Each linkHash In spdoinfo
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next
        pText = pText & vbCrLf & "+++++spref+++++" & vbCrLf & vbCrLf
        For Each linkHash In spref
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next
        pText = pText & vbCrLf & "+++++eainfo+++++" & vbCrLf & vbCrLf
        For Each linkHash In eainfo
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next
        pText = pText & vbCrLf & "+++++distinfo+++++" & vbCrLf & vbCrLf
        For Each linkHash In distinfo
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next
        pText = pText & vbCrLf & "+++++metainfo+++++" & vbCrLf & vbCrLf
        For Each linkHash In metainfo
            pText = pText & "Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value) & vbCrLf
        Next

        ' The text is assigned once at the end rather than growing the TextBox on each entry.
        txtPreview.Text = pText
    End Sub
#End Region
#Region "Write a section's leftover values to its own text file"
    Private Sub InsertInfo(ByVal fileName As String, ByVal info As Hashtable)
        Dim linkHash As DictionaryEntry
        ' The file is replaced on each call and holds one line per entry, as in the preview tab.
        Using writeFile As IO.StreamWriter = IO.File.CreateText(Application.StartupPath & "\" & fileName)
            For Each linkHash In info
                writeFile.WriteLine("Key = " & TrimComplete(linkHash.Key) & ", Value = " & TrimComplete(linkHash.Value))
            Next
        End Using
    End Sub
#End Region
#Region "To insert ince in table and return the primary key value"
    '======================================================================
    'Private Sub Linkthesaurus(String Type) 
    'the arguments are parsed to this sub from Loaddata() module for theme and place keyword which are available in different child nodes and needs to be called on repetative bases
    Private Sub Linkthesaurus(ByVal thesaurusname As String, ByVal Type As String)
        Dim sql As String
        sql = "INSERT INTO LinkThesaurus(Thesaurus, ThesaurusType)  VALUES (?, ?)"
        Dim reader As IDataReader

        ' Jet 4.0 is a 32-bit provider, so the process must run as 32-bit. |DataDirectory|
        ' resolves to the application's data directory.
        Using oleDbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
            oleDbConn.Open()
            Dim oleDbCommand As New OleDbCommand(sql)
            ' OleDb binds "?" placeholders by position, not by name, so the parameters must be
            ' added in the same order as the column list. A Nothing value is stored as an empty
            ' string.
            oleDbCommand.Parameters.AddWithValue("?", If(thesaurusname, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(Type, ""))
            oleDbCommand.Connection = oleDbConn
            Try
                oleDbCommand.ExecuteNonQuery()
            Catch ex As Exception
                ' With no row written there is no key to read, and the keywords get none.
                MsgBox(ex.Message)
                If Type = "theme" Then thesauruskey = "" Else placethesaurus = ""
                Exit Sub
            End Try
            oleDbCommand.Parameters.Clear()

            '----read the ThesaurusID of the last record into the variables---
            Dim sql2 As String
            ' The highest ThesaurusID is taken as the key of the row just inserted.
            sql2 = "SELECT Max(ThesaurusID) FROM LinkThesaurus;"
            oleDbCommand.CommandText = sql2
            oleDbCommand.Connection = oleDbConn
            reader = oleDbCommand.ExecuteReader()

            If reader.Read() Then
                ' A "theme" call sets thesauruskey and any other type sets placethesaurus.
                ' ThesaurusKeyword reads these fields, so Linkthesaurus must run first for the
                ' same type.
                If Type = "theme" Then
                    thesauruskey = Convert.ToString(reader(0))
                Else

                    placethesaurus = Convert.ToString(reader(0))
                End If

            End If
            reader.Close()
        End Using
    End Sub
#End Region
#Region "To insert child values(place and theme keyword)"
    ''' <summary>
    ''' Each keyword gets three steps, in order: insert the keyword, compute the next IDGeneral
    ''' record number, then link both through LinkIDGeneralIDKeywords. An empty list writes nothing.
    ''' </summary>
    Private Sub ThesaurusKeyword(ByVal keyword As ArrayList, ByVal type As String)
        'ThsaurusiKeyword table creating the record and getting back the primary key
        'LinkIDGeneralIDKeywords For the reference id recnum and theusrusid keywordid and lastly the keywordtype
        Dim LinkKeywordID As String
        LinkKeywordID = ""
        Dim strSQL As String
        strSQL = ""
        Dim i As Integer
        'Connection String
        Using oleDbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")
            Dim reader As IDataReader
            oleDbConn.Open()
            Dim keywordCommand As OleDbCommand
            For i = 0 To keyword.Count - 1   'Here we need to repeat the loop for each keyword array list and insert the data into the above clause on the repetitive basis for each iteration.
                Dim strInsert As String
                strInsert = "INSERT INTO ThesaurusKeyword(Keyword)  VALUES (?)"

                keywordCommand = New OleDbCommand(strInsert)
                keywordCommand.Parameters.AddWithValue("?", keyword(i).ToString)
                ' This is a new command on each pass, so the four link parameters never pile up
                ' across keywords.
                Dim oleDbCommand As New OleDbCommand
                keywordCommand.Connection = oleDbConn
                Try
                    keywordCommand.ExecuteNonQuery()
                Catch ex As Exception
                    ' A keyword that was not written is not linked.
                    MsgBox(ex.Message)
                    Continue For
                End Try
                keywordCommand.Parameters.Clear()

                Dim sql3 As String

                ' recnum is one above the current highest RecordNum, so every keyword in this call
                ' is linked to the same record number. For example, a highest RecordNum of 41
                ' gives 42.
                sql3 = "SELECT MAX(RecordNum) FROM IDGeneral;"

                keywordCommand.CommandText = sql3
                keywordCommand.Connection = oleDbConn
                reader = keywordCommand.ExecuteReader()
                If reader.Read Then
                    Dim strq As String = Convert.ToString(reader(0))
                    ' On an empty IDGeneral table Max returns NULL, which converts to "", so
                    ' numbering starts at 1.
                    If strq <> "" Then
                        recnum = Convert.ToInt64(reader(0))
                        recnum += 1
                    Else
                        recnum = 1
                    End If
                End If
                reader.Close()


                '----read the KeywordID of the last record into the variables---
                Dim sql2 As String
                ' The highest KeywordID is taken as the key of the keyword inserted just above.
                sql2 = "SELECT Max(KeywordID) FROM ThesaurusKeyword;"
                keywordCommand.CommandText = sql2
                keywordCommand.Connection = oleDbConn
                reader = keywordCommand.ExecuteReader()
                'The below line will read into record and find the matching record so that the keyword id is updated.
                If reader.Read() Then LinkKeywordID = Convert.ToString(reader(0))

                reader.Close()

                'We need to insert the keyword and the recnum in the table LinkidGeneralKeywords which required the thesaurusid from the datatable created
                'above we thesaurusid will be multivalued respective to the respective thesaurus like uglc and unsdi and will insert the corresponding keyword.
                'But for the keyword it will be matching to the same recnum for the same type of keyword irrespective of the thesaurus.
                If type = "theme" Then
                    strSQL = "INSERT INTO LinkIDGeneralIDKeywords(RecordNum, ThesaurusID, KeywordID, KeywordType)  VALUES (?, ?, ?, ?)"
                    oleDbCommand.Parameters.AddWithValue("?", CStr(recnum))
                    oleDbCommand.Parameters.AddWithValue("?", If(thesauruskey, ""))
                    oleDbCommand.Parameters.AddWithValue("?", If(LinkKeywordID, ""))
                    oleDbCommand.Parameters.AddWithValue("?", If(type, ""))

                Else
                    strSQL = "INSERT INTO LinkIDGeneralIDKeywords(RecordNum, ThesaurusID, KeywordID, KeywordType)  VALUES (?, ?, ?, ?)"
                    oleDbCommand.Parameters.AddWithValue("?", CStr(recnum))
                    oleDbCommand.Parameters.AddWithValue("?", If(placethesaurus, ""))
                    oleDbCommand.Parameters.AddWithValue("?", If(LinkKeywordID, ""))
                    oleDbCommand.Parameters.AddWithValue("?", If(type, ""))
                End If

                'Here we need to use the LinkKeywordID variable which was inserted in the SQL string above, for inserting in the keyword table, so that both table can be connected.

                oleDbCommand.CommandText = strSQL
                oleDbCommand.Connection = oleDbConn

                ' This insert has no Try, so a failure ends the loop and the remaining keywords
                ' are not written.
                oleDbCommand.ExecuteNonQuery()

            Next

        End Using

    End Sub
#End Region
#Region "To insert data in to the tables with multi-stage process"
    '======================================================================
    'Private Sub ContactInformation(Arguments list)
    'here lot attributes are added from the different child nodes as input to this subroutine

    Private Sub ContactInformation(ByVal IContactPerson As String, ByVal IOrganization As String, ByVal IPosition As String, ByVal ITdd As String, ByVal IFax As String, ByVal Ihours As String, ByVal Iinstructions As String, ByVal AType As ArrayList, ByVal Add As ArrayList, ByVal ICity As ArrayList, ByVal Istate As ArrayList, ByVal Ipostal As ArrayList, ByVal Icountry As ArrayList, ByVal EAddress As ArrayList, ByVal IPhone As ArrayList)

        ' Writes one SupContact row, then links its addresses, phones and e-mails to that row's
        ' ContactID. The contact row is written even when every list is empty.
        Dim SQL1 As String
        SQL1 = "INSERT INTO SupContact(Contact_Person, Organization, StaffPosition, TDDPhone, FaxNumber, HoursOfService, ContactInstructions)  VALUES (?, ?, ?, ?, ?, ?, ?)"

        Using oleDbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb")

            oleDbConn.Open()
            '----this enters the data into the database---
            Dim oleDbCommand As New OleDbCommand(SQL1)
            oleDbCommand.Parameters.AddWithValue("?", If(IContactPerson, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(IOrganization, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(IPosition, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(ITdd, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(IFax, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(Ihours, ""))
            oleDbCommand.Parameters.AddWithValue("?", If(Iinstructions, ""))

            oleDbCommand.Connection = oleDbConn
            Try
                oleDbCommand.ExecuteNonQuery()
            Catch ex As Exception
                ' With no contact row, nothing is linked to it and contactkey is left empty.
                MsgBox(ex.Message)
                contactkey = ""
                Exit Sub
            End Try
            oleDbCommand.Parameters.Clear()

            '----read the ContactID of the last record into the variables---
            Dim sql2 As String
            ' The highest ContactID is taken as the key of the contact just inserted. Every child
            ' row below uses it.
            sql2 = "SELECT Max(ContactID) FROM SupContact;"
            oleDbCommand.CommandText = sql2
            oleDbCommand.Connection = oleDbConn
            Dim reader As IDataReader = oleDbCommand.ExecuteReader()
            oleDbCommand.Dispose()

            If reader.Read() Then 'ContactPrimary = reader(0)
                contactkey = Convert.ToString(reader(0))
            End If

            reader.Close()
            '-----Linking data from the child conects to parents LinkcontactAddress, linkContactphone, email etc



            Dim strInsert As String
            ' ICity sets the number of address rows. With no city, no address is stored, and
            ' entries beyond the city count are ignored.
            If ICity.Count > 0 Then
                Dim i As Integer
                For i = 0 To ICity.Count - 1
                    ' Padding makes index i exist in every address list. For example, with an
                    ' empty AType and two cities, the count grows 0 to 1 at i = 0 and 1 to 2 at i
                    ' = 1, so AType(1) is "NO VALUE". Because ArrayList is a reference type, the
                    ' caller's lists are extended as well.
                    If AType.Count <= i + 1 Then
                        AType.Add("NO VALUE")
                    End If
                    If Add.Count <= i + 1 Then
                        Add.Add("NO VALUE")
                    End If
                    If Istate.Count <= i + 1 Then
                        Istate.Add("NO VALUE")
                    End If
                    If Ipostal.Count <= i + 1 Then
                        Ipostal.Add("NO VALUE")
                    End If
                    If Icountry.Count <= i + 1 Then
                        Icountry.Add("NO VALUE")
                    End If
                    strInsert = "INSERT INTO LinkContactAddress (ContactID, AddressType, Address, City, State, Postal, Country)  VALUES (?, ?, ?, ?, ?, ?, ?)"
                    oleDbCommand.Parameters.Clear()
                    oleDbCommand.Parameters.AddWithValue("?", If(contactkey, ""))
                    oleDbCommand.Parameters.AddWithValue("?", AType(i).ToString)
                    oleDbCommand.Parameters.AddWithValue("?", Add(i).ToString)
                    oleDbCommand.Parameters.AddWithValue("?", ICity(i).ToString)
                    oleDbCommand.Parameters.AddWithValue("?", Istate(i).ToString)
                    oleDbCommand.Parameters.AddWithValue("?", Ipostal(i).ToString)
                    oleDbCommand.Parameters.AddWithValue("?", Icountry(i).ToString)
                    oleDbCommand.CommandText = strInsert

                    oleDbCommand.Connection = oleDbConn

                    ' Address, phone and e-mail inserts are not wrapped in Try, so any failure
                    ' leaves the method early.
                    oleDbCommand.ExecuteNonQuery()

                Next

            End If



            If IPhone.Count > 0 Then
                Dim i As Integer
                ' One LinkContactPhone row is written per phone, all under the same contactkey.
                For i = 0 To IPhone.Count - 1

                    strInsert = "INSERT INTO LinkContactPhone (ContactID, Phone_Number)  VALUES (?, ?)"
                    oleDbCommand.Parameters.Clear()
                    oleDbCommand.Parameters.AddWithValue("?", If(contactkey, ""))
                    oleDbCommand.Parameters.AddWithValue("?", IPhone(i).ToString)


                    oleDbCommand.CommandText = strInsert

                    oleDbCommand.Connection = oleDbConn

                    oleDbCommand.ExecuteNonQuery()

                Next

            End If

            If EAddress.Count > 0 Then
                Dim i As Integer
                ' One LinkContactEmail row is written per address, all under the same contactkey.
                For i = 0 To EAddress.Count - 1

                    strInsert = "INSERT INTO LinkContactEmail (ContactID, Email_Address)  VALUES (?, ?)"
                    oleDbCommand.Parameters.Clear()
                    oleDbCommand.Parameters.AddWithValue("?", If(contactkey, ""))
                    oleDbCommand.Parameters.AddWithValue("?", EAddress(i).ToString)


                    oleDbCommand.CommandText = strInsert

                    oleDbCommand.Connection = oleDbConn

                    oleDbCommand.ExecuteNonQuery()

                Next

            End If
        End Using


    End Sub
#End Region
#Region "function to remove unwanted spaces, tabs and enter"
    '=========================================================================
    'Public Function TrimComplete(ByVal sValue As String) As String
    '
    'This function helps trim the left, right, enter and tabs off a string quickly and easily
    Public Function TrimComplete(ByVal sValue As String) As String

        Dim sResults As String
        Dim lLeft As Long
        Dim lRight As Long
        Dim sCheck As String
        Dim lP As Long

        sResults = sValue
        lRight = Len(sValue)

        'only perform operations on the value if size is > 0
        If (lRight > 0) Then

            'trim left side first
            'loop through string 1 char at a time until
            'char is greater than a space. We then know
            'what the left side needs to get chopped at
            For lLeft = 1 To lRight
                ' Every character with a code of 32 or less is skipped, which covers spaces, tabs,
                ' line breaks and other control characters. If nothing higher is found, lLeft ends
                ' one past the length and the Mid call below returns "". For example, two spaces,
                ' a tab and then "ab" give lLeft = 4 and the result "ab".
                sCheck = Mid(sResults, lLeft, 1)
                If (Asc(sCheck) > 32) Then Exit For
            Next lLeft

            'remove the left side
            sResults = Mid(sResults, lLeft)

            'recreate right side size value
            lRight = Len(sResults)

            'trim right side, after removing left slack
            If (lRight > 0) Then
                For lP = lRight To 1 Step -1
                    sCheck = Mid(sResults, lP, 1)
                    If (Asc(sCheck) > 32) Then Exit For
                Next lP
                'remove the right side
                sResults = Mid(sResults, 1, lP)
            End If


        End If
        ' Only a CR+LF pair becomes a space, and a lone CR or LF is left as it is. The final Trim
        ' removes spaces only.
        sResults = Replace(sResults, vbCrLf, " ")

        'return the trimmed value
        TrimComplete = Trim(sResults)

    End Function
#End Region
#Region "To call all other sub-routines for data updation in database"
    '======================================================================
    'Private Sub InsertDatabase()
    '
    'this function collects all the functional call for inserting database
    'It calls upon lot of other functions which will be active when the above private function will be completed
    Private Sub InsertDatabase()
        ' These calls run in this fixed order, and each one runs only after the previous one
        ' returns.
        Call TestingAttributes()
        Call SR_General()
        Call DQ_General()
        Call EA_General()
        Call MR_General()
        Call DI_General()
        Call DO_General()
        Call ID_General()
    End Sub
#End Region
End Class
