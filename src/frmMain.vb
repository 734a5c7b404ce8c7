Imports FTD2XX_NET
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Timers
Imports System.Threading
Imports System.Xml

Public Class frmMain
#Region "Variables and declerations"
    ''' <summary>
    ''' This starts True because building the form sets radio buttons to Checked. That can raise
    ''' CheckedChanged handlers that lead into the selection handlers before any list is filled.
    ''' </summary>
    Private Loading As Boolean = True 'flag to prevent a combobox change event from firing during the load process
    Private SelectedDefaultEdit As String
    Private SelectedDefaultPathNFile As String
    Private SelectedSettingEdit As String
    Private SelectedSettingPathNFile As String
    Private SelectedUserSettingPathNFile As String 'WiFi radio UserSettings
    Private FT_SerialNumber As String = "" 'used on FT232R specific commands
    Private dsUserSetting As New System.Data.DataSet 'dataset to house the user settings
    ''' <summary>
    ''' Filled by UpdateRowUserSettings on each read of the unit, keyed by the Command column.
    ''' </summary>
    Private strCommandResults As New System.Collections.Generic.Dictionary(Of String, String) 'this is used to house the results of the config commands.
    ''' <summary>
    ''' The combo editing control that currently carries the SelectedIndexChanged handler.
    ''' comboBoxBeingHandled records that a handler is attached.
    ''' </summary>
    Private EditingComboBox As ComboBox
    Private comboBoxBeingHandled As Boolean = False
#End Region

    ''' <summary>
    ''' Target position for swapRows: top and bottom go through reshuffleRows, while up and down
    ''' swap with the neighbouring row.
    ''' </summary>
    Public Enum mode As Integer
        top = 0
        up = 1
        down = 2
        bottom = 3
    End Enum

    ''' <summary>
    ''' Builds the XML paths under the program folder, creates any missing XML file with empty
    ''' tables, fills the Defaults and Settings selectors and hides those two tabs. A file that
    ''' cannot be created ends the application.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtProperty As New DataSet

        'Create sub directory for xml files if needed.
        If (Not System.IO.Directory.Exists(CommonPath & WiFi_XML.SubDir)) Then
            System.IO.Directory.CreateDirectory(CommonPath & WiFi_XML.SubDir)
        End If
        'Add Sub directory to path for xml filenames
        WiFi_XML.edlNetDefault_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlNetDefault_filePath
        ' Each path is rewritten in place from its own value, so this block must run only once; a
        ' second run would add the folder prefix twice.
        WiFi_XML.edlWiFiDefault_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlWiFiDefault_filePath
        WiFi_XML.edlBSNetDefault_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlBSNetDefault_filePath
        WiFi_XML.edlBSRadioDefault_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlBSRadioDefault_filePath

        WiFi_XML.edlNetSet_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlNetSet_filePath
        WiFi_XML.edlWiFiSet_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlWiFiSet_filePath
        WiFi_XML.edlBSNetSet_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlBSNetSet_filePath
        WiFi_XML.edlBSRadioSet_filePath = CommonPath & WiFi_XML.SubDir & WiFi_XML.edlBSRadioSet_filePath

        lblSetttingLoc.Text = CommonPath & WiFi_XML.SubDir

        'Check for Defaults XML files. If not found create them with empty tables. 
        If Not System.IO.File.Exists(WiFi_XML.edlNetDefault_filePath) Then
            ' Defaults files carry Description, Default, Command and HW_Version columns. The
            ' settings files below carry the columns that the USB tab reads.
            If WiFi_XML.CreateEmptyTable("edlNet", WiFi_XML.edlNetDefault_filePath, New String() {"Description", "Default", "Command", "HW_Version"}) = False Then
                End
            End If
        End If
        If Not System.IO.File.Exists(WiFi_XML.edlWiFiDefault_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlWiFi", WiFi_XML.edlWiFiDefault_filePath, New String() {"Description", "Default", "Command", "HW_Version"}) = False Then
                End
            End If
        End If
        If Not System.IO.File.Exists(WiFi_XML.edlBSNetDefault_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlBSNet", WiFi_XML.edlBSNetDefault_filePath, New String() {"Description", "Default", "Command", "HW_Version"}) = False Then
                End
            End If
        End If
        If Not System.IO.File.Exists(WiFi_XML.edlBSRadioDefault_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlBSRadio", WiFi_XML.edlBSRadioDefault_filePath, New String() {"Description", "Default", "Command", "HW_Version"}) = False Then
                End
            End If
        End If
        ''FormatDgvDefault
        ''sub was written so we could dispose of dgvDefaults at closing, this works as Me.dgvDefaults.Dispose
        If WiFi_XML.FormatDgvDefault(Me.dgvDefaults) Then
            'Only after defaults have been loaded can the default selection box be set to something other then the blank.
            Me.cboSelectDefault.Items.Clear()
            ' This list replaces the initial "Make Selection" entries. The selection handler tests
            ' for the exact text "Please Make Selection".
            Me.cboSelectDefault.Items.Add("Please Make Selection")
            Me.cboSelectDefault.Items.Add("WiFi")
            Me.cboSelectDefault.Items.Add("edlNet")

            Me.cboSelectDefault.Items.Add("Base Station")
            Me.cboSelectDefault.Refresh()
            Me.cboSelectDefault.SelectedIndex = Me.cboSelectDefault.Items.IndexOf("Please Make Selection")
        End If

        'Check for Settings XML files. if not found create them with empty tables.
        If Not System.IO.File.Exists(WiFi_XML.edlNetSet_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlNet", WiFi_XML.edlNetSet_filePath, New String() {"Description", "Value", "Command", "ComboBox", "Hex", "ReadOnly", "Hide", "IgnoreErr", "WrtOnChange", "ToolTip"}) = False Then
                End
            End If
        End If
        If Not System.IO.File.Exists(WiFi_XML.edlWiFiSet_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlWiFi", WiFi_XML.edlWiFiSet_filePath, New String() {"Description", "Value", "Command", "ComboBox", "Hex", "ReadOnly", "Hide", "IgnoreErr", "WrtOnChange", "ToolTip"}) = False Then
                End
            End If
        End If
        If Not System.IO.File.Exists(WiFi_XML.edlBSNetSet_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlBSNet", WiFi_XML.edlBSNetSet_filePath, New String() {"Description", "Value", "Command", "ComboBox", "Hex", "ReadOnly", "Hide", "IgnoreErr", "WrtOnChange", "ToolTip"}) = False Then
                End
            End If
        End If
        If Not System.IO.File.Exists(WiFi_XML.edlBSRadioSet_filePath) Then
            If WiFi_XML.CreateEmptyTable("edlBSRadio", WiFi_XML.edlBSRadioSet_filePath, New String() {"Description", "Value", "Command", "ComboBox", "Hex", "ReadOnly", "Hide", "IgnoreErr", "WrtOnChange", "ToolTip"}) = False Then
                End
            End If
        End If
        'Set up dgvSettingFields
        Dim reader As XmlReader = System.Xml.XmlReader.Create(WiFi_XML.edlWiFiDefault_filePath, New XmlReaderSettings()) 'Handle to the xml file (we could create a array of readers to each of the XML files here)
        ' dgvSettingsFields needs a table before FormatDgvSetting runs. The Settings selector
        ' later loads the chosen settings file over it.
        dtProperty.ReadXml(reader)
        reader.Close()
        Me.dgvSettingsFields.DataSource = dtProperty.Tables(0)
        'This will load the combobox with defaults and then SettingsFields array
        If WiFi_XML.FormatDgvSetting(Me.dgvSettingsFields, False) Then
            'Only after settings have been loaded can the setting selection box be set to something other then the blank.
            Me.cboSelectSettings.Items.Clear()
            Me.cboSelectSettings.Items.Add("Please Make Selection")
            Me.cboSelectSettings.Items.Add("WiFi")
            Me.cboSelectSettings.Items.Add("edlNet")
            Me.cboSelectSettings.Items.Add("Base Station")
            Me.cboSelectSettings.SelectedIndex = Me.cboSelectSettings.Items.IndexOf("Please Make Selection")
        End If

        Dim strPath As String = Application.StartupPath
        Dim htmlFile As String = Path.Combine(strPath, "intro.html")
        ' intro.html is expected next to the executable.
        WebBrowser1.Url = New Uri(Path.Combine("file://", htmlFile))

        ' Reparenting to the invisible TabCtlHidden takes these tabs out of TabControl1. Its
        ' indices stay Intro 0, Find 1, USB 2, Misc 3, and TabControl1_SelectedIndexChanged
        ' switches on those numbers.
        Me.TabPageSettings.Parent = Me.TabCtlHidden 'new to get all defaults set first
        Me.TabPageDefaults.Parent = Me.TabCtlHidden ' new needed to pick up property info on the proper fonts
        ResizeDGV(False)

        Me.Text = Me.Text & " - " & My.Application.Info.Version.ToString
        Try
            CreatRegKey_NoSNCheck()
        Catch ex As Exception
            'ignore key already exsists and continue
        End Try
        ' Cleared last, so selector events raised during load return early.
        Loading = False
    End Sub
    ''' <summary>
    ''' EndEdit commits a cell still being edited; without it, the last typed value is missing from
    ''' the table that is written. The button is shown only after a selection has set
    ''' SelectedDefaultPathNFile.
    ''' </summary>
    Private Sub cmdDefaultsSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefaultsSave.Click
        Dim dt As DataTable
        Me.dgvDefaults.EndEdit()
        dt = DirectCast(Me.dgvDefaults.DataSource, DataTable)
        Try
            dt.WriteXml(SelectedDefaultPathNFile)
        Catch ex As Exception
            MsgBox("Data cannot be saved.")
        End Try
    End Sub
    Private Function CommonPath() As String
        CommonPath = Application.StartupPath
    End Function

    ''' <summary>
    ''' The new-row placeholder cannot be removed, so it is skipped. Delete is disabled once only
    ''' the placeholder is left (RowCount 1).
    ''' </summary>
    Private Sub cmdDefaultsDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefaultsDelete.Click
        Try
            If IsNothing(Me.dgvDefaults.CurrentRow) OrElse Me.dgvDefaults.CurrentRow.IsNewRow Then
                'do nothing 
            Else
                ' The bound row is deleted from its table; under Mono, Rows.Remove leaves it there.
                CType(Me.dgvDefaults.CurrentRow.DataBoundItem, DataRowView).Delete()
            End If
            If Me.dgvDefaults.RowCount > 1 Then
                Me.cmdDefaultsDelete.Enabled = True
            Else
                Me.cmdDefaultsDelete.Enabled = False
            End If
        Catch ex As Exception
            'error deleting row from datagrid 
        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen defaults XML into dgvDefaults. The first real choice also removes the
    ''' placeholder and shows the editing buttons. For Base Station, the option buttons pick the
    ''' Ethernet or Radio file, and changing them re-runs this handler.
    ''' </summary>
    Private Sub cboSelectDefault_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectDefault.SelectedIndexChanged
        Dim ds As New DataSet
        If Loading Then Exit Sub

        ds.Clear()
        Dim selected As String = CStr(Me.cboSelectDefault.SelectedItem)
        If Me.cboSelectDefault.Items.IndexOf("Please Make Selection") >= 0 Then
            'It is assumed the combobox was filled in when formload added initial form. 
            Me.cboSelectDefault.Items.Clear()
            Me.cboSelectDefault.Items.Add("WiFi")
            Me.cboSelectDefault.Items.Add("edlNet")
            Me.cboSelectDefault.Items.Add("Base Station")
            Me.cboSelectDefault.Refresh()
            ' Clearing the list and reselecting by text re-enters this handler. The inner run
            ' finds no placeholder and loads the file, then this run continues and loads it as
            ' well.
            Me.cboSelectDefault.SelectedIndex = Me.cboSelectDefault.Items.IndexOf(selected)
            'Time to fill on set visible and the box so the end user can edit using the dgv
            Me.dgvDefaults.Visible = True
            Me.cmdDefaultsDelete.Visible = True
            Me.cmdDefaultsSave.Visible = True
            Me.cmdTop_Defaults.Visible = True
            Me.cmdUp_Defaults.Visible = True
            Me.cmdDown_Defaults.Visible = True
            Me.cmdBottom_Defaults.Visible = True
            'The next two calls to format the dgv and add/delete buttons will be made later in this sub.
        End If
        Me.optBSNetDefault.Visible = False
        Me.optBSRadioDefault.Visible = False

        SelectedDefaultEdit = selected
        Select Case SelectedDefaultEdit
            Case "WiFi"
                SelectedDefaultPathNFile = WiFi_XML.edlWiFiDefault_filePath
            Case "edlNet"
                SelectedDefaultPathNFile = WiFi_XML.edlNetDefault_filePath
            Case "Base Station"
                Me.optBSNetDefault.Visible = True
                Me.optBSRadioDefault.Visible = True
                If Me.optBSNetDefault.Checked = True Then
                    SelectedDefaultPathNFile = WiFi_XML.edlBSNetDefault_filePath
                Else
                    SelectedDefaultPathNFile = WiFi_XML.edlBSRadioDefault_filePath
                End If
        End Select

        Dim reader As XmlReader = System.Xml.XmlReader.Create(SelectedDefaultPathNFile, New XmlReaderSettings())
        ds.ReadXml(reader)
        reader.Close()
        Me.dgvDefaults.DataSource = ds.Tables(0)

        ' End exits the whole application when the file cannot be formatted.
        If WiFi_XML.FormatDgvDefault(Me.dgvDefaults) Then
        Else
            'exit on xml file error. 
            End
        End If
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.cboSelectDefault.SelectedIndex = Me.cboSelectDefault.Items.IndexOf("WiFi")
    End Sub

    ''' <summary>
    ''' Close runs FormClosing first, then End stops the process.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Me.Close()
        End
    End Sub

    Private Sub lblSetttingLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSetttingLoc.Click
        Process.Start("explorer.exe", CommonPath() & WiFi_XML.SubDir)
    End Sub

    ''' <summary>
    ''' Handles the USB tab's Refresh button and is also called whenever the USB tab is selected. At
    ''' the end only Refresh and the device list are re-enabled; the other buttons wait for a device
    ''' selection.
    ''' </summary>
    Private Sub cmdScan4USBDevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScan4USBDevices.Click
        Dim Usb_Count As Integer
        Try
            Dim ErrDescription As String
            Dim i As Integer
            ErrDescription = ""
            Me.cmdScan4USBDevices.Enabled = False
            Me.cboDeviceSelectUserSet.Enabled = False
            Me.cmdRestoreDefaultSettings.Enabled = False
            Me.cmdScan4USBDevices.Refresh()
            Me.cboDeviceSelectUserSet.Refresh()
            'Scan for available devices.
            If ft.getNumOfDevices(Usb_Count, ErrDescription) Then
                MsgBox(ErrDescription)
                Exit Sub
            End If
            If ft.GetListOfDevices(ErrDescription) Then
                MsgBox(ErrDescription & vbCrLf & "This error will occur if no supported devices are attached.")
                Exit Sub
            End If

            Me.cboDeviceSelectUserSet.Items.Clear()
            Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj("Please Make Selection", "0", 0, USB_Obj.LgrTypes.none, False))

            ' The WiFi, edlNet and Base Station PIDs give the type directly. For Default_PID the type
            ' comes from the USB description text, and a device with that PID and any other
            ' description is not listed.
            For i = 0 To UBound(ft.PIDs)
                'Checking if PID is present and if so what type.
                'Also getting SN for later use.
                Select Case ft.PIDs(i)
                    Case Is = USB_Obj.WiFi_PID
                        Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.WiFi, False))
                    Case Is = USB_Obj.edlNet_PID
                        Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.edlNet, False))
                    Case Is = USB_Obj.BaseStation_PID
                        Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.BaseStation, False))
                    Case Is = USB_Obj.Default_PID
                        Select Case ft.Descriptions(i)
                            Case Is = "Marathon edlWiFi"
                                Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.WiFi, False))
                            Case Is = "Marathon edlNet"
                                Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.edlNet, False))
                            Case Is = "Marathon Base Station"
                                Me.cboDeviceSelectUserSet.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.BaseStation, False))
                        End Select
                End Select
            Next
            ' Loading stops the placeholder selection from starting a device read.
            Loading = True
            Me.cboDeviceSelectUserSet.SelectedIndex = 0
            Loading = False
            If Me.cboDeviceSelectUserSet.Items.Count < 1 Then
                'This section should never be executed keep as a safeguard
                MsgBox("Marathon edlWiFI not found")
                Exit Sub
            End If
            ' With exactly one device besides the placeholder, it is selected automatically.
            ' Loading is False again, so this runs the device read.
            If Me.cboDeviceSelectUserSet.Items.Count = 2 Then
                Me.Refresh()
                Me.cboDeviceSelectUserSet.SelectedIndex = 1
            End If

        Catch ex As Exception
            MsgBox("Error listing the USB devices." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "USB devices")

        Finally
            Me.cmdScan4USBDevices.Enabled = True
            Me.cboDeviceSelectUserSet.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Loads the settings XML for the chosen device type and, for a base station, drives CBUS for
    ''' the Ethernet or radio path. It then reads every setting from the unit into dgvUserSettings.
    ''' optConnectOne_CheckedChanged also re-runs it.
    ''' </summary>
    Private Sub cboDeviceSelectUserSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDeviceSelectUserSet.SelectedIndexChanged
        'load the spin boxes
        Dim i As Integer
        i = Me.cboDeviceSelectUserSet.SelectedIndex
        Dim _lgrType As USB_Obj.LgrTypes
        Dim RadioOrNet As Byte

        If Loading Then
            Exit Sub
        End If
        If CBool(Me.cboDeviceSelectUserSet.Items(0).description = "Please Make Selection" And Me.cboDeviceSelectUserSet.SelectedIndex = 0) Then
            Exit Sub
        End If
        Try
            Cursor.Current = Cursors.WaitCursor
            EnableControlsUserSettings(False)

            If Me.cboDeviceSelectUserSet.Items(0).description = "Please Make Selection" Then
                If Me.cboDeviceSelectUserSet.SelectedIndex = 0 Then
                    'nothing to do yet as default selection was made. 
                    Exit Sub
                Else
                    'now that user has selected, need to remove the default selection ability, then enable the buttons.
                    ' Loading keeps a selection change raised by the removal itself from re-entering.
                    Loading = True
                    Me.cboDeviceSelectUserSet.Items.RemoveAt(0)
                    Me.cboDeviceSelectUserSet.SelectedIndex = -1
                    Loading = False
                    Me.cboDeviceSelectUserSet.Refresh()
                    ' i was captured before the placeholder was removed, so i - 1 keeps the same
                    ' device selected. Setting SelectedIndex re-enters this handler: the inner
                    ' call finds no placeholder and loads the device, then this call carries on
                    ' and loads it again.
                    Me.cboDeviceSelectUserSet.SelectedIndex = i - 1
                    Me.cmdWriteUser.Visible = True
                    Me.cmdRestoreDefaultSettings.Visible = True
                    Me.cmdWiFiScan.Visible = True
                End If
            End If
            'we will only get here if a legitimate choice is made 
            'Find USB device and then decide on settings to load
            _lgrType = CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType

            Select Case _lgrType
                Case USB_Obj.LgrTypes.WiFi
                    SelectedUserSettingPathNFile = WiFi_XML.edlWiFiSet_filePath
                    Me.cmdWiFiScan.Visible = True
                    Me.cmdResetUnit.Visible = False
                    Call ResizeDGV(False)
                Case USB_Obj.LgrTypes.edlNet
                    SelectedUserSettingPathNFile = WiFi_XML.edlNetSet_filePath
                    Me.cmdWiFiScan.Visible = False
                    Me.cmdResetUnit.Visible = True
                    Call ResizeDGV(False)
                Case USB_Obj.LgrTypes.BaseStation
                    ' A base station uses CBUS &HF1 for the Ethernet path and &HF0 for the XTend
                    ' radio. Changing optConnectOne re-runs this handler, so CBUS is driven again
                    ' on every switch.
                    If Me.optConnectOne.Checked Then
                        'power down XTend so settings will be as edlNet. 
                        SelectedUserSettingPathNFile = WiFi_XML.edlBSNetSet_filePath
                        RadioOrNet = &HF1
                        ft.SetCBUS(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, RadioOrNet)
                    Else
                        SelectedUserSettingPathNFile = WiFi_XML.edlBSRadioSet_filePath
                        'Power up XTend for radio commands
                        RadioOrNet = &HF0
                        ft.SetCBUS(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, RadioOrNet)
                    End If
                    Me.cmdWiFiScan.Visible = False
                    Me.cmdResetUnit.Visible = True


                    Call ResizeDGV(True)
            End Select

            'opening dataset file select settings commands.

            'deleting for when application is left open and the user is changing between
            dsUserSetting.Clear()
            ' Reset drops the previous file's tables and columns, so ReadXml builds a fresh schema
            ' from the newly selected file instead of merging into the old one.
            dsUserSetting.Reset()

            Using reader As XmlReader = System.Xml.XmlReader.Create(SelectedUserSettingPathNFile, New XmlReaderSettings())
                dsUserSetting.ReadXml(reader)
                reader.Close()
            End Using

            ' Only the first table of the file is used.
            Me.dgvUserSettings.DataSource = dsUserSetting.Tables(0)
            Me.dgvUserSettings.Refresh()

            If FormatDgvSetting(Me.dgvUserSettings, False) Then
            End If

            'setting up tool tips in dgv
            Dim ErrorMessage As String = ""
            Call ft.InitDevice(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, ErrorMessage)
            ' Rows.Count - 2 stops before the grid's trailing new-row placeholder. Grid row N is
            ' taken to be table row N. A blank or missing ToolTip falls back to the text in the
            ' row's first cell.
            For RowIter As Integer = 0 To (Me.dgvUserSettings.Rows.Count - 2)
                For ColIter As Integer = 0 To (Me.dgvUserSettings.Columns.Count - 1)

                    If IsNothing(dsUserSetting.Tables(0).Rows(RowIter).Item("ToolTip")) Then
                        dgvUserSettings.Rows(RowIter).Cells(ColIter).ToolTipText = _
                        dgvUserSettings.Rows(RowIter).Cells(0).Value.ToString
                    ElseIf IsDBNull(dsUserSetting.Tables(0).Rows(RowIter).Item("ToolTip")) Then
                        dgvUserSettings.Rows(RowIter).Cells(ColIter).ToolTipText = _
                        dgvUserSettings.Rows(RowIter).Cells(0).Value.ToString
                    ElseIf dsUserSetting.Tables(0).Rows(RowIter).Item("ToolTip") = "" Then
                        dgvUserSettings.Rows(RowIter).Cells(ColIter).ToolTipText = _
                        dgvUserSettings.Rows(RowIter).Cells(0).Value.ToString
                    Else
                        dgvUserSettings.Rows(RowIter).Cells(ColIter).ToolTipText = _
                        dsUserSetting.Tables(0).Rows(RowIter).Item("ToolTip").ToString
                    End If
                Next
            Next

            Me.dgvUserSettings.Visible = True

            'setting up scroll bars for display
            Me.dgvUserSettings.ScrollBars = ScrollBars.None

            ' Reads the current values from the unit. This also fills strCommandResults, which
            ' cmdWriteUser_Click relies on for WrtOnChange rows.
            Me.updateUserSettings()

            Me.dgvUserSettings.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Select USB device")
        Finally
            EnableControlsUserSettings(True)
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' This sub is used to close the resource files and to clean up the data that the object maintains in memory - at end of program.
        ' GC will happen anyway but at this point it is easier to kill these resources here.
        Me.dgvDefaults.Dispose()
        ft = Nothing
    End Sub

    ''' <summary>
    ''' Mirror of cboSelectDefault_SelectedIndexChanged for the settings XML files shown in
    ''' dgvSettingsFields.
    ''' </summary>
    Private Sub cboSelectSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectSettings.SelectedIndexChanged
        Dim ds As New DataSet
        If Loading Then Exit Sub

        ds.Clear()
        Dim selected As String = CStr(Me.cboSelectSettings.SelectedItem)
        If Me.cboSelectSettings.Items.IndexOf("Please Make Selection") >= 0 Then
            'It is assumed the combobox was filled in when formload added initial form. 
            Me.cboSelectSettings.Items.Clear()
            Me.cboSelectSettings.Items.Add("WiFi")
            Me.cboSelectSettings.Items.Add("edlNet")
            Me.cboSelectSettings.Items.Add("Base Station")
            Me.cboSelectSettings.Refresh()
            Me.cboSelectSettings.SelectedIndex = Me.cboSelectSettings.Items.IndexOf(selected)
            'Time to fill on set visible and the box so the end user can edit using the dgv
            Me.dgvSettingsFields.Visible = True
            Me.cmdSettingsDelete.Visible = True
            Me.cmdSettingsSave.Visible = True
            Me.cmdTop_Settings.Visible = True
            Me.cmdUp_Settings.Visible = True
            Me.cmdDown_Settings.Visible = True
            Me.cmdBottom_Settings.Visible = True
            'The next two calls to format the dgv and add/delete buttons will be made later in this sub.
        End If

        SelectedSettingEdit = selected
        'Set Radio Button Visiblity.
        Me.optBSNetSettings.Visible = False
        Me.optBSRadioSettings.Visible = False

        Select Case SelectedSettingEdit
            Case "WiFi"
                SelectedSettingPathNFile = WiFi_XML.edlWiFiSet_filePath
            Case "edlNet"
                SelectedSettingPathNFile = WiFi_XML.edlNetSet_filePath
            Case "Base Station"
                Me.optBSNetSettings.Visible = True
                Me.optBSRadioSettings.Visible = True
                If Me.optBSNetSettings.Checked = True Then
                    SelectedSettingPathNFile = WiFi_XML.edlBSNetSet_filePath
                Else
                    SelectedSettingPathNFile = WiFi_XML.edlBSRadioSet_filePath
                End If
        End Select

        Dim reader As XmlReader = System.Xml.XmlReader.Create(SelectedSettingPathNFile, New XmlReaderSettings())
        ds.ReadXml(reader)
        reader.Close()
        Me.dgvSettingsFields.DataSource = ds.Tables(0)

        If WiFi_XML.FormatDgvSetting(Me.dgvSettingsFields, True) Then
        Else
            'exit on xml file error. 
            End
        End If
    End Sub

    ''' <summary>
    ''' Same as the defaults save: commit the pending edit, then write the bound table to the
    ''' selected settings file.
    ''' </summary>
    Private Sub cmdSettingsSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettingsSave.Click
        Dim dt As DataTable
        Me.dgvSettingsFields.EndEdit()
        dt = DirectCast(Me.dgvSettingsFields.DataSource, DataTable)
        Try
            dt.WriteXml(SelectedSettingPathNFile)
        Catch ex As Exception
            MsgBox("Data cannot be saved.")
        End Try
    End Sub

    Private Sub cmdSettingsDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettingsDelete.Click
        Try
            If IsNothing(Me.dgvSettingsFields.CurrentRow) OrElse Me.dgvSettingsFields.CurrentRow.IsNewRow Then
                'do nothing 
            Else
                ' The bound row is deleted from its table; under Mono, Rows.Remove leaves it there.
                CType(Me.dgvSettingsFields.CurrentRow.DataBoundItem, DataRowView).Delete()
            End If
            If Me.dgvSettingsFields.RowCount > 1 Then
                Me.cmdSettingsDelete.Enabled = True
            Else
                Me.cmdSettingsDelete.Enabled = False
            End If
        Catch ex As Exception
            'error deleting row from datagrid 
        End Try
    End Sub

    ''' <summary>
    ''' After frmScanWiFi closes with anything but Cancel, polls the module until it reports an IP
    ''' address other than 0.0.0.0. It then activates the new settings and re-reads the grid.
    ''' </summary>
    Private Sub cmdWiFiScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWiFiScan.Click
        'get list of SSIDs available in area.
        Dim ErrDescription As String = ""
        Try
            EnableControlsUserSettings(False)
            frmScanWiFi.WiFiUSB_SN = CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN
            If frmScanWiFi.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            'do this only if load is complete. 
            Cursor.Current = Cursors.WaitCursor
            'Show form with message that 20 seconds are needed for DHCP.
            frmStatus.lblStatus.Text = "Waiting for IP Address"
            frmStatus.Show()
            Me.Refresh()
            frmStatus.Refresh()
            ' A 44 s deadline with a 200 ms pause per pass allows at most 220 passes. There are
            ' fewer in practice, since each pass also waits on the device.
            Dim Timeout As Date = Now.AddSeconds(44)
            Dim ts As New UTF8Encoding
            Dim bWrote As Boolean
            Dim Cmd(), ByteResults() As Byte
            Dim strAT_ID As String
            Do
                System.Threading.Thread.Sleep(200)
                'Force a read of MY command i.e. the IP Address to make sure that DHCP is complete. 
                'Put module in command mode to read MY command 
                RFCommandModeRF(True, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, ErrDescription)
                ' The buffer is reallocated each pass, so a shorter reply does not keep bytes of
                ' the previous one.
                ReDim ByteResults(100)
                Cmd = CreateCmdBArray_WiFi("MY")
                bWrote = ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, Cmd, 3, ByteResults, ErrDescription, False)
                'Take module out of command mode to confirm that upon next read the IP is different. 
                RFCommandModeRF(False, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, ErrDescription)
                strAT_ID = ts.GetString(ByteResults).Trim
            Loop Until (strAT_ID <> "0.0.0.0" And System.Net.IPAddress.TryParse(strAT_ID, Nothing)) Or Now > Timeout
            frmStatus.Close()
            ' The loop ends on either condition, so both are tested again. Settings are activated
            ' only when an address arrived before the deadline.
            If Now < Timeout And strAT_ID <> "0.0.0.0" Then
                Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                    Case USB_Obj.LgrTypes.WiFi
                        System.Threading.Thread.Sleep(222)
                        RFCommandModeRF(True, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, ErrDescription)
                        ActivateNewSettings_WiFi(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
                        RFCommandModeRF(False, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, ErrDescription)

                        System.Threading.Thread.Sleep(1000)
                End Select
            End If
            updateUserSettings()

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            frmStatus.Close()
            Cursor.Current = Cursors.Default
            MsgBox("Error joining the access point." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Scan WiFi")
        Finally
            EnableControlsUserSettings(True)
        End Try
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim AddrNum As Integer
        Select Case Me.TabControl1.SelectedIndex
            Case 1 'setup page
                ' UpdateAddrMask's Finally sets its result to False on every path, so this block
                ' always runs and AddrNum decides. AddrNum is the loop index left by the last
                ' IP-enabled adapter, or 0 when none was found.
                If Not UpdateAddrMask(AddrNum) Then
                    'mod level did not display message for user.
                    If AddrNum = 0 Then
                        Me.discovermac.Enabled = False
                        Me.lblMAC.Text = ""
                        'no network connections 
                        Me.lblNoNetwork.Visible = True
                        Me.cboAddress.Items.Clear()
                        Me.cboAddress.Text = ""
                        Me.txtMask.Text = ""
                    Else
                        Me.lblNoNetwork.Visible = False
                        Me.discovermac.Enabled = True
                        ' This raises cboAddress_SelectedIndexChanged, which fills the mask and
                        ' MAC.
                        Me.cboAddress.SelectedIndex = 0
                    End If

                End If
            Case 2 'usb tab for CT units
                'Scan for USB devices and load combobox_UserSettings.
                Me.cmdScan4USBDevices_Click(sender, e)
            Case 3 'usb tab for Net module
                Me.cmdScan4USB2Convert_Click(sender, e)
        End Select

    End Sub
    ''' <summary>
    ''' Writes each row of dsUserSetting to the unit in command mode, skipping ReadOnly rows and
    ''' unchanged WrtOnChange rows. It then reads everything back so the grid shows what the unit
    ''' holds.
    ''' </summary>
    Private Sub cmdWriteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWriteUser.Click

        Dim rowCounter As Integer = 0
        Dim errDescription As String = ""
        Try
            Cursor.Current = Cursors.WaitCursor
            'disable or enable controls
            EnableControlsUserSettings(False)
            'Determine logger type and put respective setting in command mode
            If RFCommandMode(True, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, errDescription, Me.optRadio.Checked) Then
                MsgBox("Failed to enter command mode." & vbCrLf & errDescription, MsgBoxStyle.Exclamation, "Write out settings")
                Exit Sub
            End If

            'Loop through settings in Files opened earlier to begin writing to Maxstream module
            For Each dr As DataRow In dsUserSetting.Tables(0).Rows
                ' Rows are sent in table order, which is the order of the XML file.
                Dim c1 As String = Convert.ToString(dr.Item("Command")).Trim
                Dim c2 As String = Convert.ToString(dr.Item("Value")).Trim
                Dim c2Int As Integer
                If IsDBNull(dr.Item("Hex")) Then
                    'do nothing name was already set to checked in the dataset
                Else
                    'determine if value should be expected as a hex value. 
                    If dr.Item("Hex") = "Y" Or dr.Item("Hex") = "Yes" Then
                        'convert value to hex.
                        If IsNumeric(c2) Then
                            ' Hex rows are edited in decimal and sent in hex, the reverse of
                            ' UpdateRowUserSettings: "255" goes out as "FF". Non-numeric text is
                            ' sent as typed.
                            c2Int = CInt(c2)
                            c2 = Hex(c2Int)
                        End If

                    End If
                End If
                ' ReadOnly and WrtOnChange are both read by column name; frmMain_Load creates every
                ' settings file with both columns.
                Dim bolReadOnly As Boolean = False
                If Not IsDBNull(dr.Item("ReadOnly")) Then
                    If dr.Item("ReadOnly") = "Y" Or dr.Item("ReadOnly") = "Yes" Then
                        bolReadOnly = True 'skipping this setting since it is Read only. 
                    End If
                End If
                'setting not signified as "skip" process this line.  Commands will be setting and non-setting
                If Not IsDBNull(dr.Item("WrtOnChange")) Then
                    ' A WrtOnChange row is written only when it differs from what
                    ' updateUserSettings last read. A command missing from strCommandResults is
                    ' not written at all, whether its read failed or was skipped through
                    ' IgnoreErr.
                    If dr.Item("WrtOnChange") = "Y" Or dr.Item("WrtOnChange") = "Yes" Then
                        'only write the setting if it differs from the value read from the unit. 
                        If strCommandResults.ContainsKey(c1) Then
                            Dim lgrValue As String = strCommandResults.Item(c1)
                            If c2 = lgrValue Then
                                bolReadOnly = True
                            End If
                        Else
                            bolReadOnly = True 'probably could Not read command so don't try to write it out. 
                        End If
                    End If
                End If
                ' A failure on one row stops the loop, and the rows after it are not sent. The
                ' Finally still takes the unit out of command mode.
                If Not bolReadOnly Then 'write out value to logger/rf module
                    ''*the sub that is called will handle the right way to write to module (ie WiFI vs edlNet) 
                    Dim UserValue As String = ""
                    Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                        Case USB_Obj.LgrTypes.WiFi
                            If WriteOut2Maxstream(dr, c1, c2, UserValue, rowCounter) Then
                                'on error
                                Exit Sub
                            End If
                        Case USB_Obj.LgrTypes.edlNet
                            If WriteOut2ConnectOne(dr, c1, c2, UserValue) Then
                                'on error
                                Exit Sub
                            End If
                        Case USB_Obj.LgrTypes.BaseStation
                            If Me.optConnectOne.Checked Then
                                If WriteOut2ConnectOne(dr, c1, c2, UserValue) Then
                                    'on error
                                    Exit Sub
                                End If
                            Else
                                If WriteOut2Maxstream(dr, c1, c2, UserValue, rowCounter) Then
                                    'on error
                                    Exit Sub
                                End If
                            End If
                    End Select
                End If
                ' rowCounter also advances for skipped rows, so it always equals the grid row
                ' index that WriteOut2Maxstream colours.
                rowCounter = rowCounter + 1
            Next
            'final reset of module so that settings take hold.
            Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                Case USB_Obj.LgrTypes.WiFi
                    'ActivateNewSetting and go into normal mode
                    ActivateNewSettings_WiFi(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
            End Select
            updateUserSettings(False)
            'in write settings read the value that was actually written out versus what is in the dataset of settings for display to the user
        Catch ex As Exception
            MsgBox("Error writing out settings" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Write out user settings")
        Finally
            'take unit out of configure mode
            RFCommandMode(False, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, errDescription, Me.optRadio.Checked)
            Cursor.Current = Cursors.Default
            EnableControlsUserSettings(True)
        End Try

    End Sub

    'Write out user setting to WiFI or Base Station setting as edlNet
    Public Function WriteOut2Maxstream(ByVal dr As DataRow, ByVal c1 As String, ByVal c2 As String, ByRef errDesc As String, ByRef pointer As Integer, Optional Update_dgv As Boolean = True, Optional ByRef StrResult As String = "") As Object
        'Write out user setting to WiFI or Base Station setting
        WriteOut2Maxstream = False
        Dim strCommand As String
        Dim RcvBuffer(), SendCmd() As Byte
        Dim ts As UTF8Encoding
        'build Command to send. 
        strCommand = "AT" & c1 & c2 & vbCr
        ts = New UTF8Encoding
        SendCmd = ts.GetBytes(strCommand)
        ' ReDim gives a new zeroed 101-byte buffer (indices 0 to 100), so nothing of an earlier
        ' reply is left in it.
        ReDim RcvBuffer(100) 'clear out buffer
        'Send Command 
        If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, errDesc, False) Then
            'error sending command.
            MsgBox("Error sending command:" & vbCrLf & "Value= " & Convert.ToString(dr.Item("Description")).Trim & vbCrLf & "Command= " & strCommand & vbCrLf & errDesc, MsgBoxStyle.Exclamation, "Write Out User Settings")
            Return True 'on error
        End If
        'verify that response is not an error. 
        Dim StrCommandResult As String = ts.GetString(RcvBuffer).Trim
        StrResult = StrCommandResult 'set result of the command being sent out for parsing by calling function
        ' The cell colour is reset first so a PeachPuff mark from an earlier write does not
        ' linger. An ignored ERROR marks it PeachPuff again.
        If Update_dgv Then
            'Update settings that are stored in dgv. 
            Me.dgvUserSettings.Item(GetColNumByName("Value", Me.dgvUserSettings), pointer).Style.BackColor = Color.Empty
            'we are looking to set a setting not just do a character to use control commands.
            If StrCommandResult = "ERROR" Then
                'response is an error. 
                Dim strMsg As String
                Dim bIgnoreError As Boolean = False
                If Not IsDBNull(dr.Item("IgnoreErr")) Then
                    If dr.Item("IgnoreErr") = "Y" Or dr.Item("IgnoreErr") = "Yes" Then
                        bIgnoreError = True
                    End If
                End If
                If bIgnoreError Then
                    Me.dgvUserSettings.Item(GetColNumByName("Value", Me.dgvUserSettings), pointer).Style.BackColor = Color.PeachPuff
                Else
                    strMsg = "Error writing out settings:" & vbCrLf & "Value= " & Convert.ToString(dr.Item("Description")).Trim & vbCrLf & "Command= " & strCommand
                    MsgBox(strMsg, MsgBoxStyle.Exclamation, "Write Out User Settings")
                    Return True 'on Error
                End If
            End If
        Else
            If StrCommandResult = "ERROR" Then
                Dim strMsg As String
                strMsg = "Error writing out settings:" & vbCrLf & "Value= " & Convert.ToString(dr.Item("Description")).Trim & vbCrLf & "Command= " & strCommand
                MsgBox(strMsg, MsgBoxStyle.Exclamation, "Write Out User Settings")
                Return True 'on error
            End If
        End If
    End Function
    'Write out user setting to connect one or base station as edlNet. 
    Public Function WriteOut2ConnectOne(ByVal dr As DataRow, ByVal c1 As String, ByVal c2 As String, ByRef errDesc As String) As Object
        Dim RcvBuffer(), SendCmd() As Byte
        Dim ts As UTF8Encoding
        Dim strCommand As String
        'build Command to send. 
        WriteOut2ConnectOne = False
        Dim i As Integer
        strCommand = "AT+I" & c1 & "=" & c2 & vbCr
        ts = New UTF8Encoding
        SendCmd = ts.GetBytes(strCommand)
        ReDim RcvBuffer(100) 'clear out buffer
        'Send Command 
        If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, errDesc, False) Then
            'error sending command.
            MsgBox("Error sending command:" & vbCrLf & "Value= " & Convert.ToString(dr.Item("Description")).Trim & vbCrLf & "Command= " & strCommand & vbCrLf & errDesc, MsgBoxStyle.Exclamation, "Write Out User Settings")
            Return True 'On error 
        End If
        'verify that response is not an error. 
        Dim StrCommandResult As String = ts.GetString(RcvBuffer).Trim
        If InStr(StrCommandResult, "I/ERROR") Then
            i = InStr(StrCommandResult, "I/ERROR")
            MsgBox("Error writing out settings:" & vbCrLf & "Value= " & Convert.ToString(dr.Item("Description")).Trim & vbCrLf & "Command= " & strCommand & vbCrLf & Mid(StrCommandResult, i), MsgBoxStyle.Exclamation, "Write Out User Settings")
            Return True 'On error 
        End If
    End Function
    'Read each output for logger. 
    Public Function updateUserSettings(Optional PutInCmdMode As Boolean = True, Optional ExitCmdMode As Boolean = True, Optional ReportError As Boolean = True) As Object
        'Put module into command mode
        'For each row read in the value of each attribute
        Dim c1 As String
        Dim errDescription As String = ""
        ' True means failure and becomes False only after every row was read. Exit Function inside
        ' the Try still runs the Finally, so command mode is left on every return when ExitCmdMode
        ' is True. ReportError False silences only this method's own message boxes; it is used
        ' while polling a restarting module.
        updateUserSettings = True
        Dim debugValue As String
        Dim rowDataDescriptionPointer As Integer
        Try
            If PutInCmdMode Then
                If RFCommandMode(True, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, errDescription, Me.optRadio.Checked) Then
                    If ReportError Then
                        MsgBox("Failed to enter command mode." & vbCrLf & errDescription, MsgBoxStyle.Exclamation, "UpdateUserSettings")
                    End If
                    Exit Function
                End If
            End If
            'process is one setting for every row. 

            strCommandResults.Clear()
            For Each dr As DataRow In dsUserSetting.Tables(0).Rows
                'get received value from 
                c1 = Convert.ToString(dr.Item("Command"))

                debugValue = ""

                Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                    Case USB_Obj.LgrTypes.WiFi
                        If RetriveEdlRadioSettings(dr, c1, rowDataDescriptionPointer, debugValue) Then Exit Function
                    Case USB_Obj.LgrTypes.edlNet
                        If RetriveEdlNetSettings(dr, c1, rowDataDescriptionPointer, debugValue) Then Exit Function
                    Case USB_Obj.LgrTypes.BaseStation
                        If Me.optConnectOne.Checked Then
                            If RetriveEdlNetSettings(dr, c1, rowDataDescriptionPointer, debugValue) Then Exit Function
                        Else
                            If RetriveEdlRadioSettings(dr, c1, rowDataDescriptionPointer, debugValue) Then Exit Function
                        End If
                End Select

                ' Counts every row, so it matches the grid row index used by
                ' UpdateRowUserSettings.
                rowDataDescriptionPointer += 1
            Next
            updateUserSettings = False
        Catch ex As Exception
            If ReportError Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "updateUserSettings")
            End If
        Finally
            If ExitCmdMode Then 'set to false on a restore to defaults,
                'take module out of command mode
                RFCommandMode(False, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, errDescription, Me.optRadio.Checked)
            End If
        End Try


    End Function

    Private Sub dgvUserSettings_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvUserSettings.EditingControlShowing
        Dim row As String
        Try
            row = Me.dgvUserSettings.CurrentRow.Index.ToString
            ' The grid reuses one editing control per column type. The handler is therefore
            ' attached each time editing starts and detached in CellValidating; without the
            ' detach, the same control would gain one more handler per edit.
            EditingComboBox = TryCast(e.Control, ComboBox)
            If Not (EditingComboBox Is Nothing) Then
                AddHandler EditingComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                comboBoxBeingHandled = True
            End If
        Catch ex As Exception
            MsgBox("Error dgvUserSettings_EditingControlShowing1" & vbCrLf & ex.Message)
        End Try

    End Sub
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        EditingComboBox = DirectCast(sender, ComboBox)
    End Sub

    Private Sub dgvUserSettings_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvUserSettings.CellValidating
        If dgvUserSettings.Rows(e.RowIndex).IsNewRow Then Return

        ' EditingComboBox is Nothing until a combo cell has been edited, so the handler is detached
        ' only after one was attached.
        If comboBoxBeingHandled Then

            RemoveHandler EditingComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            comboBoxBeingHandled = False
        End If
    End Sub
    ''' <summary>
    ''' Done is included, so the form cannot be closed through it while a device transfer runs.
    ''' Every caller that passes False re-enables the controls in a Finally.
    ''' </summary>
    Public Sub EnableControlsUserSettings(ByVal State As Boolean)
        Me.cmdScan4USBDevices.Enabled = State
        Me.cboDeviceSelectUserSet.Enabled = State
        Me.cmdRestoreDefaultSettings.Enabled = State
        Me.cmdWiFiScan.Enabled = State
        Me.cmdWriteUser.Enabled = State
        Me.dgvUserSettings.Enabled = State
        Me.cmdResetUnit.Enabled = State
        Me.cmdDone.Enabled = State
    End Sub
    ''' <summary>
    ''' Writes every row of the defaults XML for the device type to the unit in one command-mode
    ''' session, then makes the settings take effect. WiFi units are activated, restarted and
    ''' re-read, edlNet units are reset, and a base station radio gets ATWR.
    ''' </summary>
    Private Sub cmdRestoreDefaultSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestoreDefaultSettings.Click
        'Loop around xml file same as default to write settings.
        Dim StrResult As String
        Dim ErrDescription As String = ""
        Dim c1 As String
        Dim c2 As String
        Dim c2_HW_Version As String
        Dim RowIndex As Integer = 0
        Dim xtend_response As String = ""
        Dim Unit_HW_Version As Integer = 0
        Try
            Dim defaultSettingsPath As String = ""
            Dim ds As New System.Data.DataSet
            Dim HW_Version_Comp As Integer
            Cursor.Current = Cursors.WaitCursor
            'disable or enable controls
            EnableControlsUserSettings(False)

            'load the defaults file xml file 
            Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                Case USB_Obj.LgrTypes.WiFi
                    defaultSettingsPath = WiFi_XML.edlWiFiDefault_filePath
                Case USB_Obj.LgrTypes.edlNet
                    defaultSettingsPath = WiFi_XML.edlNetDefault_filePath
                Case USB_Obj.LgrTypes.BaseStation
                    If Me.optConnectOne.Checked Then
                        defaultSettingsPath = WiFi_XML.edlBSNetDefault_filePath
                    Else
                        defaultSettingsPath = WiFi_XML.edlBSRadioDefault_filePath
                    End If
                Case Else
                    MsgBox("Undefined USB type", MsgBoxStyle.Exclamation, "Write out default settings")
            End Select
            ds.Clear()
            Using reader As XmlReader = System.Xml.XmlReader.Create(defaultSettingsPath, New XmlReaderSettings()) 'Handle to the xml file (we could create a array of readers to each of the XML files here)

                ds.ReadXml(reader)
                reader.Close()
            End Using
            'Enter and stay in command mode 
            If RFCommandMode(True, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, xtend_response, Me.optRadio.Checked) Then
                ' On this failure nothing has been sent, and the Finally still leaves command
                ' mode.
                MsgBox("Error entering command mode." & vbCrLf & xtend_response, MsgBoxStyle.Exclamation, "RestoreDefaultSettings")
                Exit Sub
            End If
            'Loop through each settings and write out the command.
            For Each dr As DataRow In ds.Tables(0).Rows
                c1 = Convert.ToString(dr.Item("Command")).Trim
                c2 = Convert.ToString(dr.Item("Default")).Trim
                c2_HW_Version = ""
                c2_HW_Version = Convert.ToString(dr.Item("HW_Version")).Trim
                ' HW_Version is hex text, so "1A" becomes 26. A WiFi row with a HW_Version is
                ' written only when Unit_HW_Version is greater than it. Unit_HW_Version starts at
                ' 0, so such rows are skipped until an earlier row whose Default is "HV" has set
                ' it from the reply, parsed as hex. Row order in the defaults file therefore
                ' decides which rows are sent.
                HW_Version_Comp = 0
                'convert hexidecimals to full decimal for ease of comparison
                If c2_HW_Version <> "" Then HW_Version_Comp = Convert.ToInt32(c2_HW_Version, 16)

                Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                    Case USB_Obj.LgrTypes.WiFi
                        'write the setting when no hardware version is given or the unit's version is higher
                        If c2_HW_Version = "" Or Unit_HW_Version > HW_Version_Comp Then
                            If WriteOut2Maxstream(dr, c1, c2, xtend_response, RowIndex, False, StrResult) Then Exit Sub
                            If c2 = "HV" Then
                                Unit_HW_Version = Convert.ToInt32(StrResult, 16)
                            End If
                        End If
                    Case USB_Obj.LgrTypes.edlNet
                        If WriteOut2ConnectOne(dr, c1, c2, xtend_response) Then Exit Sub
                    Case USB_Obj.LgrTypes.BaseStation
                        If Me.optConnectOne.Checked Then
                            If WriteOut2ConnectOne(dr, c1, c2, xtend_response) Then Exit Sub
                        Else
                            If WriteOut2Maxstream(dr, c1, c2, xtend_response, RowIndex, False) Then Exit Sub
                        End If
                End Select

                RowIndex = RowIndex + 1
            Next
            'final reset of module so that settings take hold.
            Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                Case USB_Obj.LgrTypes.WiFi
                    'Write then reset device then read device to properly update dgvUserSettings table.
                    'ActivateNewSetting and go into normal mode
                    ActivateNewSettings_WiFi(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
                    ResetSoftware_WiFi(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
                    ' 0 To 16 gives up to 17 attempts about a second apart while the module
                    ' restarts after ATFR, with this method's own error reports switched off. Exit
                    ' Select leaves both the loop and the Select. The 400 ms pause and the
                    ' reporting read below therefore run only when every attempt failed.
                    For updateCounter As Integer = 0 To 16 'check device 16 times 1 second apart before quitting. 
                        System.Threading.Thread.Sleep(1000)
                        If updateUserSettings(True, True, False) = False Then
                            'comm device found, settings are already updated
                            Exit Select

                        End If
                    Next

                    System.Threading.Thread.Sleep(400)
                    updateUserSettings(True, True, True)
                Case USB_Obj.LgrTypes.edlNet
                    Me.ResetEdlNet()
            End Select

            If CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType = USB_Obj.LgrTypes.BaseStation And Me.optRadio.Checked Then
                'Power down XTend so control commands go to AVR in basestation
                ActivateNewSettings_Xtend(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN)
            End If


        Catch ex As Exception
            MsgBox("Error restoring default settings" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Error restoring defaults")
        Finally
            'take unit out of configure mode
            RFCommandMode(False, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, xtend_response, Me.optRadio.Checked)
            Cursor.Current = Cursors.Default
            EnableControlsUserSettings(True)
        End Try
    End Sub
    ''' <summary>
    ''' Shows one value read from the unit in row Pointer. It records the value in
    ''' strCommandResults, applies Hide, converts Hex rows to decimal and builds a dropdown for
    ''' ComboBox rows. lgrValue is ByRef and comes back converted for Hex rows.
    ''' </summary>
    Public Sub UpdateRowUserSettings(ByVal dr As DataRow, ByRef lgrValue As String, ByRef Pointer As Integer)


        'Check if a comboBox is specified
        Dim HasComboBox As Boolean = False
        If Not IsDBNull(dr.Item("ComboBox")) Then
            If dr.Item("ComboBox") <> ("") Then
                HasComboBox = True
            End If
        End If

        'Check if the item is to be hidden.
        Dim bHidden As Boolean = False
        If Not IsDBNull(dr.Item("Hide")) Then
            If dr.Item("Hide") = "Y" Or dr.Item("Hide") = "Yes" Then
                bHidden = True 'item to be hidden
            End If
        End If
        ' The raw reply is stored here, before the hex conversion below, so the WrtOnChange check
        ' in cmdWriteUser_Click compares device text with device text. The key is the Command
        ' column, and Add throws on a repeat. A settings file must therefore not list the same
        ' command twice, and updateUserSettings clears the dictionary before every pass for the
        ' same reason.
        strCommandResults.Add(CStr(dr.Item("Command")), lgrValue)
        ' Hidden rows are still recorded in strCommandResults above, so WrtOnChange works for
        ' them.
        If bHidden Then
            Me.dgvUserSettings.Rows(Pointer).Visible = False
        Else
            Me.dgvUserSettings.Rows(Pointer).Visible = True

            If Not HasComboBox Then
                'change from hex to integer 
                If Not IsDBNull(dr.Item("Hex")) Then
                    'determine if value should be expected as a hex value. 
                    If dr.Item("Hex") = "Y" Or dr.Item("Hex") = "Yes" Then
                        'convert value from hex to integer.
                        If IsNumeric("&H" & lgrValue) Then
                            lgrValue = CInt("&H" & lgrValue).ToString
                        End If
                    End If
                End If
                dr.Item("Value") = lgrValue
                Me.dgvUserSettings.Item(0, Pointer).ReadOnly = True
                ' A DBNull ReadOnly leaves the cell's ReadOnly state as it was.
                If Not IsDBNull(dr.Item("ReadOnly")) Then 'setting is not read only 
                    Me.dgvUserSettings.Item(1, Pointer).ReadOnly = (dr.Item("ReadOnly") = "Y" Or dr.Item("ReadOnly") = "Yes")
                End If
            Else

                ' The ComboBox column holds "Text|Value" entries separated by ";". For example,
                ' "Off|0;On|1" gives Off→0 and On→1. Every entry needs a "|": without one, InStr
                ' returns 0, Mid gets a length of -1 and throws. A trailing ";" produces an empty
                ' entry and throws the same way.
                Dim stringValues() As String = dr.Item("ComboBox").Split(";")
                Dim trueValues As New List(Of Combobox_values)

                Dim ComboBox As New DataGridViewComboBoxCell
                For i As Integer = 0 To UBound(stringValues)
                    Dim Text, Value As String
                    Text = Mid(stringValues(i), 1, InStr(stringValues(i), "|") - 1)
                    Value = Mid(stringValues(i), InStr(stringValues(i), "|") + 1)
                    trueValues.Add(New Combobox_values(Text, Value, dr.Item("Command")))
                Next
                Me.dgvUserSettings.Item(0, Pointer).ReadOnly = True
                ' A fresh combo cell replaces column 1 on every read, so the list always reflects
                ' the current XML row. Column 0 is the label and column 1 the editable value
                ' throughout this method.
                Me.dgvUserSettings.Item(1, Pointer) = ComboBox
                Dim bbox As DataGridViewComboBoxCell
                bbox = Me.dgvUserSettings.Rows(Pointer).Cells(1)
                bbox.DataSource = trueValues
                bbox.DisplayMember = "Text"
                bbox.ValueMember = "Value"
                bbox.Tag = "Command"
                Dim cbox As DataGridViewComboBoxCell
                cbox = Me.dgvUserSettings.Rows(Pointer).Cells(1)
                ' Combo rows skip the hex conversion, so each Value in the ComboBox column must
                ' match the unit's raw reply text exactly. The grid raises DataError for a value
                ' that is not in the list.
                cbox.Value = lgrValue
                Me.dgvUserSettings.UpdateCellValue(1, Pointer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the first selected row up, down, to the top or to the bottom by copying cell values,
    ''' so the bound DataTable and the saved XML take the new order. Rows are sent to units in table
    ''' order, so this also changes the command order. The grid's last row is the new-row
    ''' placeholder and is never a target. Values are copied as strings, and an empty cell becomes
    ''' "".
    ''' </summary>
    Private Sub swapRows(ByVal range As mode, ByVal DataGridView As DataGridView)
        'SelectedDefaultPathNFile
        'SelectedSettingPathNFile
        Dim curRow As Integer
        curRow = -1
        For i As Integer = 0 To DataGridView.Rows.Count - 1
            If DataGridView.Rows(i).Selected Then
                curRow = i
                Exit For
            End If
        Next
        'test for selected row being out of range
        If range = mode.down And curRow >= DataGridView.Rows.Count - 2 Then Exit Sub
        'test if no rows selected
        If curRow = -1 Then Exit Sub
        Dim jTmp As Integer
        Dim sTmp() As String
        ReDim sTmp(DataGridView.Columns.Count - 1)
        For j As Integer = 0 To DataGridView.Columns.Count - 1
            If IsNothing(DataGridView.Rows(curRow).Cells(j).Value) Then
                sTmp(j) = ""
            Else
                sTmp(j) = DataGridView.Rows(curRow).Cells(j).Value.ToString
            End If
        Next

        ' Down is refused from the last data row (Count - 2), so it never swaps with the
        ' placeholder. Up from row 0 gives jTmp = -1, which the checks below ignore.
        If range = mode.down Then
            jTmp = curRow + 1
        ElseIf range = mode.up Then
            jTmp = curRow - 1
        End If
        'move up 
        If range = mode.up Or range = mode.down Then
            For j As Integer = 0 To DataGridView.Columns.Count - 1
                If jTmp <> DataGridView.Rows.Count() And jTmp <> -1 Then
                    DataGridView.Rows(curRow).Cells(j).Value = DataGridView.Rows(jTmp).Cells(j).Value
                    DataGridView.Rows(jTmp).Cells(j).Value = sTmp(j)
                End If
            Next
            If jTmp <> DataGridView.Rows.Count() And jTmp <> -1 Then
                toSelect(jTmp, DataGridView)
            End If
        ElseIf range = mode.top Or range = mode.bottom Then
            reshuffleRows(sTmp, curRow, range, DataGridView)
        End If
    End Sub
    ''' <summary>
    ''' The current cell moves as well as the selection. swapRows looks for the selected row, so the
    ''' next move starts from here.
    ''' </summary>
    Private Sub toSelect(ByVal iNewRow As Integer, ByVal DataGridView As DataGridView)
        DataGridView.CurrentCell = DataGridView.Rows(iNewRow).Cells(0)
        DataGridView.Rows(iNewRow).Selected = True
    End Sub
    ''' <summary>
    ''' Example with 5 data rows plus the placeholder (Count 6): bottomLim = 4. Moving row 1 to the
    ''' bottom copies rows 2..4 up to 1..3 and writes the saved row 1 into row 4. Top works the
    ''' other way, shifting the rows above the selection down by one and writing the saved row into
    ''' row 0.
    ''' </summary>
    Private Sub reshuffleRows(ByVal sTmp() As String, ByVal iSelectedRow As Integer, ByVal Range As mode, ByVal DataGridView As DataGridView)
        Dim topLim As Integer
        Dim iTmp, jTmp, bottomLim As Integer

        If Range = mode.top Then
            topLim = 0
            If iSelectedRow > topLim Then
                'loop down
                For iTmp = iSelectedRow To 1 Step -1
                    'loop across columns 
                    For jTmp = 0 To DataGridView.Columns.Count - 1
                        DataGridView.Rows(iTmp).Cells(jTmp).Value = DataGridView.Rows(iTmp - 1).Cells(jTmp).Value
                    Next
                Next
                'loop across columns to fill out row 0
                For jTmp = 0 To DataGridView.Columns.Count - 1
                    DataGridView.Rows(topLim).Cells(jTmp).Value = sTmp(jTmp).ToString
                Next
                toSelect(topLim, DataGridView)
            End If
        Else
            bottomLim = DataGridView.Rows.Count - 2
            If iSelectedRow < bottomLim Then
                For iTmp = iSelectedRow To bottomLim - 1
                    'loop across columns
                    For jTmp = 0 To DataGridView.Columns.Count - 1
                        DataGridView.Rows(iTmp).Cells(jTmp).Value = DataGridView.Rows(iTmp + 1).Cells(jTmp).Value
                    Next
                Next
                For jTmp = 0 To DataGridView.Columns.Count - 1
                    DataGridView.Rows(bottomLim).Cells(jTmp).Value = sTmp(jTmp).ToString
                Next
                toSelect(bottomLim, DataGridView)
            End If
        End If
    End Sub
    Private Sub cmdTop_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTop_Settings.Click
        swapRows(mode.top, Me.dgvSettingsFields)
    End Sub

    Private Sub cmdUp_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp_Settings.Click
        swapRows(mode.up, Me.dgvSettingsFields)
    End Sub

    Private Sub cmdDown_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown_Settings.Click
        swapRows(mode.down, Me.dgvSettingsFields)
    End Sub

    Private Sub cmdBottom_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBottom_Settings.Click
        swapRows(mode.bottom, Me.dgvSettingsFields)
    End Sub

    Private Sub cmdTop_Defaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTop_Defaults.Click
        swapRows(mode.top, Me.dgvDefaults)
    End Sub

    Private Sub cmdUp_Defaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp_Defaults.Click
        swapRows(mode.up, Me.dgvDefaults)
    End Sub

    Private Sub cmdDown_Defaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown_Defaults.Click
        swapRows(mode.down, Me.dgvDefaults)
    End Sub

    Private Sub cmdBottom_Defaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBottom_Defaults.Click
        swapRows(mode.bottom, Me.dgvDefaults)
    End Sub


    ''' <summary>
    ''' Only edlNet units and base stations on the Ethernet path are reset. The Finally re-enables
    ''' the controls even on the WiFi early return.
    ''' </summary>
    Private Sub cmdResetUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetUnit.Click
        EnableControlsUserSettings(False)
        Dim errorDescription As String = ""
        Try

            Select Case CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType
                Case USB_Obj.LgrTypes.WiFi
                    Exit Sub 'WiFi doesn't allow resets. 
                Case USB_Obj.LgrTypes.edlNet
                    ResetEdlNet()
                Case USB_Obj.LgrTypes.BaseStation
                    If Me.optConnectOne.Checked Then
                        ResetEdlNet()
                    End If
                    'if Xtend connection then do nothing.
                Case Else
                    MsgBox("Undefined USB type", MsgBoxStyle.Exclamation, "Reset Unit")
            End Select
        Catch ex As Exception
            MsgBox("Error during attempt to Reset Unit" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Reset Unit")
        Finally
            EnableControlsUserSettings(True)
        End Try
    End Sub
    ''' <summary>
    ''' Puts the unit in command mode and sends AT+IDOWN; if no I/ERROR comes back, it re-reads all
    ''' settings. Used for edlNet units and the base station Ethernet path.
    ''' </summary>
    Public Function ResetEdlNet() As Object
        'AT+IDOWN/r does not get respone.
        'set timeout to 4 seconds
        Dim RcvBuffer(), SendCmd() As Byte
        Dim ErrDescription As String
        Dim ts As UTF8Encoding
        Dim strCommand As String
        If RFCommandMode(True, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).LgrType, ErrDescription, Me.optRadio.Checked) Then
            MsgBox("Failed to enter command mode." & vbCrLf & ErrDescription, MsgBoxStyle.Exclamation, "ResetUnit")
            Exit Function
        End If

        'build Command to send. 
        strCommand = "AT+IDOWN" & vbCr
        ts = New UTF8Encoding
        SendCmd = ts.GetBytes(strCommand)
        ReDim RcvBuffer(100) 'clear out buffer
        'Send Command 
        Call ft.SetTimeOut(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, dqUSB_IO.CommandModeTimeOut, dqUSB_IO.CommandModeTimeOut, ErrDescription)
        If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, ErrDescription, False) Then
            'error sending command.
            MsgBox("Error sending reset edlNet command." & vbCrLf & ErrDescription, MsgBoxStyle.Exclamation, "Reset edlNet")
            Call ft.SetTimeOut(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, dqUSB_IO.ReadTimeOut, dqUSB_IO.WriteTimeOut, ErrDescription)
        Else
            'success sending command 
            Call ft.SetTimeOut(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, dqUSB_IO.ReadTimeOut, dqUSB_IO.WriteTimeOut, ErrDescription)
            Dim StrCommandResult As String = ts.GetString(RcvBuffer).Trim
            If InStr(StrCommandResult, "I/ERROR") Then
                Dim j As Integer = InStr(StrCommandResult, "I/ERROR")
                MsgBox("Error writing out command:" & vbCrLf & "Command= " & strCommand & vbCrLf & Mid(StrCommandResult, j), MsgBoxStyle.Exclamation, "Reset Unit")
            Else
                'response is good or there should be a response (we caan't find out from direct comand at first deployment.
                'need to read back settings. 
                System.Threading.Thread.Sleep(2500)
                ' Runs after a 2.5 s pause, giving the unit time to come back before the settings
                ' are read again.
                updateUserSettings(False)

            End If
        End If

    End Function
    ''' <summary>
    ''' mainui.main runs on its own thread, with the list view, status bar and button handed over.
    ''' The address and mask text are read here, before that thread starts.
    ''' </summary>
    Private Sub discovermac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles discovermac.Click
        Me.discovermac.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Dim main As New mainui
        'Do it in another thread, so that UI isn't locked up
        'and subnet is free to be transfered
        main.listv = Me.listv
        main.sbar = Me.SBar
        main.subnet = cboAddress.Text
        main.subnetMask = txtMask.Text
        main.cmdFind = Me.discovermac   'used to pass address to another form. 
        main.OnlyMP = Me.chkOnlyMP.Checked 'used to determine which devicess to ping. 
        Dim thread As New Thread(AddressOf main.main)
        thread.Start()


    End Sub

    ''' <summary>
    ''' The sorter is kept between clicks and flips direction on each one. Assigning it the first
    ''' time sorts the list; later clicks call Sort.
    ''' </summary>
    Private Sub listv_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles listv.ColumnClick
        Static listviewsort As ListViewItemSorter
        If IsNothing(listviewsort) Then
            listviewsort = New ListViewItemSorter
        End If

        listviewsort.Column = e.Column
        listviewsort.InvertSortOrder()
        If IsNothing(Me.listv.ListViewItemSorter) Then
            Me.listv.ListViewItemSorter = listviewsort
        Else
            listv.Sort()

        End If
    End Sub

    Private Sub listv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles listv.Click
        'open the web page of the selected device. 
        Dim eachItem As Integer
        Dim strdesc As String = "http://"
        eachItem = listv.SelectedIndices(0)
        If eachItem >= 0 Then
            'url = http:// address
            strdesc = strdesc & listv.Items(eachItem).Text
            Process.Start(strdesc)
        End If

    End Sub
    ''' <summary>
    ''' Adds each IPv4 address of every IP-enabled adapter to cboAddress, paired by index with its
    ''' subnet mask from WMI.
    ''' </summary>
    Public Function UpdateAddrMask(ByRef NumberOfNICs As Integer) As Boolean
        UpdateAddrMask = True
        Dim i As Integer
        Dim ipAddresses(,) As String
        Dim mc As New Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As Management.ManagementObjectCollection

        Dim mo As Management.ManagementObject
        Dim value As String

        Try
            moc = mc.GetInstances()
            Cursor.Current = Cursors.WaitCursor
            Me.cboAddress.Items.Clear()

            For Each mo In moc
                If mo.Item("ipEnabled") = True Then
                    ' The array is sized by the IPSubnet count: row 0 holds addresses and row 1
                    ' masks.
                    ReDim ipAddresses(2, UBound(mo.Item("IPSubnet")))
                    i = 0
                    For Each value In mo.Item("IPSubnet")
                        ipAddresses(1, i) = value
                        i = i + 1
                    Next
                    i = 0
                    For Each value In mo.Item("IPAddress")
                        ipAddresses(0, i) = value
                        i = i + 1
                    Next

                    For i = 0 To ipAddresses.GetUpperBound(1)
                        If ipAddresses(0, i).IndexOf(":") < 0 AndAlso ipAddresses(0, i) <> "" _
                        AndAlso ipAddresses(1, i) <> "0.0.0.0" Then
                            Me.cboAddress.Items.Add(New AddrInfo(ipAddresses(0, i), ipAddresses(1, i)))
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox("Error in UpdateAddrMask" & vbCrLf & Err.Description)
            NumberOfNICs = 0
        Finally
            ' This also runs after the Catch, so NumberOfNICs ends as the loop index even when the
            ' Catch has just set it to 0.
            NumberOfNICs = i
            Cursor.Current = Cursors.Default
            UpdateAddrMask = False
        End Try

    End Function
    Private Structure AddrInfo
        Public Address As String
        Public Mask As String
        Public Sub New(ByVal _Address As String, ByVal _Mask As String)
            Address = _Address
            Mask = _Mask
        End Sub
        ''' <summary>
        ''' Returning the address lets the combobox show it and lets cboAddress.Text serve directly
        ''' as the address for discovery and GetMac.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Address
        End Function
    End Structure
    ''' <summary>
    ''' Fires from SelectedIndex = 0 in TabControl1_SelectedIndexChanged and on a user choice. The
    ''' MAC is looked up from the address text.
    ''' </summary>
    Private Sub cboAddress_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAddress.SelectedIndexChanged
        Dim info As AddrInfo = CType(cboAddress.SelectedItem, AddrInfo)
        Dim macAddrss As GetMac
        txtMask.Text = info.Mask
        'Get the MAC address
        macAddrss = New GetMac
        Me.lblMAC.Text = macAddrss.GetMACStringHex(macAddrss.GetMacAddress(cboAddress.Text))


    End Sub

    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click

    End Sub
    Private Sub frmMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Releasing the mouse on the form with exactly Ctrl+Shift+Alt held brings back the
        ' Settings and Defaults tabs. They are appended as indices 4 and 5, so the index cases in
        ' TabControl1_SelectedIndexChanged are unaffected.
        If Control.ModifierKeys = (Keys.Shift Or Keys.Control Or Keys.Alt) Then
            'show the hidden file and write tabs. 
            Me.TabPageSettings.Parent = Me.TabControl1
            Me.TabPageDefaults.Parent = Me.TabControl1
        End If
    End Sub

    ''' <summary>
    ''' Sends ATAC then ATWR. Returns True when a command answers ERROR, and the remaining commands
    ''' are then not sent. A send failure is reported, but the next command is still tried.
    ''' </summary>
    Private Function ActivateNewSettings_WiFi(ByVal SN As String) As Boolean
        'Send command to reload settings from RAM to working variables. 
        ActivateNewSettings_WiFi = True
        Dim strCommand As String
        Dim models() As String
        '*********************************************************************
        'it is important that the ATAC command be before the ATWR command below
        '*********************************************************************
        ReDim models(1)
        models(0) = "ATAC" & vbCr
        models(1) = "ATWR" & vbCr
        'need to clean out string
        Dim i As Integer
        For i = 0 To UBound(models)
            strCommand = models(i)
            Dim RcvBuffer(), SendCmd() As Byte
            Dim ts As UTF8Encoding
            Dim errDescription As String = ""
            ts = New UTF8Encoding
            SendCmd = ts.GetBytes(strCommand)
            ReDim RcvBuffer(100) 'clear out buffer
            If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, errDescription, True) Then
                MsgBox("Error sending command to activate new settings." & vbCrLf & errDescription, MsgBoxStyle.Exclamation, "Activate new edlWiFi settings")
            End If
            'verify that response is not an error. 
            Dim StrCommandResult As String = ts.GetString(RcvBuffer).Trim
            If StrCommandResult = "ERROR" Then
                MsgBox("Error writing out command (ActivateNewSettings WiFi):" & vbCrLf & "Command= " & models(i), , "Write Out User Settings")
                Exit Function
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Sends ATFR and waits for only 2 bytes through SendCmdGetResultFast.
    ''' cmdRestoreDefaultSettings_Click then polls the unit while it restarts.
    ''' </summary>
    Private Function ResetSoftware_WiFi(ByVal SN As String) As Boolean
        'Send command to reset the WiFi module. 
        ResetSoftware_WiFi = True
        Dim strCommand As String
        Dim models() As String
        ReDim models(0)
        models(0) = "ATFR" & vbCr
        'need to clean out string
        Dim i As Integer = 0
        strCommand = models(i)
        Dim RcvBuffer(), SendCmd() As Byte
        Dim ts As UTF8Encoding
        Dim errDescription As String = ""
        ts = New UTF8Encoding
        SendCmd = ts.GetBytes(strCommand)
        ReDim RcvBuffer(1) 'clear out buffer
        If ft.SendCmdGetResultFast(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 2, RcvBuffer, errDescription) Then
            MsgBox("Error sending command to Reset WiFI." & vbCrLf & errDescription, MsgBoxStyle.Exclamation, "Reset WiFI")
        End If
        'verify that response is not an error. 
        Dim StrCommandResult As String = ts.GetString(RcvBuffer).Trim
        If StrCommandResult = "ERROR" Then
            MsgBox("Error writing out command (ResetSoftware WiFi):" & vbCrLf & "Command= " & models(i), , "Reset WiFI")
            Exit Function
        End If
        Return False

    End Function
    ''' <summary>
    ''' Sends ATWR after a base station radio restore. Returns True when the reply is ERROR.
    ''' </summary>
    Private Function ActivateNewSettings_Xtend(ByVal SN As String) As Boolean
        'Send command to reload settings from RAM to working variables. 
        ActivateNewSettings_Xtend = True
        Dim strCommand As String
        Dim models() As String
        'cleanup commands in AVR.
        ReDim models(0)
        models(0) = "ATWR" & vbCr

        'need to clean out string
        Dim i As Integer
        For i = 0 To UBound(models)
            strCommand = models(i)
            Dim RcvBuffer(), SendCmd() As Byte
            Dim ts As UTF8Encoding
            Dim errDescription As String = ""
            ts = New UTF8Encoding
            SendCmd = ts.GetBytes(strCommand)
            ReDim RcvBuffer(100) 'clear out buffer
            If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, errDescription, True) Then
                MsgBox("Error sending command to activate new settings." & vbCrLf & errDescription, MsgBoxStyle.Exclamation, "Activate new Base Station radio settings")
            End If
            'verify that response is not an error. 
            Dim StrCommandResult As String = ts.GetString(RcvBuffer).Trim
            If StrCommandResult = "ERROR" Then
                MsgBox("Error writing out command (ActivateNewSettings XTend):" & vbCrLf & "Command= " & models(i), , "Write Out User Settings")
                Return True
            End If
        Next
        Return False

    End Function

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'disable Macxtream.
        Dim bytRadioNet As Byte
        Dim bResult As Boolean = ft.GetCBUS(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, bytRadioNet)
        bytRadioNet = &HF1
        bResult = ft.SetCBUS(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, bytRadioNet)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'enable Macxtream.
        Dim bytRadioNet As Byte
        Dim bResult As Boolean = ft.GetCBUS(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, bytRadioNet)
        bytRadioNet = &HF0
        bResult = ft.SetCBUS(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, bytRadioNet)
    End Sub
    ''' <summary>
    ''' The grid fills down to 15 px above the Write button. With Write at 398 this gives 398 - 73 -
    ''' 15 = 310 in base station view, which leaves room for the path buttons at y 50, or 398 - 46 -
    ''' 15 = 337 otherwise.
    ''' </summary>
    Private Sub ResizeDGV(ByVal BaseStationView As Boolean)

        If BaseStationView Then
            Me.dgvUserSettings.Top = 73
            Me.optConnectOne.Visible = True
            Me.optRadio.Visible = True
        Else
            Me.dgvUserSettings.Top = 46
            Me.optConnectOne.Visible = False
            Me.optRadio.Visible = False
        End If
        Me.dgvUserSettings.Height = (Me.cmdWriteUser.Top - Me.dgvUserSettings.Top - 15)
        Me.dgvUserSettings.Refresh()

    End Sub
    ''' <summary>
    ''' Reads one setting by sending the bare command. Returns True on failure, which makes
    ''' updateUserSettings stop at this row; a caught exception also leaves the result True. An
    ''' ERROR reply on an IgnoreErr row is skipped without updating the grid or strCommandResults.
    ''' </summary>
    Public Function RetriveEdlRadioSettings(ByVal dr As DataRow, ByVal c1 As String, ByRef pointer As Integer, ByVal errDesc As String) As Boolean
        RetriveEdlRadioSettings = True
        'Get the value from the WiFi module and update the user settings display based upon response.
        Try
            'if command is not accepted when in command mode it returns an error
            Dim SendCmd() As Byte = CreateCmdBArray_WiFi(c1)
            Dim RcvBuffer(100) As Byte
            If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, errDesc, False) Then
                'Error sending command. 
                MsgBox("Error Sending command" & vbCrLf & "Command= " & c1 & vbCrLf & errDesc, MsgBoxStyle.Exclamation, "RetriveEdlRadioSettings")
                Exit Function 'on error, return out of this procedure. 
            End If

            'read results returns a string
            Dim ignoreError As Boolean = False
            If Not IsDBNull(dr.Item("IgnoreErr")) Then
                If dr.Item("IgnoreErr") = "Y" Or dr.Item("IgnoreErr") = "Yes" Then
                    ignoreError = True
                End If
            End If
            Dim tsRcv As New UTF8Encoding
            Dim lgrValue As String = tsRcv.GetString(RcvBuffer).Trim
            If lgrValue = "ERROR" Then
                If ignoreError Then
                    'do nothing (just pass to the next setting
                Else
                    MsgBox("Error retrieving settings" & vbCrLf & "Command= " & c1, MsgBoxStyle.Exclamation, "RetriveEdlRadioSettings")
                    Exit Function 'on error, return out of this procedure. 
                End If
            Else
                'no error. 
                UpdateRowUserSettings(dr, lgrValue, pointer)
            End If
            RetriveEdlRadioSettings = False
        Catch ex As Exception
            errDesc = ex.Message
            MsgBox("Error in RetriveEdlRadioSettings: " & ex.Message)
            'An error has occured reading unit for specific command so continue with the next setting. 
        Finally

        End Try
    End Function
    Public Function RetriveEdlNetSettings(ByVal dr As DataRow, ByVal c1 As String, ByRef pointer As Integer, ByVal errDesc As String) As Boolean
        Dim strResults As String
        ' StepPointer records the last step reached, for the Catch message.
        Dim StepPointer As Integer = 0
        RetriveEdlNetSettings = True
        'Get the value from the module and update the user settings display based upon response.
        Try
            'if command is not accepted when in command mode it returns an error
            Dim AtCommand As String
            ' Commands starting with "RP" (any case) are sent as they are. All others become
            ' queries with "?" appended, so "AB" goes out as "AB?".
            If UCase(Mid(c1, 1, 2)) = "RP" Then
                AtCommand = c1
            Else
                AtCommand = c1 & "?"
            End If
            Dim SendCmd() As Byte = CreateCmdBArray_EdlNET(AtCommand)
            StepPointer = 1
            Dim RcvBuffer(100) As Byte
            StepPointer = 2
            If ft.SendCmdGetResult(CType(Me.cboDeviceSelectUserSet.SelectedItem, USB_Obj).SN, SendCmd, 100, RcvBuffer, errDesc, False) Then
                'Error sending command. 
                MsgBox("Error Sending command" & vbCrLf & "Command= " & c1 & vbCrLf & errDesc, MsgBoxStyle.Exclamation, "RetriveEdlRadioSettings")
                Exit Function 'on error, return out of this procedure. 
            End If
            StepPointer = 3
            'read results returns a string with the AT command send


            Dim ignoreError As Boolean = False
            If Not IsDBNull(dr.Item("IgnoreErr")) Then
                If dr.Item("IgnoreErr") = "Y" Or dr.Item("IgnoreErr") = "Yes" Then
                    ignoreError = True
                End If
            End If
            Dim tsRcv As New UTF8Encoding
            StepPointer = 4
            strResults = tsRcv.GetString(RcvBuffer).Trim
            StepPointer = 5
            If InStr(strResults, "I/ERROR") Then
                If ignoreError Then
                    'do nothing (just pass to the next setting)
                    RetriveEdlNetSettings = False
                Else
                    Dim j As Integer = InStr(strResults, "I/ERROR")
                    MsgBox("Error retrieving settings" & vbCrLf & "Command= " & c1 & vbCrLf & Mid(strResults, j), MsgBoxStyle.Exclamation, "RetriveEdlRadioSettings")
                    Exit Function 'on error, return out of this procedure. 
                End If
            Else
                'no error. format response
                StepPointer = 6
                ' Element 0 of the reply is taken as the echoed command and element 1 as the
                ' value. A reply without a CRLF has only element 0, so values(1) throws and the
                ' Catch reports StepPointer 7.
                Dim values() As String = Split(strResults, vbCrLf)
                StepPointer = 7
                UpdateRowUserSettings(dr, values(1), pointer)
                StepPointer = 8
                RetriveEdlNetSettings = False 'no errors
            End If
        Catch ex As Exception
            errDesc = ex.Message
            MsgBox("Error in RetriveEdlNetSettings: " & ex.Message & vbCrLf & "StepPointer = " & StepPointer.ToString)
            ' A reply containing the command text means the unit did answer, so the connector hint
            ' is shown. strResults is Nothing if the failure came before the reply was read, and
            ' InStr then returns 0.
            If InStr(strResults, c1) Then
                'there was a serial response
                MsgBox("Check that connector is fully engaged on logger", MsgBoxStyle.Exclamation)
            End If
            'An error has occured reading unit for specific command so continue with the next setting. 
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Fires on both check and uncheck, so either choice re-runs the device load and drives CBUS
    ''' for the new path.
    ''' </summary>
    Private Sub optConnectOne_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConnectOne.CheckedChanged

        Me.cboDeviceSelectUserSet_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' A radio-button switch raises CheckedChanged on both buttons of the pair. Hooking only the
    ''' Radio button therefore reloads the file once per switch.
    ''' </summary>
    Private Sub optBSRadioSettings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBSRadioSettings.CheckedChanged
        Me.cboSelectSettings_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub optBSRadioDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBSRadioDefault.CheckedChanged
        Me.cboSelectDefault_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Both Default buttons are hooked, so one switch runs the reload twice.
    ''' </summary>
    Private Sub optBSNetDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBSNetDefault.CheckedChanged
        Try
            Me.cboSelectDefault_SelectedIndexChanged(sender, e)
        Catch ex As Exception
            'possible occurance that cboSelectDefault is not not filled yet. 
        End Try
    End Sub
    ''' <summary>
    ''' Works like cmdScan4USBDevices_Click but also lists MicroDL and Data Cable devices. It
    ''' accepts Default_PID01 as well as Default_PID for matching by description. cmdUpdatePID
    ''' stays disabled until a device is chosen.
    ''' </summary>
    Private Sub cmdScan4USB2Convert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScan4USB2Convert.Click
        'scan USBs for options
        Dim Usb_Count As Integer
        Try
            Dim ErrDescription As String
            Dim i As Integer
            ErrDescription = ""
            Me.cmdUpdatePID.Enabled = False
            Me.cboDeviceSelectConvert.Enabled = False
            Me.cmdRestoreDefaultSettings.Enabled = False
            Me.cmdScan4USB2Convert.Refresh()
            Me.cboDeviceSelectConvert.Refresh()
            'Scan for available devices.
            If ft.getNumOfDevices(Usb_Count, ErrDescription) Then
                MsgBox(ErrDescription)
                Exit Sub
            End If
            If ft.GetListOfDevices(ErrDescription) Then
                MsgBox(ErrDescription & vbCrLf & "This error will occur if no supported devices are attached.")
                Exit Sub
            End If

            Me.cboDeviceSelectConvert.Items.Clear()
            Me.cboDeviceSelectConvert.Items.Add(New USB_Obj("Please Make Selection", "0", 0, USB_Obj.LgrTypes.none, False))

            For i = 0 To UBound(ft.PIDs)
                'Checking if PID is present and if so what type.
                'Also getting SN for later use.
                Select Case ft.PIDs(i)
                    Case Is = USB_Obj.WiFi_PID
                        Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.WiFi, True))
                    Case Is = USB_Obj.edlNet_PID
                        Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.edlNet, True))
                    Case Is = USB_Obj.BaseStation_PID
                        Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.BaseStation, True))
                    Case Is = USB_Obj.MicroDL_PID
                        Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.MicroDL, True))
                    Case Is = USB_Obj.DataCable_PID
                        Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.DataCable, True))
                    Case Is = USB_Obj.Default_PID, USB_Obj.Default_PID01
                        Select Case ft.Descriptions(i)
                            Case Is = "Marathon edlWiFi"
                                Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.WiFi, True))
                            Case Is = "Marathon edlNet"
                                Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.edlNet, True))
                            Case Is = "Marathon Base Station"
                                Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.BaseStation, True))
                            Case Is = "MicroDL Reader"
                                Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.MicroDL, True))
                            Case Is = "Marathon Data Cable"
                                Me.cboDeviceSelectConvert.Items.Add(New USB_Obj(ft.Descriptions(i), ft.SNs(i), ft.PIDs(i), USB_Obj.LgrTypes.DataCable, True))
                        End Select
                End Select
            Next
            Loading = True
            Me.cboDeviceSelectConvert.SelectedIndex = 0
            Loading = False
            If Me.cboDeviceSelectConvert.Items.Count < 1 Then
                'This section should never be executed keep as a safeguard
                MsgBox("Marathon edlWiFI not found")
                Exit Sub
            End If
            If Me.cboDeviceSelectConvert.Items.Count = 2 Then
                Me.Refresh()
                Me.cboDeviceSelectConvert.SelectedIndex = 1
            End If

        Catch ex As Exception
            MsgBox("Error listing the USB devices." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "USB devices")

        Finally
            Me.cmdScan4USB2Convert.Enabled = True
            Me.cboDeviceSelectConvert.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' A MicroDL is given Default_PID01 and every other device Default_PID, and the new ProductID
    ''' is written with SetPID. When SetPID returns False the user is told to re-plug. The list is
    ''' then cleared, so Refresh is needed before the next conversion.
    ''' </summary>
    Private Sub cmdUpdatePID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdatePID.Click
        ft.ObjEE_Struct.SerialNumber = ""
        ft.ObjEE_StructX.SerialNumber = ""
        Call ft.GetPID(CType(Me.cboDeviceSelectConvert.SelectedItem, USB_Obj).SN, ft.ObjEE_Struct, ft.ObjEE_StructX)
        If ft.ObjEE_Struct.ProductID = USB_Obj.MicroDL_PID Or ft.ObjEE_StructX.ProductID = USB_Obj.MicroDL_PID Then
            ft.ObjEE_Struct.ProductID = USB_Obj.Default_PID01
        Else
            ft.ObjEE_Struct.ProductID = USB_Obj.Default_PID
        End If
        ft.ObjEE_StructX.ProductID = ft.ObjEE_Struct.ProductID

        If Not ft.SetPID(CType(Me.cboDeviceSelectConvert.SelectedItem, USB_Obj).SN, ft.ObjEE_Struct, ft.ObjEE_StructX) Then
            'Failed to reset device. (error message for codition is displayed internally)
            MsgBox("Unplug the USB device and wait 15 seconds before reconnecting." & vbCrLf & vbCrLf & _
                   "When the device is reconnected it may take a minute or more for the computer to load the USB driver to support the new PID.", MsgBoxStyle.Information, "PID Upadte Information")
            Me.cboDeviceSelectConvert.Items.Clear()
            Me.cboDeviceSelectConvert.Text = "Please Make Selection"
            Me.cmdUpdatePID.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The Finally decides the convert button: it is disabled when the device already reports the
    ''' default PID. i is taken before the Loading check, so the reselect after removing the
    ''' placeholder keeps the same device.
    ''' </summary>
    Private Sub cboDeviceSelectConvert_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDeviceSelectConvert.SelectedIndexChanged
        Dim i As Integer
        i = Me.cboDeviceSelectConvert.SelectedIndex
        If Loading Then Exit Sub

        Me.cmdUpdatePID.Enabled = False

        If CBool(Me.cboDeviceSelectConvert.Items(0).description = "Please Make Selection" And Me.cboDeviceSelectConvert.SelectedIndex = 0) Then

            Exit Sub
        End If
        Try
            Cursor.Current = Cursors.WaitCursor
            EnableControlsUserSettings(False)

            If Me.cboDeviceSelectConvert.Items(0).description = "Please Make Selection" Then
                If Me.cboDeviceSelectConvert.SelectedIndex = 0 Then
                    'nothing to do yet as default selection was made. 
                    Exit Sub
                Else
                    'now that user has selected, need to remove the default selection ability, then enable the buttons.
                    ' Loading keeps a selection change raised by the removal itself from re-entering.
                    Loading = True
                    Me.cboDeviceSelectConvert.Items.RemoveAt(0)
                    Me.cboDeviceSelectConvert.SelectedIndex = -1
                    Loading = False
                    Me.cboDeviceSelectConvert.Refresh()
                    Me.cboDeviceSelectConvert.SelectedIndex = i - 1
                    Me.cmdScan4USB2Convert.Visible = True
                End If
            End If
            'we will only get here if a legitimate choice is made

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Select USB device")
        Finally
            EnableControlsUserSettings(True)
            If CType(Me.cboDeviceSelectConvert.SelectedItem, USB_Obj).isDefault_PID() Then
                'device already has the default PID so there is nothing to convert. 
                Me.cmdUpdatePID.Enabled = False
            Else
                Me.cmdUpdatePID.Enabled = True
            End If
            Cursor.Current = Cursors.Default

        End Try

    End Sub
End Class
