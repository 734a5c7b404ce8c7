Imports Marathon_Configuration_Application

''' <summary>
''' Tab Misc: converting units to the default PID and opening the settings folder.
''' </summary>
Public Class MiscTests
    ''' <summary>
    ''' Reading TheProgram.Form starts the program on first use, and every test class holds the same
    ''' running window, so state such as the devices file carries over between tests unless a test
    ''' rewrites it.
    ''' </summary>
    Private Shared ReadOnly Form As frmMain = TheProgram.Form

    Private Shared Function Listed() As IEnumerable(Of String)
        ' Each item's ToString is the text the box shows, such as "Marathon edlNet - NT1 - E0AD=
        ' Custom PID", so callers match on its leading description.
        Return Form.cboDeviceSelectConvert.Items.Cast(Of Object)().Select(Function(i) i.ToString())
    End Function

    ''' <summary>
    ''' Chooses the unit on tab Misc and converts it where it can be; returns what the box showed.
    ''' </summary>
    Private Shared Function Convert(ByVal description As String) As String
        Dim shown As String = Nothing
        TheProgram.Run(Sub()
                           ' Going through tab 0 makes the switch to index 3 a real change even
                           ' when Misc is already shown, so the box is refilled from the current
                           ' devices file.
                           Form.TabControl1.SelectedIndex = 0
                           Form.TabControl1.SelectedIndex = 3
                           ' FindIndex gives -1 when no entry starts with the description, which
                           ' leaves the box with no selection.
                           Form.cboDeviceSelectConvert.SelectedIndex = Listed().ToList().FindIndex(Function(i) i.StartsWith(description))
                           shown = Form.cboDeviceSelectConvert.Text
                           ' The conversion runs only when the update button is enabled for the
                           ' chosen unit; a unit already on its default PID, like the data cable
                           ' below, is skipped with no message.
                           If Form.cmdUpdatePID.Enabled Then Form.cmdUpdatePID.PerformClick()
                       End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub ConvertsUnitsWithACustomPidOfEitherChipToTheDefaultOne()
        TheProgram.Attach(<Devices>
                              <Device SerialNumber="MD1" Description="MicroDL Reader" PID="E0A8" Kind="MicroDL"/>
                              <Device SerialNumber="NT1" Description="Marathon edlNet" PID="E0AD" Kind="edlNet" Chip="FT_DEVICE_X_SERIES"/>
                              <Device SerialNumber="DC1" Description="Marathon Data Cable" PID="6001" Kind="DataCable"/>
                          </Devices>)
        ' The MicroDL has no Chip attribute and ends on 6001, while the edlNet with
        ' FT_DEVICE_X_SERIES ends on 6015, so the default depends on the chip.
        Convert("MicroDL Reader")
        Assert.Equal("6001", TheProgram.Unit("MD1").@PID)
        Assert.Equal({"Unplug the USB device and wait 15 seconds before reconnecting." & vbCrLf & vbCrLf &
                      "When the device is reconnected it may take a minute or more for the computer to load the USB driver to support the new PID."},
                     TheProgram.Messages)
        ' After a conversion the box holds no entries until the tab is entered again, as Convert
        ' does on each call.
        Assert.Empty(Listed())

        Assert.Equal("Marathon edlNet - NT1 - E0AD= Custom PID", Convert("Marathon edlNet"))
        Assert.Equal("6015", TheProgram.Unit("NT1").@PID)

        ' Run cleared Messages, and the data cable already has 6001, so nothing is converted or
        ' reported; the refilled box shows all three units on their default PIDs.
        Convert("Marathon Data Cable")
        Assert.Empty(TheProgram.Messages)
        Assert.Equal({"MicroDL Reader - MD1 - 6001= Default PID", "Marathon edlNet - NT1 - 6015= Default PID", "Marathon Data Cable - DC1 - 6001= Default PID"}, Listed())
        Assert.False(Form.cmdUpdatePID.Enabled)
    End Sub

    <Fact>
    Public Sub SettingsLocationAsksExplorerToOpenTheSettingsFolder()
        Dim bin As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "explorer-recorder")).FullName
        Dim log As String = IO.Path.Combine(bin, "asked")
        ' When run, the shell script named explorer.exe writes its arguments to the log file.
        IO.File.WriteAllText(IO.Path.Combine(bin, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$*"" > """ & log & """" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(bin, "explorer.exe")).WaitForExit()
        ' Removing an old log first stops a file from an earlier run from satisfying the wait
        ' below; File.Delete does nothing when the file is absent.
        IO.File.Delete(log)
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        ' Putting the folder first on PATH, with the Unix ':' separator, lets the program's start
        ' of explorer find the script; the Finally block restores PATH even when the step throws.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & path)
        Try
            TheProgram.Run(Sub()
                               Form.TabControl1.SelectedIndex = 3
                               ' Click raises OnClick directly, since a label has no PerformClick.
                               TheProgram.Click(Form.lblSetttingLoc)
                           End Sub)
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
        ' The script runs in its own process, so the log may appear after Run returns; this polls
        ' up to 50 times at 100 ms, five seconds in all.
        For wait As Integer = 1 To 50
            If IO.File.Exists(log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Mono hands the argument on with the Windows path's backslash taken as an escape.
        Assert.Equal(Application.StartupPath & "MPConfig", IO.File.ReadAllText(log).Trim())
    End Sub
End Class
