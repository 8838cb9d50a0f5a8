' Reads the selected metadata XML file with one forward-only reader and, on reaching any of seven
' section elements, walks that element's subtree and sorts each text value into form-level
' collections. Plain values go into a keyed collection per section. Keywords, contacts with
' addresses, process steps, source descriptions and attributes are grouped and passed to helpers
' such as ContactInformation, DataQualProcess, DQSourceInfo and Attribute. Grouping follows
' document order: a group is written when the tag that opens the next one arrives, and the last
' group is written after the section's loop. After reading, the seven keyed collections go to
' InsertInfo, each under its own file name, and PrintHash runs.
Imports System.Xml
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' XMLFile is only read here and is never assigned. The whole body sits in one Try, and each
    ''' section loop has its own inner handler. The outer Catch therefore receives failures from
    ''' reading the XML itself, from the flush calls that follow each section's loop, from code
    ''' inside the inner Catch blocks, and from the InsertInfo and PrintHash calls at the end.
    ''' </summary>
    Private Sub ParseTheFile(ByRef XMLFile As String)
        ' Declared outside the Try so the outer Catch can close it. It stays Nothing when nothing
        ' is selected, and the Catch tests for that before closing.
        Dim xmltxtRead As XmlTextReader = Nothing
        Try
            Dim xmlRead As XmlReader
            Dim name As String
            Dim x As Integer
            Dim infokey As String
            Dim value As String
            Dim counter As Integer
            Dim place As ArrayList
            Dim placekey As String
            Dim theme As ArrayList
            Dim themekey As String
            ' Counts themekt tags in the current idinfo element, starting at 1. A value of 2 or
            ' more after the loop means at least one thesaurus name was linked.
            Dim prevkey As Integer
            ' Holds the counter value at the most recent keyword flush, so the next thesaurus tag
            ' can tell it is new. The theme branch and the place branch both write this one
            ' variable.
            Dim tkeyvalue As Integer
            Dim theme_prevkey As String
            ' Counts placekt tags for place keywords, in the same way prevkey counts themekt tags.
            Dim proccounter As Integer
            Dim content As String
            ' Contact lists for the pending process step. Each may gather several values, but only
            ' index 0 is ever written.
            Dim contactcorg As ArrayList
            Dim contactcpers As ArrayList
            Dim contactcadd As ArrayList
            Dim ctctype As ArrayList
            Dim contacthours As ArrayList
            Dim contactphone As ArrayList
            Dim contactinst As ArrayList
            Dim datacontentprevcounter As Integer
            Dim datacontentdate As ArrayList
            Dim datacontent As ArrayList
            ' Counts procdesc tags in a dataqual element. datacontentprevcounter keeps the value
            ' this counter had at the last process flush.
            Dim datacontentkey As Integer
            Dim conInformation As ArrayList
            Dim caldate As String
            Dim begdate As String
            Dim enddate As String
            Dim time As ArrayList
            ' Holds the first typesrc text of the section. The code only ever tests whether it is
            ' empty.
            Dim datecounter As String
            Dim datescrccount As Integer
            Dim datesrcprevcount As Integer
            Dim dataprod As ArrayList
            ' These fields describe the source currently being read. They are written through
            ' TimePeriod and DQSourceInfo at the next typesrc or after the loop, then emptied.
            Dim datasrccurr As String
            Dim datasrcscale As String
            Dim datasrctyp As String
            Dim datasrcci As String
            Dim datasrccon As String
            Dim datetypsrctrue As Boolean
            ' Passed to DataQualProcess. It is False at the start of each dataqual element and
            ' becomes True once a contact has been written there. It is never set back to False
            ' within the section.
            Dim prevdatacontent As Boolean
            Dim attrdef As String
            Dim attrlabl As String
            Dim attrdefs As String
            Dim attrgentype As String
            Dim attrmres As String
            ' Counts attrlabl tags in an eainfo element. attrprevkey keeps the value this counter
            ' had at the last Attribute call.
            Dim attrkey As Integer
            Dim attrprevkey As Integer
            Dim distcpers As String
            Dim distcorg As String
            Dim distcpos As String
            Dim distctdd As String
            Dim distcfax As String
            Dim disthours As String
            Dim distcinst As String
            ' Counts cntorg tags in a distinfo element. distprevkey keeps the value this counter
            ' had at the last contact flush.
            Dim distkey As Integer
            Dim distprevkey As Integer

            ' With no selection the reading is skipped. The InsertInfo and PrintHash calls after
            ' this If still run, writing whatever the collections already hold.
            If lstXMLFiles.SelectedIndex = -1 Then
                ''nothing is selected, so only clear the preview window
                Me.txtPreview.Text = ""
            Else
                'clear preview window
                Me.txtPreview.Text = ""

                ' The cursor returns to default at the end of this branch, or in the outer Catch
                ' when an exception ends the read, which closes the file there too.
                Me.Cursor = Cursors.WaitCursor

                'Create instance of the XmlTextReader class.
                xmltxtRead = New XmlTextReader(XMLFile)

                'Define whitespace handling
                xmltxtRead.WhitespaceHandling = WhitespaceHandling.None
                ' With no resolver, external resources such as DTDs and entities are not fetched
                ' while the file is read.
                xmltxtRead.XmlResolver = Nothing

                name = ""

                'Read the file
                While xmltxtRead.Read()
                    'See if Node type is an element or not
                    If xmltxtRead.NodeType = XmlNodeType.Element Then

                        'Checks field name to see if equal to xxxx and continue down loop
                        name = xmltxtRead.Name
                        ' Only these seven element names start a section. Any other element,
                        ' including the root, falls through, and the outer Read then steps into
                        ' its children, so a section is found at whatever depth it sits.
                        Select Case name
                            ' ReadSubtree returns a reader limited to this element and its
                            ' descendants. Reading it also moves xmltxtRead forward, so the outer
                            ' loop resumes after idinfo and never sees its descendants in the
                            ' outer Select.
                            Case "idinfo"
                                'creates a subtree of all elements and attributes associated with idinfo
                                xmlRead = xmltxtRead.ReadSubtree

                                ' Keyword state is reset for each idinfo element, so thesaurus
                                ' grouping does not carry over from an earlier one. The address
                                ' lists filled below are form fields and are not reset here.
                                content = ""
                                value = ""
                                prevkey = 1
                                proccounter = 1
                                tkeyvalue = 0
                                themekey = ""
                                theme_prevkey = ""
                                placekey = ""
                                ' counter numbers the renamed keys in the Catch below. It is
                                ' shared by every tag name within this idinfo element.
                                counter = 0

                                'Creates Nodes to store place and theme keywords
                                place = New ArrayList
                                ' theme and place collect the keywords of the thesaurus currently
                                ' open. Each is handed to ThesaurusKeyword and emptied when the
                                ' next thesaurus tag of its kind arrives, or when the loop ends.
                                theme = New ArrayList

                                ' Only Text nodes are handled, so a value held in a CDATA section
                                ' is not picked up. Element names are taken after ReadString
                                ' instead.
                                Do While xmlRead.Read
                                    'Reads Values that contain text
                                    If xmlRead.NodeType = XmlNodeType.Text Then
                                        ' If ReadString, a helper call or a collection Add throws,
                                        ' the value goes to the Catch below, which stores it in
                                        ' Information under a numbered key.
                                        Try
                                            ' On a text node, ReadString returns the text and
                                            ' moves the reader to the closing tag of the enclosing
                                            ' element. So xmlRead.Name below gives that element's
                                            ' name, for example themekey, rather than the empty
                                            ' name of a text node.
                                            value = xmlRead.ReadString()

                                            'Replace Single Quotes with Double Single Quotes
                                            If value.Contains("'") Then
                                                ' Each single quote is doubled, so it's becomes
                                                ' it''s. The doubled form is what every collection
                                                ' and helper below receives.
                                                content = Replace(value, "'", "''")
                                                value = content
                                            End If

                                            'Checks to see if subject is theme or place
                                            'inserts values into node theme or place
                                            Select Case xmlRead.Name
                                                ' themekt names the thesaurus for the keywords that
                                                ' follow it. The first one is linked at once and
                                                ' leaves prevkey at 2. Linkthesaurus runs before
                                                ' that group's keywords are collected, and
                                                ' ThesaurusKeyword runs after, so each thesaurus
                                                ' record is written ahead of its keywords.
                                                Case "themekt"
                                                    If theme_prevkey = "" Then
                                                        theme_prevkey = value
                                                        Linkthesaurus(theme_prevkey, "theme")
                                                        prevkey = 1
                                                    Else
                                                        ' Trace: after the first themekt, prevkey is 2 and
                                                        ' tkeyvalue is 0, so the second themekt flushes,
                                                        ' sets tkeyvalue to 2, and leaves prevkey at 3. The
                                                        ' third compares 2 with 3 and flushes again.
                                                        If tkeyvalue <> prevkey And prevkey <> 1 Then
                                                            ' The keywords gathered so far belong to the
                                                            ' thesaurus linked earlier. They are written and
                                                            ' cleared before the new thesaurus name is linked.
                                                            ThesaurusKeyword(theme, "theme")
                                                            theme.Clear()

                                                            theme_prevkey = value
                                                            Linkthesaurus(theme_prevkey, "theme")
                                                            tkeyvalue = prevkey
                                                        End If
                                                    End If
                                                    ' prevkey grows with every themekt, whether or not a
                                                    ' flush happened, which keeps it ahead of the value
                                                    ' last stored in tkeyvalue.
                                                    prevkey = prevkey + 1
                                                Case "themekey"
                                                    ' Keywords are only collected here. They reach
                                                    ' ThesaurusKeyword when the next themekt arrives or
                                                    ' after the loop.
                                                    theme.Add(value)
                                                Case "placekt"
                                                    ' placekt follows the themekt scheme with
                                                    ' proccounter as its counter. The first one is
                                                    ' linked at once and also resets tkeyvalue to 0.
                                                    ' Each later one flushes the place keywords of the
                                                    ' previous thesaurus before linking its own.
                                                    If placekey = "" Then
                                                        placekey = value
                                                        Linkthesaurus(placekey, "place")
                                                        proccounter = 1
                                                        tkeyvalue = 0
                                                    Else
                                                        ' Trace: proccounter is 2 after the first placekt
                                                        ' and tkeyvalue is 0, so the second placekt flushes,
                                                        ' stores 2 in tkeyvalue, and moves proccounter to 3.
                                                        If tkeyvalue <> proccounter And proccounter <> 1 Then
                                                            ThesaurusKeyword(place, "place")

                                                            place.Clear()
                                                            placekey = value
                                                            Linkthesaurus(placekey, "place")
                                                            tkeyvalue = proccounter
                                                        End If
                                                    End If
                                                    proccounter = proccounter + 1
                                                Case "placekey"
                                                    place.Add(value)
                                                Case "addrtype"
                                                    ' Address parts go into separate form-level lists in
                                                    ' document order. They line up by position only when
                                                    ' every address carries every part, and this method
                                                    ' never clears them.
                                                    AddressType.Add(value)
                                                Case "address"
                                                    Address.Add(value)
                                                Case "city"
                                                    City.Add(value)
                                                Case "state"
                                                    State.Add(value)
                                                Case "postal"
                                                    Postal.Add(value)
                                                Case "country"
                                                    Country.Add(value)
                                                Case "cntemail"
                                                    Email.Add(value)
                                                Case "cntvoice"
                                                    PhoneNumber.Add(value)
                                                Case Else
                                                    ' Any other tag is stored in Information under its
                                                    ' element name. When Add rejects a repeated name,
                                                    ' the Catch below stores the value under a numbered
                                                    ' key.
                                                    Information.Add(xmlRead.Name, value)
                                            End Select
                                        Catch ex As Exception
                                            'Multiple idinfo/keywords/theme tags were encountered
                                            infokey = xmlRead.Name & counter
                                            ' The key is the element name followed by counter, so
                                            ' a repeated title is stored as title0, and the next
                                            ' repeat of any name gets 1. If this Add also fails,
                                            ' the exception leaves the inner handler and ends the
                                            ' parse in the outer Catch.
                                            Information.Add(infokey, value)
                                            counter = counter + 1
                                        End Try
                                    End If
                                Loop
                                ' Flushes the keywords of the last thesaurus, which no later
                                ' themekt closed. This call sits outside the inner Try, so a
                                ' failure here reaches the outer Catch.
                                If prevkey >= 2 Then
                                    ThesaurusKeyword(theme, "theme")
                                    theme.Clear()
                                    theme_prevkey = ""
                                Else
                                    ' Keywords seen without any themekt first get a thesaurus
                                    ' record named None. This keeps the same link-then-keywords
                                    ' order used above.
                                    If theme.Count > 0 Then
                                        'create a no provided record to pick up values that are not linked to a thesaurus
                                        Linkthesaurus("None", "theme")
                                        ThesaurusKeyword(theme, "theme")
                                    End If
                                End If

                                ' The same end-of-section flush for place keywords, decided by
                                ' proccounter.
                                If proccounter >= 2 Then
                                    ThesaurusKeyword(place, "place")
                                    place.Clear()
                                    placekey = ""
                                Else
                                    If place.Count > 0 Then
                                        'create a no provided record to pick up values that are not linked to a thesaurus
                                        Linkthesaurus("None", "place")
                                        ThesaurusKeyword(place, "place")
                                    End If
                                End If

                            ' Data quality state is reset for each dataqual element. The address
                            ' lists dataaddresstype through dataphone are form fields and are not
                            ' reset here, so values left in them earlier still count in the
                            ' datacity tests below.
                            Case "dataqual"
                                xmlRead = xmltxtRead.ReadSubtree
                                value = ""
                                ' x numbers the extra copy of each value that is added to Dataqual
                                ' after the Select. It starts at 1.
                                x = 1
                                contactcorg = New ArrayList
                                contactcpers = New ArrayList
                                ctctype = New ArrayList
                                contactcadd = New ArrayList
                                contacthours = New ArrayList
                                contactphone = New ArrayList
                                contactinst = New ArrayList
                                content = ""
                                datetypsrctrue = False
                                datacontentkey = 0
                                datacontentprevcounter = 0
                                datacontent = New ArrayList
                                datacontentdate = New ArrayList
                                time = New ArrayList
                                dataprod = New ArrayList
                                conInformation = New ArrayList
                                datecounter = ""
                                datescrccount = 0
                                datesrcprevcount = 0
                                caldate = ""
                                begdate = ""
                                enddate = ""
                                datasrccon = ""
                                datasrccurr = ""
                                datasrcscale = ""
                                datasrctyp = ""
                                datasrcci = ""
                                prevdatacontent = False

                                Do While xmlRead.Read
                                    If xmlRead.NodeType = XmlNodeType.Text Then
                                        Try
                                            'Replace Single Quotes with Double Single Quotes
                                            value = xmlRead.ReadString()
                                            If value.Contains("'") Then
                                                content = Replace(value, "'", "''")
                                                value = content
                                            End If

                                            ' A process step's srcused, procdate, proctime,
                                            ' srcprod and contact fields collect into lists until
                                            ' the next procdesc writes that step. Source fields
                                            ' are grouped the same way by typesrc.
                                            Select Case xmlRead.Name
                                                ' procdesc closes the pending process step and opens
                                                ' a new one. The first procdesc only stores its text
                                                ' and leaves datacontentkey at 2.
                                                Case "procdesc"
                                                    If datacontent.Count = 0 Then
                                                        datacontent.Add(value)
                                                        datacontentkey = 1
                                                    Else
                                                        ' Trace: the second procdesc compares
                                                        ' datacontentprevcounter 0 with key 2 and writes the
                                                        ' pending step. It then stores its own text and sets
                                                        ' the previous counter to 2 before the key becomes
                                                        ' 3, so every later procdesc passes this test again.
                                                        If datacontentprevcounter <> datacontentkey And datacontentkey <> 1 Then

                                                            ' The number of city values gathered since the last
                                                            ' flush decides how the pending step is written.
                                                            ' With none, only the process is written. With one,
                                                            ' the contact is written first, then the process.
                                                            ' With two, both are written and the first entries
                                                            ' are dropped. Three or more match no branch, so the
                                                            ' text is appended without writing.
                                                            If datacity.Count = 0 Then
                                                                'city is used to indicate one contact
                                                                '2 or more cities with process information necessitates a break
                                                                'in contact information
                                                                If datacontent.Count > 0 Or datacontentdate.Count > 0 Or dataprod.Count > 0 Or time.Count > 0 Or conInformation.Count > 0 Then
                                                                    ' Padding with NO VALUE keeps the index 0 reads
                                                                    ' below valid. A list holding several entries still
                                                                    ' contributes only its first.
                                                                    If datacontent.Count < 1 Then
                                                                        datacontent.Add("NO VALUE")
                                                                    End If

                                                                    If datacontentdate.Count < 1 Then
                                                                        datacontentdate.Add("NO VALUE")
                                                                    End If

                                                                    If dataprod.Count < 1 Then
                                                                        dataprod.Add("NO VALUE")
                                                                    End If

                                                                    If time.Count < 1 Then
                                                                        time.Add("NO VALUE")
                                                                    End If
                                                                    If conInformation.Count < 1 Then
                                                                        conInformation.Add("NO VALUE")
                                                                    End If

                                                                    ' prevdatacontent is False here unless an earlier
                                                                    ' step in this section already wrote a contact.
                                                                    Me.DataQualProcess(datacontent(0).ToString, datacontentdate(0).ToString, dataprod(0).ToString, time(0).ToString, conInformation(0).ToString, prevdatacontent)

                                                                    ' Contact and address lists are cleared even though
                                                                    ' no contact was written, so contact fields gathered
                                                                    ' without a city are dropped with this step.
                                                                    dataaddresstype.Clear()
                                                                    dataaddress.Clear()
                                                                    datacity.Clear()
                                                                    datastate.Clear()
                                                                    datapostal.Clear()
                                                                    datacountry.Clear()
                                                                    dataemail.Clear()
                                                                    dataphone.Clear()

                                                                    'clear arrays
                                                                    contactcpers.Clear()
                                                                    datacontent.Clear()
                                                                    datacontentdate.Clear()
                                                                    dataprod.Clear()
                                                                    conInformation.Clear()
                                                                    time.Clear()

                                                                    contactcorg.Clear()
                                                                    contactcadd.Clear()
                                                                    ctctype.Clear()
                                                                    contacthours.Clear()
                                                                    contactphone.Clear()
                                                                    contactinst.Clear()
                                                                End If

                                                            End If
                                                            'city information is used to group multiple data processes together
                                                            'two instances of city indicate need to create any pending data process records
                                                            If datacity.Count = 1 Then

                                                                ' Pads each contact field so the index 0 reads in
                                                                ' the call below are valid. Only the first entry of
                                                                ' each list is passed.
                                                                If contactcpers.Count < 1 Then
                                                                    contactcpers.Add("NO VALUE")
                                                                End If

                                                                If contactcorg.Count < 1 Then
                                                                    contactcorg.Add("NO VALUE")
                                                                End If

                                                                If contactcadd.Count < 1 Then
                                                                    contactcadd.Add("NO VALUE")
                                                                End If
                                                                If ctctype.Count < 1 Then
                                                                    ctctype.Add("NO VALUE")
                                                                End If

                                                                If contacthours.Count < 1 Then
                                                                    contacthours.Add("NO VALUE")
                                                                End If

                                                                If contactphone.Count < 1 Then
                                                                    contactphone.Add("NO VALUE")
                                                                End If

                                                                If contactinst.Count < 1 Then
                                                                    contactinst.Add("NO VALUE")
                                                                End If

                                                                ' The contact is written before its process step,
                                                                ' and the address lists are passed whole. The fifth
                                                                ' and sixth arguments carry the cntfax and hours
                                                                ' text, kept in contacthours and contactphone. The
                                                                ' distinfo calls pass those values in the same
                                                                ' positions.
                                                                ContactInformation(contactcpers(0).ToString, contactcorg(0).ToString, contactcadd(0).ToString, ctctype(0).ToString, contacthours(0).ToString, contactphone(0).ToString, contactinst(0).ToString, dataaddresstype, dataaddress, datacity, datastate, datapostal, datacountry, dataemail, dataphone)
                                                                ' From here on, every DataQualProcess call in this
                                                                ' section receives True.
                                                                prevdatacontent = True

                                                                ' On this path datacontent already holds the pending
                                                                ' procdesc, so this test passes and the process is
                                                                ' written after its contact.
                                                                If datacontent.Count > 0 Or datacontentdate.Count > 0 Or dataprod.Count > 0 Or time.Count > 0 Or conInformation.Count > 0 Then
                                                                    If datacontent.Count < 1 Then
                                                                        datacontent.Add("NO VALUE")
                                                                    End If

                                                                    If datacontentdate.Count < 1 Then
                                                                        datacontentdate.Add("NO VALUE")
                                                                    End If

                                                                    If dataprod.Count < 1 Then
                                                                        dataprod.Add("NO VALUE")
                                                                    End If

                                                                    If time.Count < 1 Then
                                                                        time.Add("NO VALUE")
                                                                    End If
                                                                    If conInformation.Count < 1 Then
                                                                        conInformation.Add("NO VALUE")
                                                                    End If

                                                                    Me.DataQualProcess(datacontent(0).ToString, datacontentdate(0).ToString, dataprod(0).ToString, time(0).ToString, conInformation(0).ToString, prevdatacontent)

                                                                End If

                                                                ' Everything is cleared, so datacity is back to 0
                                                                ' before the new procdesc text is stored.
                                                                dataaddresstype.Clear()
                                                                dataaddress.Clear()
                                                                datacity.Clear()
                                                                datastate.Clear()
                                                                datapostal.Clear()
                                                                datacountry.Clear()
                                                                dataemail.Clear()
                                                                dataphone.Clear()

                                                                'clear arrays
                                                                contactcpers.Clear()
                                                                datacontent.Clear()
                                                                datacontentdate.Clear()
                                                                dataprod.Clear()
                                                                conInformation.Clear()
                                                                time.Clear()

                                                                contactcorg.Clear()
                                                                contactcadd.Clear()
                                                                ctctype.Clear()
                                                                contacthours.Clear()
                                                                contactphone.Clear()
                                                                contactinst.Clear()
                                                            End If

                                                            ' With two city values, the contact is written with
                                                            ' both addresses in the lists. The first entry of
                                                            ' each list is then removed, so what remains is
                                                            ' carried into the next step.
                                                            If datacity.Count = 2 Then

                                                                If contactcpers.Count < 1 Then
                                                                    contactcpers.Add("NO VALUE")
                                                                End If

                                                                If contactcorg.Count < 1 Then
                                                                    contactcorg.Add("NO VALUE")
                                                                End If

                                                                If contactcadd.Count < 1 Then
                                                                    contactcadd.Add("NO VALUE")
                                                                End If
                                                                If ctctype.Count < 1 Then
                                                                    ctctype.Add("NO VALUE")
                                                                End If

                                                                If contacthours.Count < 1 Then
                                                                    contacthours.Add("NO VALUE")
                                                                End If

                                                                If contactphone.Count < 1 Then
                                                                    contactphone.Add("NO VALUE")
                                                                End If

                                                                If contactinst.Count < 1 Then
                                                                    contactinst.Add("NO VALUE")
                                                                End If

                                                                ContactInformation(contactcpers(0).ToString, contactcorg(0).ToString, contactcadd(0).ToString, ctctype(0).ToString, contacthours(0).ToString, contactphone(0).ToString, contactinst(0).ToString, dataaddresstype, dataaddress, datacity, datastate, datapostal, datacountry, dataemail, dataphone)
                                                                prevdatacontent = True

                                                                If datacontent.Count > 0 Or datacontentdate.Count > 0 Or dataprod.Count > 0 Or time.Count > 0 Or conInformation.Count > 0 Then
                                                                    If datacontent.Count < 1 Then
                                                                        datacontent.Add("NO VALUE")
                                                                    End If

                                                                    If datacontentdate.Count < 1 Then
                                                                        datacontentdate.Add("NO VALUE")
                                                                    End If

                                                                    If dataprod.Count < 1 Then
                                                                        dataprod.Add("NO VALUE")
                                                                    End If

                                                                    If time.Count < 1 Then
                                                                        time.Add("NO VALUE")
                                                                    End If
                                                                    If conInformation.Count < 1 Then
                                                                        conInformation.Add("NO VALUE")
                                                                    End If

                                                                    Me.DataQualProcess(datacontent(0).ToString, datacontentdate(0).ToString, dataprod(0).ToString, time(0).ToString, conInformation(0).ToString, prevdatacontent)
                                                                    ' Removing index 0 drops the entry just written,
                                                                    ' leaving the next one at index 0 for the later
                                                                    ' step.
                                                                    dataaddresstype.RemoveAt(0)
                                                                    dataaddress.RemoveAt(0)
                                                                    datacity.RemoveAt(0)
                                                                    datastate.RemoveAt(0)
                                                                    datapostal.RemoveAt(0)
                                                                    datacountry.RemoveAt(0)
                                                                    ' A contact may have no e-mail or phone, and only
                                                                    ' these two lists are not padded.
                                                                    If dataemail.Count > 0 Then dataemail.RemoveAt(0)
                                                                    If dataphone.Count > 0 Then dataphone.RemoveAt(0)

                                                                    'clear arrays

                                                                    contactcpers.RemoveAt(0)
                                                                    datacontent.RemoveAt(0)
                                                                    datacontentdate.RemoveAt(0)
                                                                    dataprod.RemoveAt(0)
                                                                    conInformation.RemoveAt(0)
                                                                    time.RemoveAt(0)

                                                                    contactcorg.RemoveAt(0)
                                                                    contactcadd.RemoveAt(0)
                                                                    ctctype.RemoveAt(0)
                                                                    contacthours.RemoveAt(0)
                                                                    contactphone.RemoveAt(0)
                                                                    contactinst.RemoveAt(0)
                                                                End If
                                                            End If
                                                            ' The new procdesc text becomes index 0 of the next
                                                            ' step, and the fields that follow it in the file
                                                            ' attach to that step.
                                                            datacontent.Add(value)
                                                            datacontentprevcounter = datacontentkey
                                                        End If
                                                    End If
                                                    datacontentkey = datacontentkey + 1
                                                ' Trace: the first typesrc records datecounter and
                                                ' leaves datescrccount at 2 after both increments.
                                                ' The second compares datesrcprevcount 0 with 2,
                                                ' writes the pending source, and leaves the counters
                                                ' at 2 and 3, so each later typesrc flushes again.
                                                Case "typesrc"
                                                    If datecounter = "" Then
                                                        datecounter = value
                                                        datescrccount = datescrccount + 1
                                                    Else

                                                        If datesrcprevcount <> datescrccount And datescrccount <> 1 Then
                                                            ' Dataqual goes to InsertInfo at each source change
                                                            ' as well as once at the end of the parse, so
                                                            ' InsertInfo can see it several times per file.
                                                            InsertInfo("dataqual.txt", Dataqual)

                                                            ' A calendar date sends the time fields to
                                                            ' TimePeriod first and passes True to DQSourceInfo.
                                                            ' begdate and enddate reach TimePeriod only together
                                                            ' with a caldate. A source with only a date range
                                                            ' takes the other branch, and its dates are not
                                                            ' written.
                                                            If caldate <> "" Then
                                                                TimePeriod(caldate, begdate, enddate, datasrccurr)
                                                                datetypsrctrue = True
                                                                DQSourceInfo(datasrcscale, datasrctyp, datasrcci, datasrccon, datetypsrctrue)

                                                            Else
                                                                datetypsrctrue = False

                                                                ' Without a calendar date, the source is written
                                                                ' only if at least one of its four text fields is
                                                                ' non-empty.
                                                                If datasrcscale <> "" Or datasrctyp <> "" Or datasrcci <> "" Or datasrccon <> "" Then
                                                                    DQSourceInfo(datasrcscale, datasrctyp, datasrcci, datasrccon, datetypsrctrue)
                                                                End If

                                                            End If

                                                            ' All source fields are emptied so the next source
                                                            ' starts clean. datecounter keeps the new text, and
                                                            ' only its staying non-empty matters.
                                                            datecounter = value
                                                            datesrcprevcount = datescrccount
                                                            caldate = ""


                                                            begdate = ""

                                                            enddate = ""

                                                            datasrccurr = ""
                                                            datasrcscale = ""
                                                            datasrctyp = ""
                                                            datasrcci = ""
                                                            datasrccon = ""

                                                        End If
                                                    End If
                                                    ' Taken after any flush above, so it goes with the
                                                    ' source this typesrc starts.
                                                    datasrctyp = value
                                                    datescrccount = datescrccount + 1
                                                Case "cntper"
                                                    ' Contact fields are lists so several values can
                                                    ' wait for the flush, but only index 0 of each is
                                                    ' written.
                                                    contactcpers.Add(value)
                                                Case "cntorg"
                                                    contactcorg.Add(value)
                                                Case "cntpos"
                                                    ' cntpos text is kept in contactcadd and passed
                                                    ' third, the position slot in the distinfo call.
                                                    contactcadd.Add(value)
                                                Case "cnttdd"
                                                    ctctype.Add(value)
                                                Case "cntfax"
                                                    ' cntfax is kept in contacthours and hours in
                                                    ' contactphone. They reach the fifth and sixth
                                                    ' ContactInformation arguments.
                                                    contacthours.Add(value)
                                                Case "hours"
                                                    contactphone.Add(value)
                                                Case "cntinst"
                                                    contactinst.Add(value)
                                                Case "addrtype"
                                                    ' Address parts go into form-level lists read by the
                                                    ' flush logic above. The count of city values among
                                                    ' them is what triggers contact writing.
                                                    dataaddresstype.Add(value)
                                                Case "address"
                                                    dataaddress.Add(value)
                                                Case "city"
                                                    datacity.Add(value)
                                                Case "state"
                                                    datastate.Add(value)
                                                Case "postal"
                                                    datapostal.Add(value)
                                                Case "country"
                                                    datacountry.Add(value)
                                                Case "cntemail"
                                                    dataemail.Add(value)
                                                Case "cntvoice"
                                                    dataphone.Add(value)
                                                Case "caldate"
                                                    ' Each source field holds one value, so a repeated
                                                    ' tag before the next flush keeps the last one.
                                                    caldate = value
                                                Case "begdate"
                                                    begdate = value
                                                Case "enddate"
                                                    enddate = value
                                                Case "srccurr"
                                                    datasrccurr = value
                                                Case "srcscale"
                                                    datasrcscale = value
                                                Case "srccitea"
                                                    datasrcci = value
                                                Case "srccontr"
                                                    datasrccon = value
                                                Case "contorg"
                                                    ' contorg is added to the same list as cntorg, so
                                                    ' whichever comes first in a step is the one
                                                    ' written.
                                                    contactcorg.Add(value)
                                                Case "srcused"
                                                    ' These process fields for the pending step become
                                                    ' the second to fifth DataQualProcess arguments.
                                                    datacontentdate.Add(value)
                                                Case "procdate"
                                                    dataprod.Add(value)
                                                Case "proctime"
                                                    time.Add(value)
                                                Case "srcprod"
                                                    conInformation.Add(value)
                                                Case Else
                                                    ' Unmatched tags are stored under their name. If Add
                                                    ' rejects the name, the Catch skips the numbered
                                                    ' copy below and x stays unchanged.
                                                    Dataqual.Add(xmlRead.Name, value)
                                            End Select
                                            ' Each value that gets this far is also stored under
                                            ' its name plus x. For example, a first procdesc,
                                            ' srcused and procdate become procdesc1, srcused2 and
                                            ' procdate3, which keeps repeated tags apart.
                                            infokey = xmlRead.Name & x
                                            Dataqual.Add(infokey, value)
                                            x = x + 1
                                        Catch ex As Exception
                                            ' Failures are only written to debug output, and the
                                            ' rest of this value's handling is skipped.
                                            Debug.Write(ex.ToString)
                                        End Try
                                    End If
                                Loop

                                ' After the loop, a pending contact with exactly one city is
                                ' written. With none, or two or more, no contact is written here,
                                ' and the address lists are not cleared afterwards.
                                If datacity.Count = 1 Then

                                    If contactcpers.Count < 1 Then
                                        contactcpers.Add("NO VALUE")
                                    End If

                                    If contactcorg.Count < 1 Then
                                        contactcorg.Add("NO VALUE")
                                    End If

                                    If contactcadd.Count < 1 Then
                                        contactcadd.Add("NO VALUE")
                                    End If
                                    If ctctype.Count < 1 Then
                                        ctctype.Add("NO VALUE")
                                    End If

                                    If contacthours.Count < 1 Then
                                        contacthours.Add("NO VALUE")
                                    End If

                                    If contactphone.Count < 1 Then
                                        contactphone.Add("NO VALUE")
                                    End If

                                    If contactinst.Count < 1 Then
                                        contactinst.Add("NO VALUE")
                                    End If

                                    ContactInformation(contactcpers(0).ToString, contactcorg(0).ToString, contactcadd(0).ToString, ctctype(0).ToString, contacthours(0).ToString, contactphone(0).ToString, contactinst(0).ToString, dataaddresstype, dataaddress, datacity, datastate, datapostal, datacountry, dataemail, dataphone)
                                    prevdatacontent = True
                                End If

                                ' The last process step, which no later procdesc closed, is padded
                                ' and written.
                                If datacontent.Count > 0 Or datacontentdate.Count > 0 Or dataprod.Count > 0 Or time.Count > 0 Or conInformation.Count > 0 Then
                                    If datacontent.Count < 1 Then
                                        datacontent.Add("NO VALUE")
                                    End If

                                    If datacontentdate.Count < 1 Then
                                        datacontentdate.Add("NO VALUE")
                                    End If

                                    If dataprod.Count < 1 Then
                                        dataprod.Add("NO VALUE")
                                    End If

                                    If time.Count < 1 Then
                                        time.Add("NO VALUE")
                                    End If
                                    If conInformation.Count < 1 Then
                                        conInformation.Add("NO VALUE")
                                    End If

                                    Me.DataQualProcess(datacontent(0).ToString, datacontentdate(0).ToString, dataprod(0).ToString, time(0).ToString, conInformation(0).ToString, prevdatacontent)

                                End If


                                ' The last source, which no later typesrc closed, is written the
                                ' same way as in the mid-section flush.
                                If Not caldate = "" Then
                                    TimePeriod(caldate, begdate, enddate, datasrccurr)
                                    datetypsrctrue = True
                                    DQSourceInfo(datasrcscale, datasrctyp, datasrcci, datasrccon, datetypsrctrue)

                                Else
                                    datetypsrctrue = False
                                    If datasrcscale <> "" Or datasrctyp <> "" Or datasrcci <> "" Or datasrccon <> "" Then
                                        DQSourceInfo(datasrcscale, datasrctyp, datasrcci, datasrccon, datetypsrctrue)
                                    End If

                                End If


                            ' spdoinfo has no grouping: each text value, with its quotes doubled,
                            ' is stored in the spdoinfo collection under its element name.
                            Case "spdoinfo"

                                xmlRead = xmltxtRead.ReadSubtree

                                ' Each Case is its own block, so these names can be declared again
                                ' in the later Cases.
                                Dim contentstr As String
                                Dim key As Integer
                                Dim contentout As String

                                contentstr = ""
                                key = 1

                                contentout = ""

                                Do While xmlRead.Read
                                    If xmlRead.NodeType = XmlNodeType.Text Then

                                        Try

                                            contentstr = xmlRead.ReadString


                                            If contentstr.Contains("'") Then
                                                contentout = Replace(contentstr, "'", "''")
                                                contentstr = contentout
                                            End If

                                            ' When Add rejects a repeated name, the Catch stores
                                            ' the value under the name plus key.
                                            spdoinfo.Add(xmlRead.Name, contentstr)

                                        Catch ex As Exception
                                            Dim prekey As String
                                            ' key starts at 1 and is shared by all names in this
                                            ' section, so two different repeated names get
                                            ' suffixes 1 and 2.
                                            prekey = xmlRead.Name & key
                                            spdoinfo.Add(prekey, contentstr)
                                            key = key + 1

                                        End Try
                                    End If
                                Loop

                            ' spref is handled the same way as spdoinfo, into its own collection.
                            Case "spref"

                                xmlRead = xmltxtRead.ReadSubtree

                                Dim contentstr As String
                                Dim key As Integer
                                Dim contentout As String

                                contentstr = ""
                                key = 1

                                contentout = ""

                                Do While xmlRead.Read
                                    If xmlRead.NodeType = XmlNodeType.Text Then

                                        Try

                                            contentstr = xmlRead.ReadString


                                            If contentstr.Contains("'") Then
                                                contentout = Replace(contentstr, "'", "''")
                                                contentstr = contentout
                                            End If

                                            spref.Add(xmlRead.Name, contentstr)

                                        Catch ex As Exception
                                            Dim prekey As String
                                            prekey = xmlRead.Name & key
                                            spref.Add(prekey, contentstr)
                                            key = key + 1

                                        End Try
                                    End If
                                Loop

                            ' eainfo groups attribute fields by attrlabl and sends each finished
                            ' attribute to Attribute. Domain and entity fields go into flat
                            ' form-level lists with nothing linking them to their attribute.
                            Case "eainfo"

                                xmlRead = xmltxtRead.ReadSubtree

                                Dim contentstr As String
                                Dim key As Integer
                                Dim contentout As String

                                contentstr = ""
                                key = 1

                                contentout = ""
                                attrlabl = ""
                                attrdef = ""
                                attrdefs = ""
                                attrgentype = ""
                                attrmres = ""
                                attrkey = 0
                                ' Attribute state is reset for each eainfo element. The domain and
                                ' entity lists filled below are form fields and are not reset.
                                attrprevkey = 0


                                Do While xmlRead.Read
                                    If xmlRead.NodeType = XmlNodeType.Text Then

                                        Try

                                            contentstr = xmlRead.ReadString


                                            If contentstr.Contains("'") Then
                                                contentout = Replace(contentstr, "'", "''")
                                                contentstr = contentout
                                            End If

                                            Select Case xmlRead.Name
                                                Case "attrlabl"
                                                    If attrlabl = "" Then
                                                        attrlabl = contentstr
                                                        attrkey = 1
                                                    Else
                                                        ' In a fresh section the first attrlabl leaves
                                                        ' attrkey at 2. Each later one differs from
                                                        ' attrprevkey and writes the previous attribute
                                                        ' before taking the new label. attrdef, attrdefs,
                                                        ' attrgentype and attrmres are emptied with it, so
                                                        ' an attribute lacking one of them is written
                                                        ' without it.
                                                        If attrprevkey <> attrkey And attrkey <> 1 Then
                                                            Attribute(attrlabl, attrdef, attrdefs, attrgentype, attrmres)
                                                            attrlabl = contentstr
                                                            attrdef = ""
                                                            attrdefs = ""
                                                            attrgentype = ""
                                                            attrmres = ""
                                                            attrprevkey = attrkey
                                                        End If
                                                    End If

                                                    attrkey = attrkey + 1
                                                ' Each of these holds one value, so a repeat within
                                                ' the same attribute keeps the last.
                                                Case "attrdef"
                                                    attrdef = contentstr
                                                Case "attrdefs"
                                                    attrdefs = contentstr
                                                Case "attrtype"
                                                    attrgentype = contentstr
                                                ' attwidth text is kept in attrmres and passed as
                                                ' the fifth Attribute argument. An attrmres tag goes
                                                ' to the measurement list instead.
                                                Case "attwidth"
                                                    attrmres = contentstr
                                                ' Domain values, definitions and sources are
                                                ' appended in document order, with no record of
                                                ' which attribute each belongs to.
                                                Case "edomv"
                                                    domainvalue.Add(contentstr)
                                                Case "edomvd"
                                                    domaindef.Add(contentstr)
                                                Case "edomvds"
                                                    domainsource.Add(contentstr)
                                                Case "rdommin"
                                                    minrange.Add(contentstr)
                                                Case "rdommax"
                                                    maxrange.Add(contentstr)
                                                Case "attrunit"
                                                    units.Add(contentstr)
                                                Case "attrmres"
                                                    measurement.Add(contentstr)
                                                Case "udom"
                                                    unrepdomain.Add(contentstr)
                                                Case "enttypl"
                                                    etylabel.Add(contentstr)
                                                Case "enttypd"
                                                    etydef.Add(contentstr)
                                                Case "enttypds"
                                                    etysource.Add(contentstr)

                                                Case Else
                                                    eainfo.Add(xmlRead.Name, contentstr)
                                            End Select


                                        Catch ex As Exception
                                            Dim prekey As String
                                            prekey = xmlRead.Name & key
                                            eainfo.Add(prekey, contentstr)
                                            key = key + 1

                                        End Try
                                    End If
                                Loop
                                ' Writes the last attribute, which no later attrlabl closed. It
                                ' runs even when the section had no attrlabl, passing empty
                                ' strings, and it sits outside the inner Try.
                                Attribute(attrlabl, attrdef, attrdefs, attrgentype, attrmres)

                            ' distinfo splits contacts at each cntorg, writes each one through
                            ' ContactInformation, and records contactkey after every write.
                            Case "distinfo"
                                xmlRead = xmltxtRead.ReadSubtree

                                Dim contentstr As String
                                Dim key As Integer
                                Dim contentout As String

                                contentstr = ""
                                key = 1

                                contentout = ""
                                distcorg = ""
                                distcpers = ""
                                distcpos = ""
                                distctdd = ""
                                distcfax = ""
                                disthours = ""
                                distcinst = ""
                                distkey = 0
                                ' Contact fields start empty for each distinfo element. The dist
                                ' address lists are form fields and are not reset here.
                                distprevkey = 0

                                Do While xmlRead.Read
                                    If xmlRead.NodeType = XmlNodeType.Text Then

                                        Try

                                            contentstr = xmlRead.ReadString


                                            If contentstr.Contains("'") Then
                                                contentout = Replace(contentstr, "'", "''")
                                                contentstr = contentout
                                            End If

                                            Select Case xmlRead.Name
                                                ' Trace: the first cntorg leaves distkey at 2. The
                                                ' second compares distprevkey 0 with 2, writes the
                                                ' pending contact, and sets distprevkey to 2 before
                                                ' distkey becomes 3. Contacts split only here, so
                                                ' one without cntorg merges into the contact before
                                                ' it.
                                                Case "cntorg"
                                                    If distcorg = "" Then
                                                        distcorg = contentstr
                                                        distkey = distkey + 1
                                                    Else
                                                        If distprevkey <> distkey And distkey <> 1 Then
                                                            ' Writes the previous contact with its addresses,
                                                            ' then empties the address lists and the single
                                                            ' fields so the new organisation starts clean.
                                                            ContactInformation(distcpers, distcorg, distcpos, distctdd, disthours, distcfax, distcinst, distaddresstype, distaddress, distcity, diststate, distpostal, distcountry, distemail, distphone)
                                                            distaddresstype.Clear()
                                                            distaddress.Clear()
                                                            distcity.Clear()
                                                            diststate.Clear()
                                                            distpostal.Clear()
                                                            distcountry.Clear()
                                                            distemail.Clear()
                                                            distphone.Clear()
                                                            distcorg = contentstr
                                                            distcpers = ""
                                                            distcpos = ""
                                                            distctdd = ""
                                                            disthours = ""
                                                            distcfax = ""
                                                            distcinst = ""
                                                            distprevkey = distkey
                                                            ' contactkey is read right after ContactInformation
                                                            ' returns, giving one distcontactID entry per
                                                            ' contact written.
                                                            distcontactID.Add(contactkey)
                                                        End If

                                                    End If
                                                    distkey = distkey + 1

                                                Case "cntper"
                                                    ' These fields keep one value each, and a later
                                                    ' value before the next cntorg replaces it.
                                                    distcpers = contentstr
                                                Case "cntpos"
                                                    distcpos = contentstr
                                                Case "cnttdd"
                                                    distctdd = contentstr
                                                Case "cntfax"
                                                    ' cntfax is kept in disthours and hours in distcfax.
                                                    ' The fifth ContactInformation argument gets cntfax
                                                    ' text and the sixth gets hours text, matching the
                                                    ' dataqual calls.
                                                    disthours = contentstr
                                                Case "hours"
                                                    distcfax = contentstr
                                                Case "cntinst"
                                                    distcinst = contentstr
                                                Case "addrtype"
                                                    distaddresstype.Add(contentstr)
                                                Case "address"
                                                    distaddress.Add(contentstr)
                                                Case "city"
                                                    distcity.Add(contentstr)
                                                Case "state"
                                                    diststate.Add(contentstr)
                                                Case "postal"
                                                    distpostal.Add(contentstr)
                                                Case "country"
                                                    distcountry.Add(contentstr)
                                                Case "cntemail"
                                                    distemail.Add(contentstr)
                                                Case "cntvoice"
                                                    distphone.Add(contentstr)
                                                Case Else
                                                    distinfo.Add(xmlRead.Name, contentstr)
                                            End Select


                                        Catch ex As Exception
                                            Dim prekey As String
                                            prekey = xmlRead.Name & key
                                            distinfo.Add(prekey, contentstr)
                                            key = key + 1

                                        End Try
                                    End If
                                Loop
                                ' Writes the last contact and records its key. This happens once
                                ' per distinfo element even if no contact field was found, in
                                ' which case it passes empty strings.
                                ContactInformation(distcpers, distcorg, distcpos, distctdd, disthours, distcfax, distcinst, distaddresstype, distaddress, distcity, diststate, distpostal, distcountry, distemail, distphone)

                                distcontactID.Add(contactkey)

                            ' metainfo puts address, onlink and metprof values into form-level
                            ' lists and every other tag into the metainfo collection. No helper is
                            ' called and nothing is grouped.
                            Case "metainfo"

                                xmlRead = xmltxtRead.ReadSubtree

                                Dim contentstr As String
                                Dim key As Integer
                                Dim contentout As String

                                contentstr = ""
                                key = 1

                                contentout = ""

                                Do While xmlRead.Read
                                    If xmlRead.NodeType = XmlNodeType.Text Then

                                        Try

                                            contentstr = xmlRead.ReadString


                                            If contentstr.Contains("'") Then
                                                contentout = Replace(contentstr, "'", "''")
                                                contentstr = contentout
                                            End If

                                            Select Case xmlRead.Name
                                                Case "addrtype"
                                                    metaaddresstype.Add(contentstr)
                                                Case "address"
                                                    metaaddress.Add(contentstr)
                                                Case "city"
                                                    metacity.Add(contentstr)
                                                Case "state"
                                                    metastate.Add(contentstr)
                                                Case "postal"
                                                    metapostal.Add(contentstr)
                                                Case "country"
                                                    metacountry.Add(contentstr)
                                                Case "cntemail"
                                                    metaemail.Add(contentstr)
                                                Case "cntvoice"
                                                    metaphone.Add(contentstr)
                                                Case "onlink"
                                                    ' onlink and metprof values are appended in order,
                                                    ' so repeats are all kept.
                                                    metalink.Add(contentstr)
                                                Case "metprof"
                                                    metaprof.Add(contentstr)

                                                Case Else
                                                    metainfo.Add(xmlRead.Name, contentstr)
                                            End Select


                                        Catch ex As Exception
                                            Dim prekey As String
                                            prekey = xmlRead.Name & key
                                            metainfo.Add(prekey, contentstr)
                                            key = key + 1

                                        End Try
                                    End If
                                Loop

                        End Select

                    End If
                End While

                ''close the xmltextreader
                xmltxtRead.Close()

                ''reset the cursor
                Me.Cursor = Cursors.Default
            End If
            ' These run whether or not a file was read, passing each keyed collection with its
            ' file name. PrintHash runs after all seven.
            InsertInfo("Identification.txt", Information)
            InsertInfo("dataqual.txt", Dataqual)
            InsertInfo("spdoinfo.txt", spdoinfo)
            InsertInfo("spref.txt", spref)
            InsertInfo("eainfo.txt", eainfo)
            InsertInfo("distinfo.txt", distinfo)
            InsertInfo("metainfo.txt", metainfo)
            PrintHash()

        Catch ex As Exception
            ' Reached when reading the XML fails, for example on malformed input, or when a call
            ' outside the inner handlers throws. Any InsertInfo calls not yet made are skipped.
            If xmltxtRead IsNot Nothing Then xmltxtRead.Close()
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
