Option Strict On
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region " Print Functionality "

  ''' <summary>
  ''' Draws one page: a title and today's date, then the whole logFile text wrapped inside a 600 by
  ''' 850 rectangle four font lines lower. HasMorePages is never set, so text past the rectangle is
  ''' not printed.
  ''' </summary>
  Private Sub Print_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles printDoc.PrintPage
    Dim rect As Rectangle
    Dim printFont As Font
    Dim x As Integer = e.MarginBounds.X
    Dim y As Integer = e.MarginBounds.Y
    printFont = New Font("Courier", 8)
    y += printFont.Height
    e.Graphics.DrawString("Geo-XML Parser Log", printFont, Brushes.Black, x + 260, y)
    'Get Today's Date
    e.Graphics.DrawString(CStr(Today), printFont, Brushes.Black, e.MarginBounds.Right - 60, y)
    y += printFont.Height * 4
    rect = New Rectangle(x, y, 600, 850)
    e.Graphics.DrawString(logFile, printFont, Brushes.Black, rect)
    printFont.Dispose()
  End Sub

  ''' <summary>
  ''' Returns a new PrintDocument wired to the same page handler, so a caller can print without
  ''' using printDoc.
  ''' </summary>
  Private Function PreparePrintDocument() As System.Drawing.Printing.PrintDocument
    Dim printDocument As New System.Drawing.Printing.PrintDocument()
    AddHandler printDocument.PrintPage, AddressOf Print_PrintPage
    Return printDocument
  End Function

#End Region

  Private Sub mnuTestParse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTestParse.Click
    If lstXMLFiles.Items.Count > 0 Then
      Dim i As Integer
      ' Each file adds an equal share of 100, rounded by CInt: 3 files give 33 and 7 files give
      ' 14. Math.Min below keeps the bar from passing its Maximum.
      Dim stepValue As Integer = CInt(100 / lstXMLFiles.Items.Count)
      Try
        ' Selecting each file clears what the last parse left, so no file starts selected.
        lstXMLFiles.SelectedIndex = -1
        For i = 0 To lstXMLFiles.Items.Count - 1
          lstXMLFiles.SelectedIndex = i
          Me.ParseTheFile(lstXMLFiles.Items(lstXMLFiles.SelectedIndex).ToString())
          ProgBar.Value = Math.Min(ProgBar.Value + stepValue, ProgBar.Maximum)
        Next
        MsgBox("Test Parse Complete!")
      Catch ex As Exception
        MsgBox(ex.Message)
      End Try
    Else
      MsgBox("No Files to Parse!")
    End If
    ProgBar.Value = 0
  End Sub

  Private Sub mnuParse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuParse.Click
    Dim i As Integer
    Dim stepValue As Integer = 0
    ProgBar.Value = 0
    If lstXMLFiles.Items.Count > 0 Then
      ' Maximum is set to the file count, so stepValue is always 1 here. With 5 files the bar
      ' reaches 5 after the last file.
      ProgBar.Maximum = lstXMLFiles.Items.Count
      stepValue = CInt(ProgBar.Maximum / lstXMLFiles.Items.Count)
      Try
        lstXMLFiles.SelectedIndex = -1
        For i = 0 To lstXMLFiles.Items.Count - 1
          lstXMLFiles.SelectedIndex = i
          ' ReadMetaID runs first because a Yes in ReadOnlineLink deletes the stored record and
          ' reads both values again. ReadOnlineLink sets recordexist, which decides whether the
          ' file is parsed and added.
          Me.ReadMetaID(lstXMLFiles.Items(lstXMLFiles.SelectedIndex).ToString())
          Me.ReadOnlineLink(lstXMLFiles.Items(lstXMLFiles.SelectedIndex).ToString())
          ' When the link is already stored and the user declined the update, the file is skipped
          ' but still counted on the bar.
          If Not recordexist Then
            Me.ParseTheFile(lstXMLFiles.Items(lstXMLFiles.SelectedIndex).ToString())
            AddToDatabase()
          End If
          ProgBar.Value += stepValue
        Next
        MsgBox("Complete Inserting to Database!")
      Catch ex As Exception
        MsgBox(ex.Message)
      End Try
    Else
      MsgBox("No files to parse!")
    End If
    ProgBar.Value = 0
  End Sub

  Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAbout.Click
    My.Forms.AboutBox.Show()
  End Sub

  Private Sub mnuHowTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHowTo.Click
    Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
  End Sub

  Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click
    ' Each toolbar button forwards to its menu handler, so both paths run the same code. The
    ' handlers ignore sender.
    mnuOpen_Click(Me, e)
  End Sub

  Private Sub btnAddFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddFile.Click
    mnuAddFile_Click(Me, e)
  End Sub

  Private Sub btnRemoveFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveFile.Click
    mnuRemoveFile_Click(Me, e)
  End Sub

  Private Sub btnSaveLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveLog.Click
    mnuSave_Click(Me, e)
  End Sub

  Private Sub btnPrintLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrintLog.Click
    mnuPrint_Click(Me, e)
  End Sub

  Private Sub btnTestParse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTestParse.Click
    mnuTestParse_Click(Me, e)
  End Sub

  Private Sub btnParse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnParse.Click
    mnuParse_Click(Me, e)
  End Sub

  Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
    Close()
  End Sub

#Region " Parse Data for Hashtable "

  'This function will parse the XML file for the ID
  Private Sub ReadMetaID(ByRef XMLFile As String)
    ' Finds an Esri element and, inside it, puts the MetaID text into Information. It keeps the
    ' part between the first character and the first "}" in TrimMetaID. With no Esri element,
    ' TrimMetaID ends up empty.
    Dim esriFound As Boolean
    Dim metaFound As Boolean
    Dim elementName As String
    Dim reader As New XmlTextReader(XMLFile)
    reader.WhitespaceHandling = WhitespaceHandling.None
    metaFound = False
    Do While reader.Read()
      If reader.NodeType = XmlNodeType.Element Then
        elementName = reader.Name
        Select Case elementName
          Case "Esri"
            Dim subReader As XmlReader = reader.ReadSubtree()
            Do While subReader.Read()
              If subReader.NodeType = XmlNodeType.Element Then
                ' reader.Name and subReader.Name give the same node, because reading the subtree
                ' moves the outer reader with it.
                If reader.Name = "MetaID" Then
                  ' ReadOnlineLink removes the MetaID key before it calls this method again.
                  Information.Add(subReader.Name, subReader.ReadString())
                  metaFound = True
                  esriFound = True
                  ' For "{AB-12}" the brace is at 6, so Substring(1, 5) gives "AB-12". A value
                  ' without "}" gives -1, and Substring throws.
                  ClosingBraceIndex = Information("MetaID").ToString().IndexOf("}")
                  TrimMetaID = Information("MetaID").ToString().Substring(1, ClosingBraceIndex - 1)
                Else
                  If Not metaFound Then Continue Do
                End If
              End If
            Loop
        End Select
      End If
    Loop
    reader.Close()
    If Not esriFound Then TrimMetaID = ""
  End Sub

  ''' <summary>
  ''' Reads the onlink text under idinfo into OnlineLinkage, then checks the database for it.
  ''' recordexist tells mnuParse_Click whether to skip the file.
  ''' </summary>
  Private Sub ReadOnlineLink(ByRef XMLFile As String)
    Dim answer As DialogResult
    Dim nodeText As String
    Dim exists As Boolean = False
    nodeText = ""
    Dim elementName As String
    Dim reader As XmlTextReader = Nothing
    Try
      reader = New XmlTextReader(XMLFile)
      reader.WhitespaceHandling = WhitespaceHandling.None
      Do While reader.Read()
        If reader.NodeType = XmlNodeType.Element Then
          elementName = reader.Name
          Select Case elementName
            Case "idinfo"
              Dim subReader As XmlReader = reader.ReadSubtree()
              Do While subReader.Read()
                If subReader.NodeType = XmlNodeType.Text Then
                  Try
                    nodeText = subReader.ReadString()
                    ' ReadString stops at the next markup, which here is the element's end tag, so
                    ' subReader.Name names the element whose text was just read.
                    Select Case subReader.Name
                      Case "onlink"
                        If nodeText.Contains("'") Then
                          ' Quotes are doubled for use inside a SQL string literal, so a'b becomes
                          ' a''b.
                          nodeText = Replace(nodeText, "'", "''")
                        End If
                        OnlineLinkage = nodeText
                    End Select
                  Catch ex As Exception
                  End Try
                End If
              Loop
          End Select
        End If
      Loop
      reader.Close()
      Me.Cursor = Cursors.Default
    Catch ex As Exception
      If reader IsNot Nothing Then reader.Close()
      MsgBox(ex.Message)
    End Try
    exists = OnlineLinkExists(OnlineLinkage)
    If exists Then
      answer = MessageBox.Show("The file already exists, do you want to update the file?", "File Exists!", MessageBoxButtons.YesNo)
      recordexist = True
    Else
      recordexist = False
    End If
    ' answer keeps its default, DialogResult.None, unless the prompt was shown, so only an
    ' explicit Yes leads into the update.
    If answer = DialogResult.Yes Then
      DeleteRecord()
      Information.Remove("MetaID")
      TrimMetaID = ""
      recordexist = False
      ' After the delete both values are read again. The repeated ReadOnlineLink runs the
      ' existence check anew and sets recordexist for the caller.
      ReadMetaID(XMLFile)
      ReadOnlineLink(XMLFile)
    End If
  End Sub

#End Region

  ''' <summary>
  ''' No transaction spans these calls, so a failure part way leaves the earlier groups deleted. The
  ''' exception passes up through ReadOnlineLink to the Catch in mnuParse_Click.
  ''' </summary>
  Private Sub DeleteRecord()
    DeleteIDRecord()
    DeleteDORecord()
    DeleteMRRecord()
    DeleteDIRecord()
    DeleteEARecord()
    DeleteDQRecord()
    DeleteSRRecord()
  End Sub

End Class
