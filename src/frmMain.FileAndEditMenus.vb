Option Strict On
Imports System.Xml
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' F1 help is looked up next to the executable, so help.chm has to be shipped in the same
        ' folder as the program.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\help.chm"
        'Creates the XMLDoc which will be used for validating the XML files against a schema. 
        IdenDoc = New XmlDocument

    End Sub

    ''' <summary>
    ''' The same four size assignments appear in both splitter handlers below, so any change to the
    ''' sizing has to be made in all three places.
    ''' </summary>
    Private Sub SplitContainer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer.Resize
        '*******************************************************************
        ' 
        'SUBROUTINE: SplitContainer_Resize
        ' 
        'PURPOSE: 
        'Resets the listbox height and width when the form is resized.
        ' 
        '*******************************************************************
        lstXMLFiles.Height = SplitContainer.Panel1.Height
        lstXMLFiles.Width = SplitContainer.Panel1.Width
        txtPreview.Height = SplitContainer.Panel2.Height
        txtPreview.Width = SplitContainer.Panel2.Width

    End Sub

    Private Sub SplitContainer_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles SplitContainer.SplitterMoving
        '*******************************************************************
        ' 
        'SUBROUTINE: SplitContainer_SplitterMoving
        ' 
        'PURPOSE: 
        'Resets the listbox height and width as the splitter moves.
        ' 
        '*******************************************************************
        lstXMLFiles.Height = SplitContainer.Panel1.Height
        lstXMLFiles.Width = SplitContainer.Panel1.Width
        txtPreview.Height = SplitContainer.Panel2.Height
        txtPreview.Width = SplitContainer.Panel2.Width

    End Sub

    Private Sub SplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer.SplitterMoved
        '*******************************************************************
        ' 
        'SUBROUTINE: SplitContainer_SplitterMoved
        ' 
        'PURPOSE: 
        'Resets the listbox height and width as the splitter is moved.
        ' 
        '*******************************************************************
        lstXMLFiles.Height = SplitContainer.Panel1.Height
        lstXMLFiles.Width = SplitContainer.Panel1.Width
        txtPreview.Height = SplitContainer.Panel2.Height
        txtPreview.Width = SplitContainer.Panel2.Width

    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        '*******************************************************************
        ' 
        'SUBROUTINE: mnuOpen_Click
        ' 
        'PURPOSE: 
        'Opens a browse dialog box that allows the user to select a set of
        'XML files and open them.  
        ' 
        '*******************************************************************
        Try
            'Sets the browse dialog box's description.
            dlgOpenDir.Description = "Please choose the directory containing the Geo-XML " & vbCrLf & _
            "files you wish to parse (duplicates will not be added)."

            'Opens the browse dialog box.
            If dlgOpenDir.ShowDialog = Windows.Forms.DialogResult.OK Then

                'Gets the path name from the browse dialog boxes.  
                folderPath = dlgOpenDir.SelectedPath

                'Filters the directory for files with an XML extention.
                fileName = Dir(folderPath & "\*.xml")

                'Prompts the user that there are no XML files to be added.
                If fileName = "" Then
                    ' Dir returns an empty string when no file matches. The same empty value ends
                    ' the loop below, and Dir() with no argument continues the search started with
                    ' this pattern.
                    MsgBox("There are no XML Files in this directory!")

                Else
                    'While there are files with an XML extention that have not been added...
                    Do While fileName <> ""

                        'Check to see if the XML file has already been opened.  It will
                        'not add the same file twice but simply log it in the log file.
                        If lstXMLFiles.Items.IndexOf(folderPath & "\" & fileName) = -1 Then
                            'Adds the XML file to the list box.
                            Me.lstXMLFiles.Items.Add(folderPath & "\" & fileName)

                        Else
                            ' Folder scans skip a file already in the list without a message and
                            ' record it in the log. The timestamp starts the entry, and two line
                            ' breaks separate one entry from the next.
                            Me.logFile = logFile & Now & " - " & folderPath & "\" & fileName & " was not added because it already exists in the list." & vbCrLf & vbCrLf
                        End If

                        'Collects the next XML file.
                        fileName = Dir()

                    Loop
                End If


            End If
            'Displays the number of XML files to be parsed in the status bar.
            lblStatus.Text = lstXMLFiles.Items.Count.ToString & " File(s) to Parse"

        Catch ex As Exception

            ' If an error happens during the scan, the files added before it stay in the list, and
            ' the status count after the loop is not updated.
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        '*******************************************************************
        ' 
        'SUBROUTINE: mnuSave_Click
        ' 
        'PURPOSE: 
        'Saves the log file to disk.  
        ' 
        '*******************************************************************
        'Set up the Save File Diaglog.
        dlgSaveFile.InitialDirectory = Application.StartupPath
        dlgSaveFile.Filter = "Text File (*.txt)|*.txt|All Files|*.*"
        ' The parts are not zero-padded, so month 1 with day 11 and month 11 with day 1 both give
        ' "111" before the year digits.
        dlgSaveFile.FileName = Now.Month.ToString & Now.Day.ToString & Now.Year.ToString

        'If the user clicks OK to save, the log file is written to disk.
        If dlgSaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' File.CreateText replaces any existing file of that name. An empty log still produces
            ' an empty file. A file that cannot be written is reported in a message box.
            Try
                Using writeFile As StreamWriter = File.CreateText(dlgSaveFile.FileName)
                    writeFile.Write(logFile)
                    ' Disposing the writer at End Using flushes the buffered log text to the file.
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

    End Sub

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        '*******************************************************************
        ' 
        'SUBROUTINE: mnuPrint_Click
        ' 
        'PURPOSE: 
        'Calls a Print Document that prints out the logfile text.
        ' 
        '*******************************************************************
        dlgPrint.Document = PreparePrintDocument()
        ' The dialog edits the printer settings of the document assigned above, so the assignment
        ' has to come before ShowDialog.
        If dlgPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Printing starts only when the user confirms. Cancelling leaves the prepared document
            ' unprinted.
            dlgPrint.Document.Print()
        End If

    End Sub

    Private Sub mnuPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreview.Click
        '*******************************************************************
        ' 
        'SUBROUTINE: mnuPreview_Click
        ' 
        'PURPOSE: 
        'Displays a preview screen of the print document.
        ' 
        '*******************************************************************
        Dim prtDoc As PrintDocument
        ' A new document is prepared for each preview, so the preview shows the log as it is at
        ' that moment.
        prtDoc = PreparePrintDocument()

        dlgPrintPreview.Document = prtDoc
        dlgPrintPreview.ShowDialog()

    End Sub

    Private Sub mnuAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddFile.Click
        '*******************************************************************
        ' 
        'SUBROUTINE: mnuAddFile_Click
        ' 
        'PURPOSE: 
        'Adds a file to the list box.
        ' 
        '*******************************************************************
        Try
            'Sets up the open file dialog box.
            dlgOpenFile.InitialDirectory = Application.StartupPath
            ' The first filter entry is the default, so the dialog opens showing only XML files.
            dlgOpenFile.Filter = "XML Files (*.XML)|*.XML|All Files (*.*)|*.*"

            If dlgOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'Check to see if the XML file has already been opened.  It will
                'not add the same file twice but simply log it in the log file.
                If lstXMLFiles.Items.IndexOf(dlgOpenFile.FileName) = -1 Then

                    'Adds the XML file to the list box.
                    lstXMLFiles.Items.Add(dlgOpenFile.FileName)

                Else

                    ' The check above compares path strings exactly, so it only catches a path
                    ' spelled the same way as the one in the list. Unlike a folder scan, this path
                    ' shows a message as well as logging the skipped file.
                    MsgBox("This file is already added!")
                    ' The entry uses the same timestamp and spacing as the folder scan, so both
                    ' kinds of skipped file read the same way in the log.
                    Me.logFile = logFile & Now & " - " & dlgOpenFile.FileName & " was not added because it already exists in the list." & vbCrLf & vbCrLf

                End If

            End If

            'Displays the number of XML files to be parsed in the status bar.
            lblStatus.Text = lstXMLFiles.Items.Count.ToString & " File(s) to Parse"

        Catch ex As Exception

            ' The status count after the If is skipped when an exception is caught here.
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub mnuRemoveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveFile.Click
        '*******************************************************************
        ' 
        'SUBROUTINE: mnuRemoveFile_Click
        ' 
        'PURPOSE: 
        'Removes a file from the list box.
        ' 
        '*******************************************************************
        'Gets the current selected index.
        Dim tmpSlctIndex As Integer
        ' The index is saved before the removal because RemoveAt changes SelectedIndex.
        tmpSlctIndex = lstXMLFiles.SelectedIndex

        Try

            'If the list box is at -1 no file is selected.
            If lstXMLFiles.SelectedIndex = -1 Then
                ' Removal works only on the selected item, so there must be a selection first.
                MsgBox("Please select a file to remove!")
            Else
                'Removes the item and sets the new selected index value.
                lstXMLFiles.Items.RemoveAt(lstXMLFiles.SelectedIndex)

                ' With an empty list there is nothing left to select, so the selection is left
                ' alone.
                If lstXMLFiles.Items.Count > 0 Then
                    ' Selects the item just above the removed one, so removing index 3 of 5
                    ' selects index 2. Removing index 0 gives -1, which leaves nothing selected.
                    ' Either way the selection change runs lstXMLFiles_SelectedIndexChanged, which
                    ' also empties logFile.
                    lstXMLFiles.SelectedIndex = tmpSlctIndex - 1
                End If

            End If

            'Displays the number of XML files to be parsed in the status bar.
            lblStatus.Text = lstXMLFiles.Items.Count.ToString & " File(s) to Parse"

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Every change of selection resets the parse state, including changes made by code and changes
    ''' to no selection. This also empties logFile, folderPath and fileName, so duplicate entries
    ''' logged while adding files last only until the selection next changes.
    ''' </summary>
    Private Sub lstXMLFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstXMLFiles.SelectedIndexChanged

        '*******************************************************************
        ' 
        'SUBROUTINE: lstXMLFiles_SelectedIndexChanged
        ' 
        'PURPOSE: 
        'Clears the global variables arrays for the next XML file selected.  
        ' 
        '*******************************************************************

        'Clears all of the Groups of the Main XML.
        Information.Clear()
        Dataqual.Clear()
        spdoinfo.Clear()
        spref.Clear()
        eainfo.Clear()
        distinfo.Clear()
        metainfo.Clear()

        'Clears out all the C tag of main XML.
        ReaderCommand.Clear()
        CommandName.Clear()
        MainCommand.Clear()
        DICommand.Clear()

        'Clears out the primary key of the C 1 tag.
        PrimaryKey.Clear()

        'Clears the MetaID from the logfile.
        Information.Remove("MetaID")

        'Resets the variables to blank.
        distandardkey = ""
        ' Duplicate entries added by the open and add handlers are lost here, so the log has to be
        ' saved, previewed or printed before another file is selected.
        logFile = ""
        filePreview = ""
        folderPath = ""
        fileName = ""
        TrimMetaID = ""
        SecurityID = ""
        ThesaurusID = ""
        spatialID = ""
        CitationID = ""
        GraphicID = ""
        ContactID = ""
        timeperiodID = ""
        KeywordID = ""
        constraintID = ""
        OnlineLinkage = ""
        onlineidkey = ""
        offlineidkey = ""
        digitalformkey = ""
        distandardkey = ""
        timekey = ""
        contactkey = ""
        graphickey = ""
        keywordkey = ""
        thesauruskey = ""
        distributionkey = ""
        DOKey = ""
        EncodingKey = ""
        themethesauruskey = ""
        placethesaurus = ""
        OnlineOptionID = ""
        ' These two counters restart at 1, not 0, while every other value in this block is reset
        ' to an empty string or an empty collection.
        thesaurusfirstcount = 1
        thesaurussecondcount = 1
        EAKey = ""
        MetadataReference = ""

        'Clears the keywords thesaurus place array.
        placethesauruskey.Clear()

        'Clears out ThemeKeywords 
        themekeyword.Clear()

        'Clears out placekeywords 
        placekeyword.Clear()

        'Clears out ThemeKey 
        themekey.Clear()

        'Clears out placekey 
        placekey.Clear()

        'Clears the email from the metadata contact section.
        Email.Clear()

        'Clears the phone numbers from the metadata contact section.
        PhoneNumber.Clear()

        'Clears the AddressType from the metadata contact section.
        AddressType.Clear()

        'Clears the Address from the metadata contact section.
        Address.Clear()

        'Clears the Street from the metadata contact section.
        Street.Clear()

        'Clears the City from the metadata contact section.
        City.Clear()

        'Clears the State from the metadata contact section.
        State.Clear()

        'Clears the PostalValue from the metadata contact section.
        Postal.Clear()

        'Clears the Country from the metadata contact section.
        Country.Clear()

        'Clears the address type from the distribution contact section.
        distaddresstype.Clear()

        'Clears the address from the distribution contact section.
        distaddress.Clear()

        'Clears the city from the distribution contact section.
        distcity.Clear()

        'Clears the postal code from the distribution contact section.
        distpostal.Clear()

        'Clears the state from the distribution contact section.
        diststate.Clear()

        'Clears the country from the distribution contact section.
        distcountry.Clear()

        'Clears the email from the distribution contact section.
        distemail.Clear()

        'Clears the phone from the distribution contact section.
        distphone.Clear()

        'Clears the person from the distribution contact section.
        distperson.Clear()

        'Clears the organization from the distribution contact section.
        distorganization.Clear()

        'Clears the staff from the distribution contact section.
        diststaff.Clear()

        'Clears the TDD from the distribution contact section.
        disttdd.Clear()

        'Clears the fax from the distribution contact section.
        distfax.Clear()

        'Clears the hours from the distribution contact section.
        disthours.Clear()

        'Clears the instructions from the distribution contact section.
        distinst.Clear()

        'Clears the contact ID from the distribution contact section.
        distcontactID.Clear()

        '-----Clears the data contact section.
        dataaddresstype.Clear()
        dataaddress.Clear()
        datacity.Clear()
        datapostal.Clear()
        datastate.Clear()
        datacountry.Clear()
        dataemail.Clear()
        dataphone.Clear()

        '-----Clears the metadata
        metaaddresstype.Clear()
        metaaddress.Clear()
        metacity.Clear()
        metapostal.Clear()
        metastate.Clear()
        metacountry.Clear()
        metaemail.Clear()
        metaphone.Clear()
        metalink.Clear()
        metaprof.Clear()

        'Clears the start of the Attribute.
        etylabel.Clear()
        etydef.Clear()
        etysource.Clear()
        domainvalue.Clear()
        domaindef.Clear()
        domainsource.Clear()
        minrange.Clear()
        maxrange.Clear()
        units.Clear()
        measurement.Clear()
        attributekey.Clear()

        'Clears the processing datatype.
        dataqualprocessid.Clear()

        'Clears the unrepresentable domains.
        unrepdomain.Clear()

        'Clears the dataqual ID
        DQSourceInfoID.Clear()

        ' Selecting a new file also clears the MetaID entry from the log data and resets
        ' TrimMetaID.
        Try
            'Clears out the metaid from the logfile if a new file is selected.
            If lstXMLFiles.SelectedIndex <> -1 Then

                'Clears the MetaID from the logfile.
                Information.Remove("MetaID")

                'Resets the MetaID.
                TrimMetaID = ""
            End If

        Catch ex As Exception

            ' Only the MetaID reset is guarded here, so an exception in the clearing steps above
            ' this block is not caught in this handler.
            MsgBox(ex.Message)

        End Try

    End Sub

End Class
