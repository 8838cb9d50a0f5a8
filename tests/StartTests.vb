''' <summary>
''' Builds the main form the way the application's startup does, through reflection on non-public
''' members of My.MyApplication, then shows it and checks its title, that the menu strip and toolbar
''' both sit inside the top tool strip panel, and the order of the top-level menu captions.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormShowsMenuAndToolbar()
        ' The program starts as My.MyApplication, which makes frmMain its main form.
        Dim app As New Global.XMLParser.My.MyApplication
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim form As frmMain = Assert.IsType(Of frmMain)(app.GetType().GetProperty("MainForm", flags).GetValue(app))
        form.Show()
        ' Runs pending window messages so the strips are laid out before their positions are
        ' measured.
        Application.DoEvents()
        Assert.Equal("XML Parser", form.Text)
        Dim panel As Control = form.ToolStripContainer.TopToolStripPanel
        For Each strip As ToolStrip In New ToolStrip() {form.MenuStrip, form.tlsMain}
            Assert.True(strip.Visible)
            Assert.True(strip.Top >= 0 AndAlso strip.Bottom <= panel.Height, strip.Name & " lies outside the top panel")
        Next
        ' The captions keep their ampersands, which mark each menu's access key.
        Assert.Equal({"&File", "&Edit", "&Tools", "&Help"}, form.MenuStrip.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        form.Close()
    End Sub

End Class
