Imports System.Reflection
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives frmMain as the program joins it: its handlers are called as a click calls them, and
''' every dialog they open is answered as a user would, by a timer that ticks while it is modal.
''' </summary>
Friend Class Driver
    Implements IDisposable

    Public ReadOnly Form As New frmMain
    ''' <summary>The text of each message box, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers the dialogs other than message boxes during the next click.</summary>
    Public Answer As Action(Of Form)
    ''' <summary>The button a message box with that button is answered with.</summary>
    Public MessageAnswer As String = "Yes"
    Public ReadOnly DataFolder As String

    Private ReadOnly Answered As New HashSet(Of Form)
    Private answering As Boolean
    Private WithEvents Ticker As New Timer With {.Interval = 50}

    Public Sub New()
        ' Each test works on its own copy of the blank database.
        DataFolder = Path.Combine(Path.GetTempPath(), "xmlparser-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataFolder)
        File.Copy(Path.Combine(Application.StartupPath, "Blank.mdb"), Path.Combine(DataFolder, "Blank.mdb"))
        File.Copy(Path.Combine(Application.StartupPath, "Blank.mdb"), Path.Combine(DataFolder, "MetadataSpatialGDB.mdb"))
        AppDomain.CurrentDomain.SetData("DataDirectory", DataFolder)
        Form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Calls the handler as its menu item or button does.</summary>
    Public Sub Click(ByVal handler As String)
        Answered.Clear()
        Ticker.Start()
        Try
            GetType(frmMain).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form, New Object() {Form, EventArgs.Empty})
        Finally
            Ticker.Stop()
            Answer = Nothing
        End Try
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If open Is Form OrElse Not open.Visible OrElse Answered.Contains(open) Then Continue For
            Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' The answer runs after this tick, so that a dialog it opens in turn is answered too.
            If text IsNot Nothing Then
                Answered.Add(open)
                Messages.Add(CStr(text.GetValue(open)))
                Dim buttons = open.Controls.OfType(Of Button)()
                Dim chosen As Button = If(buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = MessageAnswer), buttons.First())
                open.BeginInvoke(New Action(AddressOf chosen.PerformClick))
            ElseIf Answer IsNot Nothing AndAlso Not answering Then
                ' A dialog that is still open after its answer, say because it showed a warning
                ' first, is answered again.
                answering = True
                open.BeginInvoke(New Action(Sub()
                                                Try
                                                    Answer(open)
                                                Finally
                                                    answering = False
                                                End Try
                                            End Sub))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Answers a file, folder or print dialog as a user does: types the name into its name box,
    ''' where a name is given, then clicks the button.
    ''' </summary>
    Public Shared Function Choose(ByVal button As String, Optional ByVal name As String = Nothing) As Action(Of Form)
        Return Sub(dialog)
                   If name IsNot Nothing Then
                       dialog.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = name
                   End If
                   dialog.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
               End Sub
    End Function

    Public Function Field(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Form)
    End Function

    Public Sub SetField(ByVal name As String, ByVal value As Object)
        GetType(frmMain).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Form, value)
    End Sub

    ''' <summary>Runs a query on the test's working database and returns the first column.</summary>
    Public Function Query(ByVal sql As String) As List(Of Object)
        Dim values As New List(Of Object)
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(DataFolder, "MetadataSpatialGDB.mdb"))
            connection.Open()
            Using command As New SqliteCommand(sql, connection), reader As SqliteDataReader = command.ExecuteReader()
                While reader.Read()
                    values.Add(reader.GetValue(0))
                End While
            End Using
        End Using
        Return values
    End Function

    ''' <summary>Writes a copy of the sample file with some of its text replaced.</summary>
    Public Function Sample(ByVal name As String, ByVal ParamArray replacements As String()) As String
        Dim text As String = File.ReadAllText(Path.Combine(Application.StartupPath, "data", "sample.xml"))
        For i As Integer = 0 To replacements.Length - 1 Step 2
            text = text.Replace(replacements(i), replacements(i + 1))
        Next
        Dim target As String = Path.Combine(DataFolder, name)
        File.WriteAllText(target, text)
        Return target
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        AppDomain.CurrentDomain.SetData("DataDirectory", Nothing)
        Directory.Delete(DataFolder, True)
    End Sub

End Class
