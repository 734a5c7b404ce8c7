Imports Marathon_Configuration_Application

''' <summary>
''' The hidden tabs Settings and Defaults, brought back by a mouse release on the window with
''' Ctrl+Shift+Alt held, edit the XML files.
''' </summary>
Public Class EditorTests
    ''' <summary>
    ''' One form serves every test class, so the tabs, grids and files one test leaves behind are
    ''' what the next test starts from.
    ''' </summary>
    Private Shared ReadOnly Form As frmMain = TheProgram.Form

    ''' <summary>
    ''' Brings back Settings and Defaults only while they are still hidden, by a real Ctrl+Shift+Alt
    ''' click 5 pixels in from the window's lower-left corner; a later call finds them shown and
    ''' only checks the six tabs and their order.
    ''' </summary>
    Private Shared Sub ShowHiddenTabs()
        If CBool(Form.Invoke(Function() Form.TabPageSettings.Parent IsNot Form.TabControl1)) Then
            Assert.Equal(4, Form.TabControl1.TabCount)
            Dim spot As Point = CType(Form.Invoke(Function() Form.PointToScreen(New Point(5, Form.ClientSize.Height - 5))), Point)
            Process.Start("xdotool", String.Format("mousemove {0} {1} keydown ctrl+shift+alt click 1 keyup ctrl+shift+alt", spot.X, spot.Y)).WaitForExit()
            ' Polls for up to 50 × 100 ms, about five seconds, for the click to reach the form and
            ' the tabs to be added.
            For wait As Integer = 1 To 50
                If CBool(Form.Invoke(Function() Form.TabPageSettings.Parent Is Form.TabControl1)) Then Exit For
                Threading.Thread.Sleep(100)
            Next
        End If
        Assert.Equal({"Introduction", "Find", "USB", "Misc", "Settings", "Defaults"}, Form.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
    End Sub

    ''' <summary>
    ''' The text of one column for each data row, leaving out the empty row the grid keeps for new
    ''' entries.
    ''' </summary>
    Private Shared Function Column(ByVal grid As DataGridView, Optional ByVal index As Integer = 0) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(index).Value)).ToArray()
    End Function

    ''' <summary>
    ''' Clearing the selection first makes the given row the only one selected when the button is
    ''' clicked.
    ''' </summary>
    Private Shared Sub Move(ByVal grid As DataGridView, ByVal row As Integer, ByVal button As Button)
        grid.ClearSelection()
        grid.Rows(row).Selected = True
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub SettingsAreEditedMovedDeletedAndSavedInTheirNewOrder()
        TheProgram.WriteTable(WiFi_XML.edlWiFiSet_filePath, TheProgram.SettingColumns, "A~~ID", "B~~C0", "C~~EE", "D~~MY", "E~~AI")
        ShowHiddenTabs()
        Dim grid = Form.dgvSettingsFields
        TheProgram.Run(Sub()
                           Form.TabControl1.SelectedTab = Form.TabPageSettings
                           Form.cboSelectSettings.SelectedItem = "WiFi"
                           grid.Rows(0).Cells(0).Value = "SSID"
                           ' From A, B, C, D, E with A renamed SSID: C to the top gives C, SSID,
                           ' B, D, E; SSID down gives C, B, SSID, D, E; C to the bottom gives B,
                           ' SSID, D, E, C; E up gives B, SSID, E, D, C and leaves E selected at
                           ' row 2, the row Delete then removes.
                           Move(grid, 2, Form.cmdTop_Settings)
                           Move(grid, 1, Form.cmdDown_Settings)
                           Move(grid, 0, Form.cmdBottom_Settings)
                           Move(grid, 3, Form.cmdUp_Settings)
                           Form.cmdSettingsDelete.PerformClick()
                           Form.cmdSettingsSave.PerformClick()
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        ' The file holds the new order and the edited description, each row keeping its own
        ' command.
        Assert.Equal({"B~C0", "SSID~ID", "D~MY", "C~EE"},
                     XElement.Load(WiFi_XML.edlWiFiSet_filePath).Elements().Select(Function(r) r.<Description>.Value & "~" & r.<Command>.Value))

        TheProgram.Run(Sub()
                           TheProgram.Attach(<Devices>
                                                 <Device SerialNumber="WF1" Description="Marathon edlWiFi" PID="E0AC" Kind="WiFi">
                                                     <Param Name="ID" Value="plant"/><Param Name="C0" Value="1"/><Param Name="MY" Value="0.0.0.0"/><Param Name="EE" Value="2"/>
                                                 </Device>
                                             </Devices>)
                           ' Opening the USB tab with the unit attached lists the settings in
                           ' their saved order, C0, ID, MY, EE, each with the value the unit
                           ' returns for its command.
                           Form.TabControl1.SelectedIndex = 2
                       End Sub)
        Assert.Equal({"1", "plant", "0.0.0.0", "2"}, Column(Form.dgvUserSettings, 1))
    End Sub

    <Fact>
    Public Sub RowsStayWithinTheDataRows()
        TheProgram.WriteTable(WiFi_XML.edlNetSet_filePath, TheProgram.SettingColumns, "A~~HN", "B~~DIP", "C~~RP1")
        ShowHiddenTabs()
        Dim grid = Form.dgvSettingsFields
        TheProgram.Run(Sub()
                           Form.TabControl1.SelectedTab = Form.TabPageSettings
                           Form.cboSelectSettings.SelectedItem = "edlNet"
                           ' Each move pushes a row against the edge it already sits at, so none
                           ' may change the order or pass the new-entry row at index 3.
                           Move(grid, 0, Form.cmdTop_Settings)
                           Move(grid, 0, Form.cmdUp_Settings)
                           Move(grid, 2, Form.cmdDown_Settings)
                           Move(grid, 2, Form.cmdBottom_Settings)
                       End Sub)
        Assert.Equal({"A", "B", "C"}, Column(grid))
        Assert.True(grid.Rows(3).IsNewRow)
    End Sub

    <Fact>
    Public Sub DefaultsOfTheBaseStationRadioAreShownOnceEditedAndSaved()
        TheProgram.WriteTable(WiFi_XML.edlBSRadioDefault_filePath, TheProgram.DefaultColumns, "Hop channel~3~HP~", "Network~3332~ID~", "Power~4~PL~")
        ShowHiddenTabs()
        Dim grid = Form.dgvDefaults
        TheProgram.Run(Sub()
                           Form.TabControl1.SelectedTab = Form.TabPageDefaults
                           Form.cboSelectDefault.SelectedItem = "Base Station"
                           Form.optBSRadioDefault.Checked = True
                           Assert.Equal({"Description", "Default", "Command", "Hardware Version"}, grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))
                           ' Row 0 is Hop channel; moving Power to the top gives Power, Hop
                           ' channel, Network, and the current cell on row 2 makes Network the row
                           ' deleted.
                           grid.Rows(0).Cells(1).Value = "5"
                           Move(grid, 2, Form.cmdTop_Defaults)
                           grid.CurrentCell = grid.Rows(2).Cells(0)
                           Form.cmdDefaultsDelete.PerformClick()
                           Form.cmdDefaultsSave.PerformClick()
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        ' The file keeps Power first and Hop channel with its new default 5, without Network.
        Assert.Equal({"PL~4", "HP~5"},
                     XElement.Load(WiFi_XML.edlBSRadioDefault_filePath).Elements().Select(Function(r) r.<Command>.Value & "~" & r.<Default>.Value))
    End Sub
End Class
