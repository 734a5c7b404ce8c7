' Scans for WiFi access points through a USB-attached module, addressed by the serial number held
' in WiFiUSB_SN, lists them in a grid and then configures the module to join the one the user
' picks. Load centres the form and runs the same scan as the Scan button. The scan splits the
' module's reply into five-field records, fills and de-duplicates the grid, and records the grid
' and column widths that Resize later scales from. Select sends the key, SSID, encryption type and
' an activate command, then polls association status until success, rejection, timeout or cancel.
' Every exchange with the module sits between RFCommandModeRF(True, ...) and
' RFCommandModeRF(False, ...), and both the Scan and Select handlers leave command mode in their
' Finally blocks.
Imports System.Threading
Imports System.Text
Imports FTD2XX_NET
Imports System.Management

Public Class frmScanWiFi
    ''' <summary>
    ''' Serial number passed to every command-mode and send call in this form; it must be set
    ''' through WiFiUSB_SN before the form loads, because Load starts a scan at once.
    ''' </summary>
    Dim _WiFiUSB_SN As String
    ''' <summary>
    ''' Grid size captured after a successful scan; Resize divides the current grid width by this
    ''' width.
    ''' </summary>
    Dim InitDgvSize As System.Drawing.Size
    ''' <summary>
    ''' Widths of the three visible columns at that moment, indices 0 to 2; the hidden fourth column
    ''' is never scaled.
    ''' </summary>
    Dim InitDgvColumn(2) As Integer
    ''' <summary>
    ''' Keeps Resize from scaling until Load has finished and the baseline sizes have been recorded.
    ''' </summary>
    Dim FormLoading As Boolean = True
    ''' <summary>
    ''' Set by Cancel and tested in the exit condition of the association polling loop in Select.
    ''' </summary>
    Dim CancelCmd As Boolean = False

    Public Property WiFiUSB_SN() As String
        Get
            Return _WiFiUSB_SN
        End Get
        Set(ByVal value As String)
            _WiFiUSB_SN = value
        End Set
    End Property

    ''' <summary>
    ''' Also called directly by Load. It enters command mode and scans. If the module answers ERROR,
    ''' it offers to reset the connection settings with NR and scans again, with one more retry
    ''' after re-entering command mode. The final reply is parsed into the grid.
    ''' </summary>
    Private Sub cmdScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScan.Click
        Dim strReply As String = ""
        Dim bSendData() As Byte
        Dim bReadData() As Byte
        Dim u8UART As New System.Text.UTF8Encoding()
        Dim ResetLoggerConn As Boolean = False
        Dim ScanText As String
        Dim APs() As String

        Try
            ' An Exit Sub inside the Try still runs the Finally block, which leaves command mode
            ' and re-enables these controls.
            Call EnableControl(False)

            lblWait.Visible = True
            ' Refresh paints the label now, because the serial calls below block the UI thread.
            lblWait.Refresh()

            ' A True result is treated as failure here and at every other RFCommandModeRF check.
            If RFCommandModeRF(True, _WiFiUSB_SN, strReply) Then
                MsgBox("Failed to enter command mode" & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Scan")
                Exit Sub
            End If
            '--------Device in command mode---------

            If Scan4AccessPoints(ScanText) Then
                MsgBox("Failed to get access points list" & vbNewLine & ScanText)
                Exit Sub
            End If

            ' Command mode is left before asking the user, and it is entered again just after this
            ' block whether or not a reset was chosen.
            If (ScanText.Trim = "ERROR") Then
                Call RFCommandModeRF(False, _WiFiUSB_SN, strReply)
                If MsgBox("The SSID must be reset to proceed." & vbNewLine & "Do you want to reset the connection and continue?", MsgBoxStyle.YesNo, "Reset Connection?") = MsgBoxResult.Yes Then
                    ResetLoggerConn = True
                Else
                    Exit Sub
                End If
            End If


            Call RFCommandModeRF(True, _WiFiUSB_SN, strReply)


            If ResetLoggerConn Then
                ' NR must be answered with OK, and the 100 ms pause comes before the fresh scan.
                bSendData = CreateCmdBArray_WiFi("NR")
                ReDim bReadData(1000)
                If ft.SendCmdGetResult(_WiFiUSB_SN, bSendData, 1000, bReadData, strReply, False) Then
                    MsgBox("Failed sending reset logger connection settings" & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Scan")
                    Exit Sub
                End If
                ScanText = u8UART.GetString(bReadData).Trim
                If ScanText <> "OK" Then
                    MsgBox("Failed to reset logger connection settings." & vbNewLine & "Failed command")
                    Exit Sub
                Else
                    Threading.Thread.Sleep(100)

                End If


                If Scan4AccessPoints(ScanText) Then
                    MsgBox("Failed to get access points list" & vbNewLine & ScanText)
                    Exit Sub
                End If
                ' On a second ERROR the module leaves command mode, waits 500 ms, re-enters, waits
                ' again and scans a third time. Whatever that scan returns goes to the parser
                ' below, and an ERROR reply there is reported as a failure.
                If (ScanText.Trim = "ERROR") Then
                    ScanText = ""
                    Call RFCommandModeRF(False, _WiFiUSB_SN, strReply)
                    Threading.Thread.Sleep(500)
                    If RFCommandModeRF(True, _WiFiUSB_SN, strReply) Then
                        MsgBox("Failed to enter command mode" & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Scan")
                        Exit Sub
                    End If
                    Threading.Thread.Sleep(500)
                    If Scan4AccessPoints(ScanText) Then
                        MsgBox("Failed to get access points list:2" & vbNewLine & ScanText)
                        Exit Sub
                    End If
                End If
            End If


            If (ScanText <> "") And (ScanText.Trim <> "ERROR") Then
                ScanText = ScanText.Trim
                ' Fields are separated by line breaks, five per access point. Field 0 picks how
                ' field 3 is shown, field 2 is the security code, field 3 is a hex value for the
                ' progress column and field 4 is the SSID; field 1 is not read.
                APs = ScanText.Split(vbNewLine)
                ' A count not divisible by five is rejected rather than partly shown; for example,
                ' 15 fields give 3 rows, while 14 give the message below.
                If (APs.Count Mod 5) = 0 Then
                    'Format the scan results in the dataGridView control
                    dgvWiFiScan.ColumnCount = 1
                    dgvWiFiScan.Columns(0).Name = "SSID"
                    Dim pgColumn As New ProgressColumn()
                    dgvWiFiScan.Columns.Add(pgColumn)
                    dgvWiFiScan.Columns.Add("Security", "Security")
                    dgvWiFiScan.Columns.Add("ST", "ST")
                    ' The hidden column keeps the raw security code, which Select parses to decide
                    ' whether to ask for a password and then sends with EE.
                    dgvWiFiScan.Columns(3).Visible = False
                    dgvWiFiScan.AllowUserToAddRows = False
                    dgvWiFiScan.RowCount = APs.Count \ 5
                    Dim centerStyle As New DataGridViewCellStyle()
                    centerStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' This sets the header style of the whole grid through column 2's parent, so
                    ' every column header is centred.
                    dgvWiFiScan.Columns(2).DataGridView.ColumnHeadersDefaultCellStyle = centerStyle


                    Dim intCntr As Integer = 0
                    Dim row As DataGridViewRow
                    For Each row In dgvWiFiScan.Rows
                        row.Cells(0).Value = APs(intCntr + 4)
                        ' When field 0 is above 1, the hex value is scaled by -1.0862068966,
                        ' offset by 99.1724137931, and rounded back into hex text by Hex. For
                        ' example, "1E" (30) gives 66.59, which rounds to 67 and is stored as
                        ' "43". Otherwise field 3 is stored unchanged.
                        If CInt(APs(intCntr)) > 1 Then
                            row.Cells(1).Value = Hex(CSng(CInt("&H" & APs(intCntr + 3))) * (-1.0862068966) + 99.1724137931)
                        Else
                            row.Cells(1).Value = APs(intCntr + 3)
                        End If
                        ' SecurityType supplies the displayed text, while the raw code goes into
                        ' hidden column 3.
                        row.Cells(2).Value = SecurityType(APs(intCntr + 2))
                        row.Cells(2).Style = centerStyle
                        row.Cells(3).Value = APs(intCntr + 2)
                        intCntr += 5
                    Next

                    Try
                        dgvWiFiScan.Columns(0).Width = 160
                        ' Baseline for Resize, which Load records again after the scan returns;
                        ' the empty Catch keeps the earlier values if this fails.
                        InitDgvSize = dgvWiFiScan.Size
                        InitDgvColumn(0) = dgvWiFiScan.Columns(0).Width
                        InitDgvColumn(1) = dgvWiFiScan.Columns(1).Width
                        InitDgvColumn(2) = dgvWiFiScan.Columns(2).Width
                    Catch ex As Exception

                    End Try

                    'Remove repeat access point entries
                    Try
                        Dim srcRow As Integer
                        Dim destRow As Integer
                        Dim intSSIDcol As Integer = 0
                        ' Needs at least two rows. With rows A, B, A, the last row matches row 0
                        ' and is removed, leaving A, B, so the first occurrence of each SSID is
                        ' the one kept.
                        If dgvWiFiScan.RowCount > 1 Then
                            srcRow = dgvWiFiScan.Rows.Count - 1
                            destRow = dgvWiFiScan.Rows.Count - 1
                            ' The current last row is compared against each earlier row, bottom
                            ' up. A match removes the last row and restarts from the new last row.
                            ' Once srcRow reaches 0, the next row up is compared the same way, until
                            ' destRow reaches 0.
                            Do
                                srcRow -= 1
                                Dim _thisRow As DataGridViewRow = dgvWiFiScan.Rows(destRow)
                                If dgvWiFiScan.Rows(srcRow).Cells(intSSIDcol).Value = _thisRow.Cells(intSSIDcol).Value Then
                                    dgvWiFiScan.Rows.RemoveAt(destRow)
                                    srcRow = dgvWiFiScan.Rows.Count - 1
                                    destRow = dgvWiFiScan.Rows.Count - 1
                                End If
                                If srcRow = 0 Then
                                    destRow -= 1
                                    srcRow = destRow
                                    If destRow <= 0 Then Exit Do
                                End If
                            Loop

                        End If
                    Catch ex As Exception

                    End Try

                Else
                    MsgBox("Incorrect number of elements returned", MsgBoxStyle.Information, "Parse Scan elements")
                End If
            Else
                MsgBox("Error getting access point data." & vbNewLine & ScanText)
            End If
            '--------End Data processing----------------
        Catch ex As Exception
            Dim strEx As String = ""
            If Not IsNothing(ex.InnerException) Then
                strEx = vbNewLine & ex.InnerException.ToString
            End If
            MsgBox("Scan Error" & vbNewLine & ex.Message.ToString & strEx)
        Finally
            Try
                ' Runs on every path out of the Try, including each Exit Sub, so the module is
                ' sent out of command mode even after a failed step.
                Call RFCommandModeRF(False, _WiFiUSB_SN, strReply)

                lblWait.Visible = False
                EnableControl(True)
                ' Select stays disabled when nothing was listed, because it reads the grid's
                ' current row.
                If dgvWiFiScan.RowCount = 0 Then
                    cmdSelect.Enabled = False
                End If
            Catch ex As Exception
                Dim strEx As String = ""
                If Not IsNothing(ex.InnerException) Then
                    strEx = vbNewLine & ex.InnerException.ToString
                End If
                MsgBox("Scan Error #2" & vbNewLine & ex.Message.ToString & strEx)
            End Try


        End Try
    End Sub

    Private Sub frmScanWiFi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim theScreen As Rectangle = Screen.FromControl(Me).WorkingArea
            ' For example, a working area 1040 high and a form 300 high give 520 - 150 = 370 below
            ' the area's top.
            Me.Top = theScreen.Top + CInt((theScreen.Height / 2) - (Me.Height / 2))
            Me.Left = theScreen.Left + CInt((theScreen.Width / 2) - (Me.Width / 2))
            ' Showing and refreshing first paints the form before the scan runs on the UI thread
            ' inside Load; otherwise the form would stay hidden until the scan finished.
            Me.Show()
            Me.Refresh()
            cmdScan_Click(sender, e)
            ' No current row means the scan listed nothing, so no baseline widths are recorded.
            If IsNothing(dgvWiFiScan.CurrentRow) Then Exit Try
            dgvWiFiScan.Columns(0).Width = 160
            InitDgvSize = dgvWiFiScan.Size
            InitDgvColumn(0) = dgvWiFiScan.Columns(0).Width
            InitDgvColumn(1) = dgvWiFiScan.Columns(1).Width
            InitDgvColumn(2) = dgvWiFiScan.Columns(2).Width
        Catch ex As Exception
            Dim strEx As String = ""
            If Not IsNothing(ex.InnerException) Then
                strEx = vbNewLine & vbNewLine & "InnerException=" & vbNewLine & ex.InnerException.ToString
            End If
            MsgBox("Error in frmScanWiFi_Load. Error=" & vbNewLine & ex.Message.ToString & strEx)
        End Try
        ' Cleared at the end of Load, with or without rows. Resize events raised before then are
        ' ignored.
        FormLoading = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The flag lets the polling loop in Select stop, and DialogResult is set before Close so
        ' the caller sees Cancel.
        CancelCmd = True
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        'Set SSID from available ones displayed
        Dim bReadData() As Byte
        Dim bSendData() As Byte
        Dim u8UART As New System.Text.UTF8Encoding()
        Dim strData As String = ""
        Dim strReply As String = ""
        Dim intRSSI As Integer
        Dim intSecurity As Integer


        Try
            Call EnableControl(False)
            ' Uses the grid's current row; if there is none, the exception is reported by the
            ' Catch below.
            Dim iRowNum As Integer = dgvWiFiScan.CurrentRow.Index
            Dim strSSID As Object = dgvWiFiScan.Item(0, iRowNum).Value
            ' A value that fails to parse becomes 0, which is joined as an open access point.
            Integer.TryParse(dgvWiFiScan.Item(3, iRowNum).Value, intSecurity)

            Dim strPassWd As String = ""
            ' A password is asked for only on secured entries. An empty answer, which is also what
            ' a cancelled InputBox returns, ends at the Please enter password message.
            If intSecurity <> 0 Then
                strPassWd = InputBox("Security Password:", "Security Key - " & strSSID, _
                                                  "", -1, -1)
                Me.Refresh()
                Application.DoEvents()
            End If
            If strPassWd <> "" Or intSecurity = 0 Then

                ' Built before command mode is entered but sent only for secured entries; ReDim 3
                ' gives a four-byte reply buffer.
                bSendData = CreateCmdBArray_WiFi("PK" & strPassWd)
                ReDim bReadData(3)

                If RFCommandModeRF(True, _WiFiUSB_SN, strReply) Then
                    MsgBox("Error entering command mode." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access point")
                    Exit Sub
                End If

                ' No key is sent for an open access point.
                strData = "OK"
                If intSecurity <> 0 Then
                    If ft.SendCmdGetResult(_WiFiUSB_SN, bSendData, 3, bReadData, strReply, False) Then
                        MsgBox("Error during Security Key command." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access point")
                    End If
                    strData = u8UART.GetString(bReadData).Trim
                End If

                ' SSID, encryption code and AC follow in that order, and each must be sent and
                ' answered with OK, or the handler stops and Finally leaves command mode. Because
                ' Or does not short-circuit, the reply buffer is decoded even when the send itself
                ' failed.
                If (strData = "OK") Then
                    Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    bSendData = CreateCmdBArray_WiFi("ID" & strSSID)
                    If ft.SendCmdGetResult(_WiFiUSB_SN, bSendData, 3, bReadData, strReply, False) Or (u8UART.GetString(bReadData).Trim <> "OK") Then
                        MsgBox("Failed to set SSID." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access Point")
                        Exit Sub
                    End If

                    'The the encryption type
                    bSendData = CreateCmdBArray_WiFi("EE" & intSecurity.ToString)
                    If ft.SendCmdGetResult(_WiFiUSB_SN, bSendData, 3, bReadData, strReply, False) Or (u8UART.GetString(bReadData).Trim <> "OK") Then
                        MsgBox("Failed to set encryption." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access Point")
                        Exit Sub
                    End If

                    bSendData = CreateCmdBArray_WiFi("AC")
                    If ft.SendCmdGetResult(_WiFiUSB_SN, bSendData, 3, bReadData, strReply, False) Or (u8UART.GetString(bReadData).Trim <> "OK") Then
                        MsgBox("Failed to active new settings." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access Point")
                        Exit Sub
                    End If


                    ' Polling budget: 400 s in all, with the first 80 s as the window in which a
                    ' reply is parsed.
                    Dim tEnd As Date = Now.AddSeconds(400)
                    Dim tMid As Date = Now.AddSeconds(80)
                    Dim tStart As Date = Now
                    Dim Percent As Single
                    pbarConnection.Value = 0
                    pbarConnection.Visible = True
                    pbarConnection.Update()
                    Do
                        ' Each pass waits 200 ms and then asks for status with AI, and an ERROR
                        ' reply ends the attempt with the password hint.
                        Threading.Thread.Sleep(200)
                        If Now > tEnd Then
                            MsgBox("Timeout while attempting to connect to the access point", MsgBoxStyle.Exclamation, "Select Access Point")
                            Exit Sub
                        End If
                        strData = "123456"
                        ReDim bReadData(100)
                        bSendData = CreateCmdBArray_WiFi("AI")
                        If ft.SendCmdGetResult(_WiFiUSB_SN, bSendData, 3, bReadData, strReply, False) Then
                            MsgBox("Error with Association status command." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access Point")
                            Exit Sub
                        Else
                            strData = u8UART.GetString(bReadData).Trim
                            If strData = "ERROR" Then
                                MsgBox("Error while attempting to connect to the access point" & vbNewLine & "Check that password is correct", MsgBoxStyle.Exclamation, "Select Access Point")
                                Exit Sub
                            End If
                        End If
                        intRSSI = -1
                        ' The reply is read as hex. "0" gives 0 and ends the loop with success,
                        ' while "27" gives 39 and ends it with the join failure message below; any
                        ' other value keeps polling.
                        strData = "&H" & strData
                        ' A reply that is not hex, or any reply after tMid, makes the module leave
                        ' and re-enter command mode and pushes tMid 60 s ahead so parsing resumes.
                        ' For example, a reply at 85 s triggers a re-entry, and replies are parsed
                        ' again until about 145 s. Toggling the bar colour marks each re-entry.
                        If (IsNumeric(strData)) And (Now < tMid) Then
                            intRSSI = CInt(strData)
                        Else
                            'Failed 1st time, reset
                            RFCommandModeRF(False, WiFiUSB_SN, strReply)
                            tMid = Now.AddSeconds(60)
                            Threading.Thread.Sleep(160)
                            If RFCommandModeRF(True, _WiFiUSB_SN, strReply) Then
                                MsgBox("Error entering command mode." & vbNewLine & strReply, MsgBoxStyle.Exclamation, "Select Access point")
                                Exit Sub
                            End If
                            If pbarConnection.ForeColor = SystemColors.Highlight Then
                                pbarConnection.ForeColor = SystemColors.HighlightText
                            Else
                                pbarConnection.ForeColor = SystemColors.Highlight
                            End If
                        End If
                        ' Elapsed share of the 400 s; for example, 100 s gives 25, which is
                        ' assigned to the bar as an integer and stays below 100 before tEnd.
                        Percent = CType((Now - tStart).TotalSeconds / (tEnd - tStart).TotalSeconds, Single) * 100
                        pbarConnection.Value = Percent
                        pbarConnection.Refresh()
                        Me.Refresh()
                    Loop While (intRSSI <> 0) And (intRSSI <> 39) And Not CancelCmd
                    If intRSSI = 39 Then  'Password must be wrong
                        MsgBox("SSID was found but failed to join." & vbNewLine & _
                            "Please check that password is correct", MsgBoxStyle.Exclamation, "Select Access Point")
                        Exit Sub
                    End If

                    ' Reached when the loop ends on anything but 39; the caller reads OK from
                    ' DialogResult.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Me.Dispose()

                Else
                    MsgBox("Failed to set password.", MsgBoxStyle.Exclamation, "Select Access Point")
                    Exit Sub
                End If
            Else
                MsgBox("Please enter password.", MsgBoxStyle.Exclamation, "Select Access Point")
                Exit Sub


            End If
        Catch ex As Exception
            MsgBox("Error selecting access point" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Select access point exception")
        Finally
            ' Runs on every exit, including after the successful Close above, so controls, command
            ' mode and cursor are restored each time.
            EnableControl(True)
            pbarConnection.Visible = False
            Call RFCommandModeRF(False, WiFiUSB_SN, strReply)
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Disables all four controls during serial exchanges so another scan or select cannot start
    ''' meanwhile; the Scan handler's Finally disables Select again when the grid is empty.
    ''' </summary>
    Public Sub EnableControl(ByVal state As Boolean)
        cmdCancel.Enabled = state
        cmdScan.Enabled = state
        cmdSelect.Enabled = state
        dgvWiFiScan.Enabled = state
    End Sub
    ''' <summary>
    ''' Returns True after a failed transfer, having already shown a message and left command mode.
    ''' On success it returns False, with the untrimmed reply in strText. If an exception is raised,
    ''' a message is shown, True is returned and strText is unchanged.
    ''' </summary>
    Public Function Scan4AccessPoints(ByRef strText As String) As Boolean
        Dim cmdScan() As Byte
        Dim cmdReply() As Byte
        Dim u8UART As New System.Text.UTF8Encoding()
        Dim strMsg As String = ""
        Dim bFtdiMsg As Boolean

        Try

            ' The caller must already be in command mode, and the reply to AS is the text that
            ' cmdScan_Click splits into five-field records.
            cmdScan = CreateCmdBArray_WiFi("AS")
            ReDim cmdReply(2000)
            bFtdiMsg = ft.SendCmdGetResult(_WiFiUSB_SN, cmdScan, 2000, cmdReply, strMsg, False)
            If bFtdiMsg Then
                MsgBox("Failed Scan." & vbNewLine & strMsg, MsgBoxStyle.Exclamation, "Failed Scan for access points")
                Call RFCommandModeRF(False, _WiFiUSB_SN, strMsg)
                Return True
            End If
            ' The whole 2001-byte buffer is decoded, and callers trim the text before comparing or
            ' splitting it.
            strText = u8UART.GetString(cmdReply)
            Return False
        Catch ex As Exception
            MsgBox("Error Scan4AccessPointsError= " & ex.Message)
            Return True
        End Try
    End Function
    Private Sub frmScanWiFi_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim dChange As Single
        Try
            If FormLoading Then Exit Sub
            ' Ratio of the current grid width to the recorded one; for example, 600 against 400
            ' gives 1.5, so a 160-wide first column becomes 240.
            dChange = CType(dgvWiFiScan.Size.Width / InitDgvSize.Width, Single)

            dgvWiFiScan.Columns(0).Width = (InitDgvColumn(0) * dChange)

            dgvWiFiScan.Columns(1).Width = (InitDgvColumn(1) * dChange)
            dgvWiFiScan.Columns(2).Width = (InitDgvColumn(2) * dChange)
        Catch ex As Exception
            MsgBox("Error frmScanWiFi_ResizeError= " & ex.Message)
        End Try
    End Sub
End Class
