Imports System.Reflection

''' <summary>
''' Driver shows frmMain on its own copy of the blank database and disposes the form and deletes
''' that copy when the Using block ends.
''' </summary>
Public Class AboutTests

    <Fact>
    Public Sub AboutShowsTheProjectValuesAndOkClosesIt()
        ' My.Application.Info reads the program that was started: XMLParser.exe for a user, the
        ' test runner here. So the box is checked against Info, and the program against the
        ' project's values.
        Dim program As Assembly = GetType(frmMain).Assembly
        Assert.Equal("XML Parser", program.GetCustomAttribute(Of AssemblyProductAttribute).Product)
        Assert.Equal("0.4.0.0", program.GetName().Version.ToString)
        Assert.StartsWith("Copyright", program.GetCustomAttribute(Of AssemblyCopyrightAttribute).Copyright)
        Assert.NotEmpty(program.GetCustomAttribute(Of AssemblyCompanyAttribute).Company)
        Assert.Contains("Geo-XML", program.GetCustomAttribute(Of AssemblyDescriptionAttribute).Description)
        Using d As New Driver
            d.Click("mnuAbout_Click")
            ' No Answer is set, so the Driver closes nothing: the box must still be open after the
            ' handler returns, and Single fails unless exactly one AboutBox is open.
            Dim about As AboutBox = Application.OpenForms.OfType(Of AboutBox).Single()
            Dim info = My.Application.Info
            Assert.Equal(info.ProductName, about.LabelProductName.Text)
            ' The version label is the four-part version after the word Version and a space.
            Assert.Equal("Version " & info.Version.ToString, about.LabelVersion.Text)
            Assert.Equal(info.Copyright, about.LabelCopyright.Text)
            Assert.Equal(info.CompanyName, about.LabelCompanyName.Text)
            Assert.Equal(info.Description, about.TextBoxDescription.Text)
            about.OKButton.PerformClick()
            ' Lets the close that the OK click starts be processed before OpenForms is read again.
            Application.DoEvents()
            Assert.Empty(Application.OpenForms.OfType(Of AboutBox))
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheMainWindow()
        Using d As New Driver
            d.Click("mnuExit_Click")
            ' The Exit handler has to dispose the main window, not merely hide it.
            Assert.True(d.Form.IsDisposed)
        End Using
    End Sub

End Class
