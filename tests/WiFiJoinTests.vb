Imports Marathon_Configuration_Application

''' <summary>
''' Scan for WiFi access on tab USB: frmScanWiFi lists the access points the edlWiFi unit sees and
''' joins the chosen one.
''' </summary>
Public Class WiFiJoinTests
    Private Shared ReadOnly Form As frmMain = TheProgram.Form

    Private Shared Function Unit(ByVal joined As String) As XElement
        ' Two access points share the SSID plant-floor, and only the first, with signal 2A, is
        ' listed; the AI value given as joined decides whether a reset is asked for before
        ' scanning, as the tests below show.
        Return <Device SerialNumber="WF1" Description="Marathon edlWiFi" PID="E0AC" Kind="WiFi">
                   <Param Name="ID" Value="old"/>
                   <Param Name="MY" Value="0.0.0.0"/>
                   <Param Name="AI" Value=<%= joined %>/>
                   <AccessPoint SSID="plant-floor" Channel="06" Security="02" Signal="2A" Key="s3cret" ScanType="01" Address="10.20.0.31"/>
                   <AccessPoint SSID="office" Channel="11" Security="01" Signal="40" Key="0ffice" ScanType="01"/>
                   <AccessPoint SSID="plant-floor" Channel="01" Security="02" Signal="50" Key="s3cret" ScanType="01"/>
                   <AccessPoint SSID="guest" Channel="01" Security="00" Signal="55" ScanType="01" Address="10.20.0.40"/>
               </Device>
    End Function

    ''' <summary>
    ''' Opens the dialog for the edlWiFi unit and, each time it is idle with its list shown, does the
    ''' next step (the last one when nothing is listed after 20 s): the list seen is kept, then an
    ''' access point is selected with a key, or (no fields) the dialog is cancelled. Steps are posted,
    ''' so that the dialogs they open are answered.
    ''' </summary>
    Private Shared Function ScanAndJoin(ByVal joined As String, ByVal ParamArray steps As String()()) As List(Of String())
        ' These locals are shared with the dialog callback, which runs on the program's thread
        ' from TheProgram.Run's answering timer every 200 ms while the dialog is open.
        Dim listed As New List(Of String())
        Dim nextStep As Integer = 0
        Dim busy As Boolean = False
        Dim seen As Date = Date.MinValue
        ' A settings file holding only the SSID row puts ID in grid row 0, which the tests read
        ' after joining.
        TheProgram.WriteTable(WiFi_XML.edlWiFiSet_filePath, TheProgram.SettingColumns, "SSID~~ID")
        TheProgram.Attach(<Devices><%= Unit(joined) %></Devices>)
        TheProgram.Run(Sub()
                           Form.TabControl1.SelectedIndex = 0
                           Form.TabControl1.SelectedIndex = 2
                           Form.cmdWiFiScan.PerformClick()
                       End Sub,
                       Sub(dialog)
                           Dim scan = TryCast(dialog, frmScanWiFi)
                           ' Only the scan dialog is handled; a step still running, a disabled
                           ' Cancel button or no steps left means nothing to do on this tick.
                           If scan Is Nothing OrElse busy OrElse Not scan.cmdCancel.Enabled OrElse nextStep = steps.Length Then Return
                           ' The first idle tick starts the 20 s count used when the list is
                           ' empty.
                           If seen = Date.MinValue Then seen = Now
                           If scan.dgvWiFiScan.RowCount = 0 Then
                               If Now < seen.AddSeconds(20) Then Return
                               ' With nothing listed yet, the remaining steps are skipped and the
                               ' final one runs.
                               nextStep = steps.Length - 1
                           End If
                           ' The list is captured once, at the first step, as SSID, signal and
                           ' security text.
                           If listed.Count = 0 Then
                               listed.AddRange(scan.dgvWiFiScan.Rows.Cast(Of DataGridViewRow)().Select(Function(r) {CStr(r.Cells(0).Value), CStr(r.Cells(1).Value), CStr(r.Cells(2).Value)}))
                           End If
                           Dim [step] = steps(nextStep)
                           nextStep += 1
                           ' busy blocks further steps until the posted click returns; after a
                           ' cancel it is never cleared, so no later step runs.
                           busy = True
                           If [step].Length = 0 Then
                               scan.BeginInvoke(Sub() scan.cmdCancel.PerformClick())
                           Else
                               ' The row is found by SSID; First throws if no listed row has that
                               ' SSID.
                               scan.dgvWiFiScan.CurrentCell = scan.dgvWiFiScan.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = [step](0)).Cells(0)
                               ' InputText answers the key input box that the select opens; an
                               ' open access point asks for no key, so the text goes unused.
                               TheProgram.InputText = [step](1)
                               scan.BeginInvoke(Sub()
                                                    scan.cmdSelect.PerformClick()
                                                    busy = False
                                                End Sub)
                           End If
                       End Sub)
        Return listed
    End Function

    <Fact>
    Public Sub JoinsTheChosenAccessPointWithItsKey()
        ' Signals are listed as given and security codes 02, 01 and 00 show as WPA2, WPA and Open;
        ' joining sets ID, PK, EE and AI on the unit and rereads the grid.
        Dim listed = ScanAndJoin("23", {"plant-floor", "s3cret"})
        Assert.Equal({"plant-floor|2A|WPA2", "office|40|WPA", "guest|55|Open"}, listed.Select(Function(r) String.Join("|", r)))
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("plant-floor", TheProgram.Param("WF1", "ID"))
        Assert.Equal("s3cret", TheProgram.Param("WF1", "PK"))
        Assert.Equal("2", TheProgram.Param("WF1", "EE"))
        Assert.Equal("0", TheProgram.Param("WF1", "AI"))
        Assert.Equal("plant-floor", Form.dgvUserSettings.Rows(0).Cells(1).Value)
    End Sub

    <Fact>
    Public Sub JoinsAnOpenAccessPointWithoutAKey()
        ' The trailing empty step cancels the dialog if it is still open and idle after the join;
        ' MY takes the access point's Address.
        ScanAndJoin("23", {"guest", "never asked"}, {})
        Assert.Empty(TheProgram.Messages)
        Assert.Equal("guest", TheProgram.Param("WF1", "ID"))
        Assert.Equal("10.20.0.40", TheProgram.Param("WF1", "MY"))
        Assert.Null(TheProgram.Param("WF1", "PK"))
    End Sub

    <Fact>
    Public Sub RefusesAnEmptyKeyAndReportsAWrongOne()
        ' Messages is cleared only when Run starts, so the empty-key warning and the failed-join
        ' report from separate steps are both kept; the failure leaves AI at 27 and the grid
        ' unchanged.
        ScanAndJoin("23", {"office", ""}, {"office", "wrong"}, {})
        Assert.Equal({"Please enter password.", "SSID was found but failed to join." & vbNewLine & "Please check that password is correct"}, TheProgram.Messages)
        Assert.Equal("27", TheProgram.Param("WF1", "AI"))
        Assert.Equal("old", Form.dgvUserSettings.Rows(0).Cells(1).Value)
    End Sub

    <Fact>
    Public Sub AJoinedUnitIsResetBeforeItScans()
        ' New String() {} is one element of the ParamArray, an empty step, so the list is captured
        ' and the dialog cancelled; with no steps at all, the guard would return before capturing
        ' anything.
        Dim listed = ScanAndJoin("0", New String() {})
        Assert.Equal({"The SSID must be reset to proceed." & vbNewLine & "Do you want to reset the connection and continue?"}, TheProgram.Messages)
        Assert.Equal(3, listed.Count)
        ' TheProgram.Run answers the reset prompt Yes, and the reset leaves AI at 23.
        Assert.Equal("23", TheProgram.Param("WF1", "AI"))
    End Sub
End Class
