Imports Marathon_Configuration_Application

''' <summary>
''' Tab USB: listing, reading, writing, restoring and resetting units through the FTD2XX_NET
''' stand-in.
''' </summary>
Public Class UsbTests
    Private Shared ReadOnly Form As frmMain = TheProgram.Form

    ''' <summary>
    ''' Attaches the unit alone and opens tab USB, which lists it and, as the only one, reads it.
    ''' </summary>
    Private Shared Sub ChooseOnly(ByVal unit As XElement)
        ' Each call replaces the devices file with this single unit.
        TheProgram.Attach(<Devices><%= unit %></Devices>)
        ' Going through tab 0 makes selecting tab 2 a change even when USB is already shown, so
        ' the list is rebuilt; this touches controls directly, so callers run it inside
        ' TheProgram.Run.
        Form.TabControl1.SelectedIndex = 0
        Form.TabControl1.SelectedIndex = 2
    End Sub

    Private Shared Function Cell(ByVal row As Integer) As DataGridViewCell
        ' Column 1 of the user settings grid holds each row's value, and grid rows follow the
        ' settings file's rows in order, hidden ones included.
        Return Form.dgvUserSettings.Rows(row).Cells(1)
    End Function

    ''' <summary>
    ''' C0 is kept in hex, so 2616 shows as 9750 on the Port row, which WriteWiFiSettings marks Hex.
    ''' </summary>
    Private Shared ReadOnly WiFiUnit As XElement =
        <Device SerialNumber="WF1" Description="Marathon edlWiFi" PID="E0AC" Kind="WiFi">
            <Param Name="ID" Value="plant"/>
            <Param Name="C0" Value="2616"/>
            <Param Name="EE" Value="2"/>
            <Param Name="HV" Value="1A"/>
            <Param Name="PK" Value="s3cret"/>
        </Device>

    Private Shared Sub WriteWiFiSettings()
        ' Fields follow SettingColumns, so Port sets Hex, Encryption gives Text|Value pairs and
        ' WrtOnChange, Hardware is ReadOnly, Key is Hide, the tooltip comes last on SSID, and XX,
        ' which the unit lacks, sets IgnoreErr.
        TheProgram.WriteTable(WiFi_XML.edlWiFiSet_filePath, TheProgram.SettingColumns,
                              "SSID~~ID~~~~~~~The network to join",
                              "Port~~C0~~Y",
                              "Encryption~~EE~Open|0;WPA|1;WPA2|2~~~~~Y",
                              "Hardware~~HV~~~Y",
                              "Key~~PK~~~~Y",
                              "Not on this unit~~XX~~~~~Y")
    End Sub

    <Fact>
    Public Sub ListsUnitsAndChoosesASingleOneAtOnce()
        ' Four units are attached, but the USB tab lists only three, leaving out the MicroDL
        ' Reader, and a placeholder heads the list.
        TheProgram.Attach(<Devices>
                              <Device SerialNumber="WF1" Description="Marathon edlWiFi" PID="E0AC" Kind="WiFi"/>
                              <Device SerialNumber="NT1" Description="Marathon edlNet" PID="6015" Kind="edlNet">
                                  <Param Name="HN" Value="line1"/>
                              </Device>
                              <Device SerialNumber="BS1" Description="Marathon Base Station" PID="E0AA" Kind="BaseStation"/>
                              <Device SerialNumber="MD1" Description="MicroDL Reader" PID="E0A8" Kind="MicroDL"/>
                          </Devices>)
        TheProgram.Run(Sub()
                           Form.TabControl1.SelectedIndex = 0
                           Form.TabControl1.SelectedIndex = 2
                       End Sub)
        Assert.Equal({"Please Make Selection", "Marathon edlWiFi - WF1", "Marathon edlNet - NT1", "Marathon Base Station - BS1"},
                     Form.cboDeviceSelectUserSet.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
        ' The edlNet settings file is written after the list is built; this works because settings
        ' are read when a unit is chosen.
        TheProgram.WriteTable(WiFi_XML.edlNetSet_filePath, TheProgram.SettingColumns, "Host name~~HN")
        ' Choosing a unit removes the placeholder, leaving three items, and reads HN into the
        ' first grid row.
        TheProgram.Run(Sub() Form.cboDeviceSelectUserSet.SelectedIndex = 2)
        Assert.Equal("NT1", CType(Form.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
        Assert.Equal("Marathon edlNet - NT1", Form.cboDeviceSelectUserSet.Text)
        Assert.Equal(3, Form.cboDeviceSelectUserSet.Items.Count)
        Assert.Equal("line1", Cell(0).Value)

        WriteWiFiSettings()
        ' With one unit attached, opening the tab selects and reads it without a choice.
        TheProgram.Run(Sub() ChooseOnly(WiFiUnit))
        Assert.Equal("WF1", CType(Form.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
        Assert.Equal("plant", Cell(0).Value)
    End Sub

    <Fact>
    Public Sub ReadsEveryRowOfTheSettingsFileFromTheUnit()
        WriteWiFiSettings()
        TheProgram.Run(Sub() ChooseOnly(WiFiUnit))
        ' No message box opened, because the missing XX row sets IgnoreErr.
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("plant", Cell(0).Value)
        Assert.Equal("The network to join", Cell(0).ToolTipText)
        ' Where a row gives no ToolTip, as for Port, its description is used instead.
        Assert.Equal("Port", Cell(1).ToolTipText)
        ' 0x2616 = 9750, so the hex value from the unit is shown in decimal.
        Assert.Equal("9750", Cell(1).Value)
        ' A ComboBox field turns the cell into a drop-down whose DataSource pairs texts with
        ' values; the unit's EE of 2 selects WPA2.
        Dim dropDown = Assert.IsType(Of DataGridViewComboBoxCell)(Cell(2))
        Assert.Equal("2", dropDown.Value)
        Assert.Equal("WPA2", CType(dropDown.DataSource, List(Of Combobox_values)).Single(Function(v) v.Value = "2").Text)
        Assert.True(Cell(3).ReadOnly)
        Assert.False(Cell(0).ReadOnly)
        ' Row 4, Key, is hidden by its Hide field, while the read-only row 3 stays visible.
        Assert.False(Form.dgvUserSettings.Rows(4).Visible)
        Assert.True(Form.dgvUserSettings.Rows(3).Visible)
    End Sub

    <Fact>
    Public Sub ReadStopsAtARowTheUnitDoesNotHoldUnlessItIgnoresErrors()
        ' Without IgnoreErr on XX, reading stops there: SSID before it is read, and Port after it
        ' stays empty.
        TheProgram.WriteTable(WiFi_XML.edlWiFiSet_filePath, TheProgram.SettingColumns, "SSID~~ID", "Not on this unit~~XX", "Port~~C0")
        TheProgram.Run(Sub() ChooseOnly(WiFiUnit))
        ' Choosing a unit reads it twice: the handler selects it again once the placeholder is gone.
        Assert.Equal({"Error retrieving settings" & vbCrLf & "Command= XX", "Error retrieving settings" & vbCrLf & "Command= XX"}, TheProgram.Messages)
        Assert.Equal("plant", Cell(0).Value)
        Assert.Equal("", Cell(2).Value)
    End Sub

    <Fact>
    Public Sub WriteOutSendsChangedWritableRowsAndReadsThemBack()
        WriteWiFiSettings()
        TheProgram.Run(Sub() ChooseOnly(WiFiUnit))
        ' EE is changed on the unit only; its row is WrtOnChange and its cell is left alone, so
        ' the write must not send the stale 2 over it.
        TheProgram.ChangeParam("WF1", "EE", "1")
        TheProgram.Run(Sub()
                           ' Port is a hex row, so 9751 goes out as 2617; Hardware is read-only,
                           ' so FF is not sent and HV stays 1A.
                           Cell(0).Value = "office"
                           Cell(1).Value = "9751"
                           Cell(3).Value = "FF"
                           Form.cmdWriteUser.PerformClick()
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("office", TheProgram.Param("WF1", "ID"))
        Assert.Equal("2617", TheProgram.Param("WF1", "C0"))
        Assert.Equal("1A", TheProgram.Param("WF1", "HV"))
        Assert.Equal("1", TheProgram.Param("WF1", "EE"))
        ' The grid is read back after writing, so the Encryption cell shows the unit's 1.
        Assert.Equal("9751", Cell(1).Value)
        Assert.Equal("1", Cell(2).Value)

        TheProgram.Run(Sub()
                           ' Editing the WrtOnChange cell itself counts as a change, so 0 is
                           ' written.
                           Cell(2).Value = "0"
                           Form.cmdWriteUser.PerformClick()
                       End Sub)
        Assert.Equal("0", TheProgram.Param("WF1", "EE"))
    End Sub

    <Fact>
    Public Sub BaseStationIsReadAndWrittenOnThePathChosen()
        ' optConnectOne selects the Net settings file and parameter path, and optRadio the Radio
        ' ones, as the reads and writes below show.
        TheProgram.WriteTable(WiFi_XML.edlBSNetSet_filePath, TheProgram.SettingColumns, "Host name~~HN")
        TheProgram.WriteTable(WiFi_XML.edlBSRadioSet_filePath, TheProgram.SettingColumns, "Hop channel~~HP")
        TheProgram.Run(Sub()
                           Form.optConnectOne.Checked = True
                           ChooseOnly(<Device SerialNumber="BS1" Description="Marathon Base Station" PID="E0AA" Kind="BaseStation">
                                          <Param Path="Net" Name="HN" Value="bs-north"/>
                                          <Param Path="Radio" Name="HP" Value="3"/>
                                      </Device>)
                       End Sub)
        Assert.Equal("bs-north", Cell(0).Value)
        TheProgram.Run(Sub()
                           Cell(0).Value = "bs-south"
                           Form.cmdWriteUser.PerformClick()
                           ' Switching to the radio path rereads the grid, so Cell(0) becomes the
                           ' HP row.
                           Form.optRadio.Checked = True
                       End Sub)
        Assert.Equal("3", Cell(0).Value)
        TheProgram.Run(Sub()
                           Cell(0).Value = "4"
                           Form.cmdWriteUser.PerformClick()
                           Form.optConnectOne.Checked = True
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("bs-south", TheProgram.Param("BS1", "HN", "Net"))
        Assert.Equal("4", TheProgram.Param("BS1", "HP", "Radio"))
        ' HN exists only under the Net path, so the first write did not land on the radio path.
        Assert.Null(TheProgram.Param("BS1", "HN", "Radio"))
    End Sub

    <Fact>
    Public Sub RestoreDefaultWritesTheRowsThatSuitTheHardwareVersion()
        WriteWiFiSettings()
        ' Columns are Description, Default, Command, HW_Version, and the unit's HV is 1A. C1,
        ' before the Hardware version row, is not written though its version 1 is lower; C2 needs
        ' 1B and is skipped; C3 needs 19 and is written; SSID names no version and is written.
        TheProgram.WriteTable(WiFi_XML.edlWiFiDefault_filePath, TheProgram.DefaultColumns,
                              "Before the version is known~5~C1~1",
                              "Hardware version~HV~~",
                              "For newer hardware~7~C2~1B",
                              "For this hardware~8~C3~19",
                              "SSID~factory~ID~")
        TheProgram.Run(Sub()
                           ChooseOnly(WiFiUnit)
                           Form.cmdRestoreDefaultSettings.PerformClick()
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        Assert.Null(TheProgram.Param("WF1", "C1"))
        Assert.Null(TheProgram.Param("WF1", "C2"))
        Assert.Equal("8", TheProgram.Param("WF1", "C3"))
        ' Restoring reads the unit back, so the grid shows factory.
        Assert.Equal("factory", Cell(0).Value)
    End Sub

    <Fact>
    Public Sub EdlNetIsReadPastAnIgnoredRowWrittenRestoredAndResetThenReadBack()
        ' ZZ is missing on the unit but sets IgnoreErr, so reading goes on; RP1 is ReadOnly, and
        ' LC is WrtOnChange, so editing Location writes it.
        TheProgram.WriteTable(WiFi_XML.edlNetSet_filePath, TheProgram.SettingColumns, "Host name~~HN", "Not on this unit~~ZZ~~~~~Y~Y", "Remote port~~RP1~~~Y", "Location~~LC~~~~~~Y")
        TheProgram.WriteTable(WiFi_XML.edlNetDefault_filePath, TheProgram.DefaultColumns, "Host name~edlnet~HN~")
        TheProgram.Run(Sub()
                           ChooseOnly(<Device SerialNumber="NT1" Description="Marathon edlNet" PID="E0AD" Kind="edlNet">
                                          <Param Name="HN" Value="line1"/>
                                          <Param Name="RP1" Value="502"/>
                                          <Param Name="LC" Value="bay1"/>
                                      </Device>)
                           Cell(0).Value = "line2"
                           Cell(3).Value = "bay2"
                           Form.cmdWriteUser.PerformClick()
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("line2", TheProgram.Param("NT1", "HN"))
        Assert.Equal("bay2", TheProgram.Param("NT1", "LC"))
        ' Grid row 2 is RP1, read past the ignored ZZ row.
        Assert.Equal("502", Cell(2).Value)
        ' Restore writes the single defaults row, HN = edlnet, and reads it back.
        TheProgram.Run(Sub() Form.cmdRestoreDefaultSettings.PerformClick())
        Assert.Equal("edlnet", TheProgram.Param("NT1", "HN"))
        Assert.Equal("edlnet", Cell(0).Value)

        ' HN is changed on the unit only; Reset Unit rereads it, so the grid shows line3 and no
        ' message box opens.
        TheProgram.ChangeParam("NT1", "HN", "line3")
        TheProgram.Run(Sub() Form.cmdResetUnit.PerformClick())
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("line3", Cell(0).Value)
    End Sub
End Class
