Imports Marathon_Configuration_Application

''' <summary>
''' The start, the introduction and Done.
''' </summary>
Public Class StartTests
    Private Shared ReadOnly Form As frmMain = TheProgram.Form

    <Fact>
    Public Sub MainWindowOpensWithVersionAndSettingsFiles()
        ' The title ends with " - " and the assembly's version; Start already waits for a title
        ' containing " - " before handing out the form.
        Assert.EndsWith(" - " & GetType(frmMain).Assembly.GetName().Version.ToString(), Form.Text)
        ' Only the first four tab pages are checked, in their order.
        Assert.Equal({"Introduction", "Find", "USB", "Misc"}, Form.TabControl1.TabPages.Cast(Of TabPage)().Take(4).Select(Function(t) t.Text))
        ' Start deletes MPConfig before launching, so these eight files were written by the
        ' program on start-up; ordinal sorting fixes the order whatever the file system returns.
        Dim folder As String = IO.Path.Combine(TheProgram.Folder, "MPConfig")
        Assert.Equal({"edlBSNet_Default.xml", "edlBSRadio_Default.xml", "edlBS_Net_Setting.xml", "edlBS_Radio_Setting.xml", "edlNet_Default.xml", "edlNet_Setting.xml", "edlWiFi_Default.xml", "edlWiFi_Setting.xml"},
                     IO.Directory.GetFiles(folder, "*.xml").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Dim settings As New DataSet
        settings.ReadXml(IO.Path.Combine(folder, "edlNet_Setting.xml"))
        ' The saved settings table must carry exactly the columns WriteTable uses for settings
        ' files, in the same order.
        Assert.Equal(TheProgram.SettingColumns, settings.Tables(0).Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
    End Sub

    ''' <summary>
    ''' Mono has no HTML engine for WebBrowser1: frmMain_Load runs up to its call and on.
    ''' </summary>
    <Fact>
    Public Sub IntroductionBesideTheProgramIntroducesTheTabs()
        Dim intro As String = IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "intro.html"))
        For Each tab As String In {"Find", "USB", "Misc"}
            Assert.Contains("<dt>" & tab & "</dt>", intro)
        Next
    End Sub

    Private Shared Function Xdotool(ByVal arguments As String) As String
        ' Standard output is read to the end before WaitForExit, so a full output pipe cannot
        ' stall the child while this waits.
        Dim run = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output As String = run.StandardOutput.ReadToEnd()
        run.WaitForExit()
        Return output.Trim()
    End Function

    <Fact>
    Public Sub DoneEndsTheProgram()
        ' The button's bounds are read from the window already running in this process, through
        ' Invoke because its controls belong to the program's thread.
        Dim done As Rectangle = CType(Form.Invoke(Function() Form.cmdDone.Bounds), Rectangle)
        ' A separate copy runs under mono, so Done can end a whole process without ending the
        ' shared window used by the other tests.
        Dim program = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(TheProgram.Folder, "MarathonConfigurationApplication.exe") & """") With {.UseShellExecute = False})
        Try
            Dim window As String = ""
            ' Polls up to 150 times at 200 ms, 30 s in all, for a visible window of that process
            ' whose name matches.
            For wait As Integer = 1 To 150
                window = Xdotool("search --onlyvisible --pid " & program.Id & " --name ""Configuration Utility""")
                If window <> "" Then Exit For
                Threading.Thread.Sleep(200)
            Next
            ' Gives the window a second to finish showing before the click.
            Threading.Thread.Sleep(1000)
            ' xdotool may print several window ids, one per line, and the last is used; the click
            ' lands at the button's centre, e.g. X=10 and Width=75 give 10 + 37 = 47 with integer
            ' division.
            Xdotool(String.Format("mousemove --window {0} {1} {2} click 1", window.Split(CChar(vbLf)).Last(), done.X + done.Width \ 2, done.Y + done.Height \ 2))
            ' Done must end the process within 20 s with exit code 0; the Finally block kills it
            ' if the wait or an assertion fails.
            Assert.True(program.WaitForExit(20000))
            Assert.Equal(0, program.ExitCode)
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub
End Class
