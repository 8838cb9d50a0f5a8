''' <summary>
''' Checks that How To opens help.chm from the program's folder. MONO_HELP_VIEWER points the launch
''' at a shell script that writes its first argument to a file, which the test polls for up to 100
''' times 50 ms; Finally clears the variable so later tests are unaffected. The recorded path and
''' the file's four-byte CHM header are then checked.
''' </summary>
Public Class HelpTests

    <Fact>
    Public Sub HowToOpensTheHelpFileBesideTheProgram()
        Using d As New Driver
            ' A viewer of the test's own records the file it is asked to show.
            Dim viewer As String = Path.Combine(d.DataFolder, "viewer.sh")
            Dim shown As String = Path.Combine(d.DataFolder, "shown.txt")
            File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & shown & "'" & vbLf)
            Process.Start("chmod", "+x " & viewer).WaitForExit()
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
            Try
                d.Click("mnuHowTo_Click")
                For i As Integer = 1 To 100
                    If File.Exists(shown) Then Exit For
                    Threading.Thread.Sleep(50)
                Next
            Finally
                Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
            End Try
            Dim help As String = File.ReadAllText(shown)
            Assert.Equal(Path.Combine(Application.StartupPath, "help.chm"), help)
            Using chm As FileStream = File.OpenRead(help)
                Dim magic(3) As Byte
                chm.Read(magic, 0, 4)
                Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(magic))
            End Using
        End Using
    End Sub

End Class
