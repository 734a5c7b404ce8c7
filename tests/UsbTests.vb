Imports Marathon_Configuration_Application

Public Class UsbTests
    Private Shared Sub ChooseOnly(ByVal unit As XElement)
        TheProgram.Attach(<Devices><%= unit %></Devices>)
        TheProgram.Form.TabControl1.SelectedIndex = 0
        TheProgram.Form.TabControl1.SelectedIndex = 2
    End Sub

    <Fact>
    Public Sub ListsUnitsAndChoosesASingleOneAtOnce()
        Dim form = TheProgram.Form
        TheProgram.Attach(<Devices>
                              <Device SerialNumber="WF1" Description="Marathon edlWiFi" PID="E0AC" Kind="WiFi"/>
                              <Device SerialNumber="NT1" Description="Marathon edlNet" PID="6015" Kind="edlNet"/>
                              <Device SerialNumber="BS1" Description="Marathon Base Station" PID="E0AA" Kind="BaseStation"/>
                              <Device SerialNumber="MD1" Description="MicroDL Reader" PID="E0A8" Kind="MicroDL"/>
                          </Devices>)
        TheProgram.Run(Sub()
                           form.TabControl1.SelectedIndex = 0
                           form.TabControl1.SelectedIndex = 2
                       End Sub)
        Assert.Equal({"Please Make Selection", "Marathon edlWiFi - WF1", "Marathon edlNet - NT1", "Marathon Base Station - BS1"},
                     form.cboDeviceSelectUserSet.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
        WiFi_XML_Write()
        TheProgram.Run(Sub() ChooseOnly(<Device SerialNumber="WF1" Description="Marathon edlWiFi" PID="E0AC" Kind="WiFi"><Param Name="ID" Value="plant"/></Device>))
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("WF1", CType(form.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
        Assert.Equal("plant", form.dgvUserSettings.Rows(0).Cells(1).Value)
    End Sub

    Private Shared Sub WiFi_XML_Write()
        TheProgram.WriteTable(WiFi_XML.edlWiFiSet_filePath, TheProgram.SettingColumns, "SSID~~ID")
    End Sub
End Class
