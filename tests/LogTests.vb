Imports System.Drawing
Imports System.Drawing.Printing

Public Class LogTests

    Private Const Log As String = "12/15/2026 - C:\data\a.xml was not added because it already exists in the list."

    <Fact>
    Public Sub SaveLogWritesTheLogToTheChosenFile()
        Using d As New Driver
            d.SetField("logFile", Log)
            ' Mono's save dialog opens on the desktop folder, which a user's machine has.
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
            Dim target As String = Path.Combine(d.DataFolder, "saved.txt")
            d.Answer = Driver.Choose("Save", target)
            d.Click("mnuSave_Click")
            Assert.Equal(Log, File.ReadAllText(target))
        End Using
    End Sub

    ''' <summary>Counts the dark pixels of the page the document draws, through a preview.</summary>
    Private Shared Function Ink(ByVal document As PrintDocument, ByVal area As Rectangle) As Integer
        Dim controller As New PreviewPrintController
        document.PrintController = controller
        document.Print()
        Dim page As Bitmap = CType(controller.GetPreviewPageInfo()(0).Image, Bitmap)
        Dim count As Integer = 0
        For x As Integer = area.Left To area.Right - 1 Step 2
            For y As Integer = area.Top To area.Bottom - 1 Step 2
                If page.GetPixel(x, y).GetBrightness() < 0.5 Then count += 1
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub PrintAndPreviewDrawTheLogOnThePage()
        Using d As New Driver
            d.SetField("logFile", Log)
            Dim previewed As PrintDocument = Nothing
            d.Answer = Sub(dialog)
                           previewed = d.Form.dlgPrintPreview.Document
                           dialog.Close()
                       End Sub
            d.Click("mnuPreview_Click")
            Assert.NotNull(previewed)
            ' The log is drawn below the heading, from the top left of the margins.
            Dim logArea As New Rectangle(100, 170, 600, 60)
            Assert.True(Ink(previewed, logArea) > 20, "the log is not on the previewed page")

            ' Printing sends the same page to the printer chosen in the print dialog.
            d.Answer = Driver.Choose("OK")
            d.Click("mnuPrint_Click")
            Assert.True(Ink(d.Form.dlgPrint.Document, logArea) > 20, "the log is not on the printed page")
            d.SetField("logFile", "")
            Assert.Equal(0, Ink(d.Form.dlgPrint.Document, logArea))
        End Using
    End Sub

End Class
