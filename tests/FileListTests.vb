''' <summary>
''' Fills and empties frmMain's file list through its handlers, with Driver.Choose answering the
''' folder and file dialogs and message box texts recorded in Driver.Messages. Opening a folder adds
''' only its .xml files, with paths joined by a backslash, and reports the count in lblStatus;
''' opening it again adds nothing and writes each duplicate to the form's logFile text without a
''' message box. A folder with no XML files gets a message and leaves the list unchanged. Adding a
''' file twice both shows a message and logs it. Removing needs a selection, and after removing the
''' last item the one above is selected.
''' </summary>
Public Class FileListTests

    <Fact>
    Public Sub OpenFolderAddsEveryXmlFileOnceAndLogsTheDuplicates()
        Using d As New Driver
            Dim folder As String = Path.Combine(d.DataFolder, "in")
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, "a.xml"), "<metadata/>")
            File.WriteAllText(Path.Combine(folder, "b.xml"), "<metadata/>")
            File.WriteAllText(Path.Combine(folder, "c.txt"), "")
            d.Form.dlgOpenDir.SelectedPath = folder
            d.Answer = Driver.Choose("OK")
            d.Click("mnuOpen_Click")
            Assert.Equal({folder & "\a.xml", folder & "\b.xml"}, d.Form.lstXMLFiles.Items.Cast(Of String))
            Assert.Equal("2 File(s) to Parse", d.Form.lblStatus.Text)

            d.Answer = Driver.Choose("OK")
            d.Click("mnuOpen_Click")
            Assert.Equal(2, d.Form.lstXMLFiles.Items.Count)
            Dim log As String = CStr(d.Field("logFile"))
            Assert.Contains(folder & "\a.xml was not added because it already exists in the list.", log)
            Assert.Contains(folder & "\b.xml was not added because it already exists in the list.", log)
            Assert.Empty(d.Messages)

            ' A folder without XML files adds nothing and says so.
            d.Form.dlgOpenDir.SelectedPath = Path.Combine(d.DataFolder, "in", "..")
            d.Answer = Driver.Choose("OK")
            d.Click("mnuOpen_Click")
            Assert.Equal({"There are no XML Files in this directory!"}, d.Messages)
            Assert.Equal(2, d.Form.lstXMLFiles.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AddFileAddsItOnceAndSaysWhenItIsAlreadyAdded()
        Using d As New Driver
            Dim sample As String = d.Sample("one.xml")
            d.Answer = Driver.Choose("Open", sample)
            d.Click("mnuAddFile_Click")
            Assert.Equal({sample}, d.Form.lstXMLFiles.Items.Cast(Of String))
            Assert.Equal("1 File(s) to Parse", d.Form.lblStatus.Text)

            d.Answer = Driver.Choose("Open", sample)
            d.Click("mnuAddFile_Click")
            Assert.Equal({"This file is already added!"}, d.Messages)
            Assert.Equal(1, d.Form.lstXMLFiles.Items.Count)
            Assert.Contains(sample & " was not added because it already exists in the list.", CStr(d.Field("logFile")))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveFileRemovesTheSelectedFileOrAsksForOne()
        Using d As New Driver
            d.Form.lstXMLFiles.Items.AddRange({"a.xml", "b.xml", "c.xml"})
            d.Click("mnuRemoveFile_Click")
            Assert.Equal({"Please select a file to remove!"}, d.Messages)
            Assert.Equal(3, d.Form.lstXMLFiles.Items.Count)

            d.Form.lstXMLFiles.SelectedIndex = 2
            d.Click("mnuRemoveFile_Click")
            Assert.Equal({"a.xml", "b.xml"}, d.Form.lstXMLFiles.Items.Cast(Of String))
            ' The file above the removed one is selected next.
            Assert.Equal(1, d.Form.lstXMLFiles.SelectedIndex)
            Assert.Equal("2 File(s) to Parse", d.Form.lblStatus.Text)
        End Using
    End Sub

End Class
