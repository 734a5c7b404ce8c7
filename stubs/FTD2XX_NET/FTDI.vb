' STAND-IN for FTDI's managed USB driver FTD2XX_NET and the units behind it (edlWiFi, edlNet,
' Base Station, MicroDL, Data Cable). Neither the driver nor the units can be had here. Only the
' members that the program calls are present.
'
' The attached units come from the XML file named by the environment variable FTDI_DEVICES (none
' set, or no file: nothing attached). Every change that a unit takes is written back to that file.
' A unit answers the command dialect the program speaks to it: AT for the edlWiFi radio and the
' Base Station radio, AT+i for edlNet and the Base Station Ethernet module (SetBitMode &HF1 picks
' the Ethernet module, &HF0 the radio).

''' <summary>
''' One driver object; it opens one unit at a time by serial number.
''' </summary>
Public Class FTDI

    Public Enum FT_STATUS
        FT_OK = 0
        FT_DEVICE_NOT_FOUND = 2
        FT_DEVICE_NOT_OPENED = 3
        FT_INVALID_PARAMETER = 6
    End Enum

    Public Enum FT_DEVICE
        FT_DEVICE_BM = 0
        FT_DEVICE_X_SERIES = 9
    End Enum

    Public Class FT_PURGE
        Public Const FT_PURGE_RX As Byte = 1
        Public Const FT_PURGE_TX As Byte = 2
    End Class

    Public Class FT_DATA_BITS
        Public Const FT_DATA_BITS_8 As Byte = 8
    End Class

    Public Class FT_STOP_BITS
        Public Const FT_STOP_BITS_1 As Byte = 0
    End Class

    Public Class FT_PARITY
        Public Const FT_PARITY_NONE As Byte = 0
    End Class

    Public Class FT_FLOW_CONTROL
        Public Const FT_FLOW_NONE As UShort = 0
    End Class

    Public Class FT_DEVICE_INFO_NODE
        Public Description As String
        Public SerialNumber As String
        Public ID As UInteger
    End Class

    Public Class FT232B_EEPROM_STRUCTURE
        Public ProductID As UShort
        Public SerialNumber As String
    End Class

    Public Class FT_XSERIES_EEPROM_STRUCTURE
        Public ProductID As UShort
        Public SerialNumber As String
    End Class

    ''' <summary>
    ''' What a unit holds while the program opens and closes it around every command: the replies
    ''' not yet read, the command being received and the CBUS pins last set.
    ''' </summary>
    Private Class UnitState
        Public Reply As New List(Of Byte)
        Public Input As New StringBuilder
        Public Pins As Byte
    End Class

    Private Shared ReadOnly States As New Dictionary(Of String, UnitState)
    Private devicesPath As String
    Private doc As XDocument
    Private unit As XElement
    Private state As UnitState

    Private Function LoadDevices() As IEnumerable(Of XElement)
        devicesPath = Environment.GetEnvironmentVariable("FTDI_DEVICES")
        If String.IsNullOrEmpty(devicesPath) OrElse Not IO.File.Exists(devicesPath) Then
            doc = New XDocument(New XElement("Devices"))
        Else
            doc = XDocument.Load(devicesPath)
        End If
        Return doc.Root.Elements("Device")
    End Function

    Private Sub Save()
        doc.Save(devicesPath)
    End Sub

    Private Function Opened() As FT_STATUS
        If unit Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Return FT_STATUS.FT_OK
    End Function

    Public Function GetNumberOfDevices(ByRef devcount As UInteger) As FT_STATUS
        devcount = CUInt(LoadDevices().Count())
        Return FT_STATUS.FT_OK
    End Function

    Public Function GetDeviceList(ByVal devicelist As FT_DEVICE_INFO_NODE()) As FT_STATUS
        Dim units As List(Of XElement) = LoadDevices().ToList()
        For i As Integer = 0 To Math.Min(units.Count, devicelist.Length) - 1
            devicelist(i) = New FT_DEVICE_INFO_NODE With {.Description = units(i).@Description,
                .SerialNumber = units(i).@SerialNumber, .ID = (&H403UI << 16) Or Convert.ToUInt32(units(i).@PID, 16)}
        Next
        Return FT_STATUS.FT_OK
    End Function

    Public Function OpenBySerialNumber(ByVal serialnumber As String) As FT_STATUS
        unit = LoadDevices().FirstOrDefault(Function(d) d.@SerialNumber = serialnumber)
        If unit Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_FOUND
        Dim key As String = devicesPath & "|" & serialnumber
        If Not States.TryGetValue(key, state) Then
            state = New UnitState
            States.Add(key, state)
        End If
        Return FT_STATUS.FT_OK
    End Function

    Public Function Close() As FT_STATUS
        Dim status As FT_STATUS = Opened()
        unit = Nothing
        Return status
    End Function

    Public Function ResetDevice() As FT_STATUS
        Return Opened()
    End Function

    Public Function Purge(ByVal purgemask As UInteger) As FT_STATUS
        Return Opened()
    End Function

    Public Function SetBaudRate(ByVal BaudRate As UInteger) As FT_STATUS
        Return Opened()
    End Function

    Public Function SetDataCharacteristics(ByVal DataBits As Byte, ByVal StopBits As Byte, ByVal Parity As Byte) As FT_STATUS
        Return Opened()
    End Function

    Public Function SetFlowControl(ByVal FlowControl As UShort, ByVal Xon As Byte, ByVal Xoff As Byte) As FT_STATUS
        Return Opened()
    End Function

    Public Function SetRTS(ByVal Enable As Boolean) As FT_STATUS
        Return Opened()
    End Function

    Public Function SetDTR(ByVal Enable As Boolean) As FT_STATUS
        Return Opened()
    End Function

    Public Function SetTimeouts(ByVal ReadTimeout As UInteger, ByVal WriteTimeout As UInteger) As FT_STATUS
        Return Opened()
    End Function

    ''' <summary>
    ''' Mode &H20 (CBUS bit-bang) sets the pins; on a Base Station the low bit picks the Ethernet
    ''' module (1) or the radio (0).
    ''' </summary>
    Public Function SetBitMode(ByVal Mask As Byte, ByVal BitMode As Byte) As FT_STATUS
        If unit IsNot Nothing AndAlso BitMode = &H20 Then state.Pins = Mask
        Return Opened()
    End Function

    Public Function GetPinStates(ByRef BitMode As Byte) As FT_STATUS
        If unit IsNot Nothing Then BitMode = state.Pins
        Return Opened()
    End Function

    Public Function GetDeviceType(ByRef DeviceType As FT_DEVICE) As FT_STATUS
        If unit IsNot Nothing Then DeviceType = Chip()
        Return Opened()
    End Function

    Private Function Chip() As FT_DEVICE
        If unit.@Chip Is Nothing Then Return FT_DEVICE.FT_DEVICE_BM
        Return CType([Enum].Parse(GetType(FT_DEVICE), unit.@Chip), FT_DEVICE)
    End Function

    ''' <summary>
    ''' The status of an EEPROM call, which needs an open unit of that chip.
    ''' </summary>
    Private Function EepromStatus(ByVal needed As FT_DEVICE) As FT_STATUS
        If unit Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        If Chip() <> needed Then Return FT_STATUS.FT_INVALID_PARAMETER
        Return FT_STATUS.FT_OK
    End Function

    Public Function ReadFT232BEEPROM(ByVal ee232b As FT232B_EEPROM_STRUCTURE) As FT_STATUS
        Dim status As FT_STATUS = EepromStatus(FT_DEVICE.FT_DEVICE_BM)
        If status = FT_STATUS.FT_OK Then
            ee232b.ProductID = Convert.ToUInt16(unit.@PID, 16)
            ee232b.SerialNumber = unit.@SerialNumber
        End If
        Return status
    End Function

    Public Function ReadXSeriesEEPROM(ByVal eeX As FT_XSERIES_EEPROM_STRUCTURE) As FT_STATUS
        Dim status As FT_STATUS = EepromStatus(FT_DEVICE.FT_DEVICE_X_SERIES)
        If status = FT_STATUS.FT_OK Then
            eeX.ProductID = Convert.ToUInt16(unit.@PID, 16)
            eeX.SerialNumber = unit.@SerialNumber
        End If
        Return status
    End Function

    Public Function WriteFT232BEEPROM(ByVal ee232b As FT232B_EEPROM_STRUCTURE) As FT_STATUS
        Return WriteProductID(FT_DEVICE.FT_DEVICE_BM, ee232b.ProductID)
    End Function

    Public Function WriteXSeriesEEPROM(ByVal eeX As FT_XSERIES_EEPROM_STRUCTURE) As FT_STATUS
        Return WriteProductID(FT_DEVICE.FT_DEVICE_X_SERIES, eeX.ProductID)
    End Function

    ''' <summary>
    ''' Stores the product id that an EEPROM write of that chip gives the open unit.
    ''' </summary>
    Private Function WriteProductID(ByVal needed As FT_DEVICE, ByVal productID As UShort) As FT_STATUS
        Dim status As FT_STATUS = EepromStatus(needed)
        If status = FT_STATUS.FT_OK Then
            unit.@PID = productID.ToString("X4")
            Save()
        End If
        Return status
    End Function

    Public Function GetRxBytesAvailable(ByRef RxQueue As UInteger) As FT_STATUS
        If unit IsNot Nothing Then RxQueue = CUInt(state.Reply.Count)
        Return Opened()
    End Function

    Public Function Read(ByVal dataBuffer As Byte(), ByVal numBytesToRead As UInteger, ByRef numBytesRead As UInteger) As FT_STATUS
        If unit Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        numBytesRead = CUInt(Math.Min(Math.Min(numBytesToRead, dataBuffer.Length), state.Reply.Count))
        state.Reply.CopyTo(0, dataBuffer, 0, CInt(numBytesRead))
        state.Reply.RemoveRange(0, CInt(numBytesRead))
        Return FT_STATUS.FT_OK
    End Function

    Public Function Write(ByVal dataBuffer As String, ByVal numBytesToWrite As Integer, ByRef numBytesWritten As UInteger) As FT_STATUS
        Return Write(Encoding.ASCII.GetBytes(dataBuffer), numBytesToWrite, numBytesWritten)
    End Function

    ''' <summary>
    ''' The unit takes "+++" at once and any other command at its CR; a LF after the CR is ignored.
    ''' </summary>
    Public Function Write(ByVal dataBuffer As Byte(), ByVal numBytesToWrite As Integer, ByRef numBytesWritten As UInteger) As FT_STATUS
        If unit Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        For i As Integer = 0 To numBytesToWrite - 1
            Dim c As Char = Chr(dataBuffer(i))
            If c = vbCr Then
                Answer(state.Input.ToString())
                state.Input.Clear()
            ElseIf c <> vbLf OrElse state.Input.Length > 0 Then
                state.Input.Append(c)
                If state.Input.ToString() = "+++" Then
                    Answer("+++")
                    state.Input.Clear()
                End If
            End If
        Next
        numBytesWritten = CUInt(numBytesToWrite)
        Return FT_STATUS.FT_OK
    End Function

    Private Sub Reply(ByVal text As String)
        state.Reply.AddRange(Encoding.ASCII.GetBytes(text))
    End Sub

    Private Sub Answer(ByVal command As String)
        Select Case unit.@Kind
            Case "WiFi"
                AnswerAT(command)
            Case "edlNet"
                AnswerATi(command)
            Case "BaseStation"
                If (state.Pins And 1) <> 0 Then AnswerATi(command) Else AnswerAT(command)
        End Select
    End Sub

    ''' <summary>
    ''' The path a Base Station parameter belongs to ("Net" or "Radio"); other units have none.
    ''' </summary>
    Private Function ParamPath() As String
        If unit.@Kind <> "BaseStation" Then Return ""
        If (state.Pins And 1) <> 0 Then Return "Net"
        Return "Radio"
    End Function

    Private Function FindParam(ByVal name As String) As XElement
        Return unit.Elements("Param").FirstOrDefault(
            Function(p) String.Equals(p.@Name, name, StringComparison.OrdinalIgnoreCase) AndAlso If(p.@Path, "") = ParamPath())
    End Function

    Private Function GetParam(ByVal name As String) As String
        Dim p As XElement = FindParam(name)
        If p Is Nothing Then Return Nothing
        Return p.@Value
    End Function

    Private Sub SetParam(ByVal name As String, ByVal value As String)
        Dim p As XElement = FindParam(name)
        If p Is Nothing Then
            p = New XElement("Param", New XAttribute("Name", name))
            If ParamPath() <> "" Then p.@Path = ParamPath()
            unit.Add(p)
        End If
        p.@Value = value
        Save()
    End Sub

    ''' <summary>
    ''' AT dialect: "AT" + two-letter command + CR reads a parameter, with a value after the
    ''' command sets it.
    ''' </summary>
    Private Sub AnswerAT(ByVal command As String)
        If command = "+++" Then
            Reply("OK" & vbCr)
            Return
        End If
        If Not command.StartsWith("AT", StringComparison.OrdinalIgnoreCase) OrElse command.Length < 4 Then
            Reply("ERROR" & vbCr)
            Return
        End If
        Dim name As String = command.Substring(2, 2).ToUpperInvariant()
        Dim value As String = command.Substring(4)
        Select Case name
            Case "CN", "WR", "FR"
                Reply("OK" & vbCr)
            Case "AC"
                Join()
                Reply("OK" & vbCr)
            Case "NR"
                SetParam("AI", "23")
                Reply("OK" & vbCr)
            Case "AS"
                Scan()
            Case Else
                If value <> "" Then
                    SetParam(name, value)
                    Reply("OK" & vbCr)
                ElseIf GetParam(name) Is Nothing Then
                    Reply("ERROR" & vbCr)
                Else
                    Reply(GetParam(name) & vbCr)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Five fields per access point, each ended by CR: scan type, channel, security, signal, SSID.
    ''' A unit that is joined (AI 0) cannot scan until NR resets its connection.
    ''' </summary>
    Private Sub Scan()
        If GetParam("AI") = "0" Then
            Reply("ERROR" & vbCr)
            Return
        End If
        For Each ap As XElement In unit.Elements("AccessPoint")
            Reply(String.Join(vbCr, ap.@ScanType, ap.@Channel, ap.@Security, ap.@Signal, ap.@SSID) & vbCr)
        Next
    End Sub

    ''' <summary>
    ''' AC applies the SSID (ID) and key (PK): the unit joins an access point of that SSID that is
    ''' open or whose key matches, taking the address it leases (Address) as MY.
    ''' </summary>
    Private Sub Join()
        Dim ap As XElement = unit.Elements("AccessPoint").FirstOrDefault(Function(a) a.@SSID = GetParam("ID"))
        If ap Is Nothing Then
            SetParam("AI", "FF")
        ElseIf ap.@Security = "00" OrElse ap.@Key = GetParam("PK") Then
            SetParam("AI", "0")
            If ap.@Address IsNot Nothing Then SetParam("MY", ap.@Address)
        Else
            SetParam("AI", "27")
        End If
    End Sub

    ''' <summary>
    ''' AT+i dialect: "AT+I" + name + "?" (or "AT+IRP…") reads, "AT+I" + name + "=" + value sets.
    ''' </summary>
    Private Sub AnswerATi(ByVal command As String)
        If command = "+++" Then
            Reply("I/ONLINE" & vbCrLf)
            Return
        End If
        If Not command.StartsWith("AT+I", StringComparison.OrdinalIgnoreCase) Then
            Reply("I/ERROR (041)" & vbCrLf)
            Return
        End If
        Dim rest As String = command.Substring(4)
        Dim name As String = rest.TrimEnd("?"c)
        If rest = "" OrElse rest.ToUpperInvariant() = "SNMD" OrElse rest.ToUpperInvariant() = "DOWN" Then
            Reply("I/OK" & vbCrLf)
        ElseIf rest.Contains("=") Then
            SetParam(rest.Substring(0, rest.IndexOf("=")), rest.Substring(rest.IndexOf("=") + 1))
            Reply("I/OK" & vbCrLf)
        ElseIf (rest.EndsWith("?") OrElse rest.StartsWith("RP", StringComparison.OrdinalIgnoreCase)) AndAlso GetParam(name) IsNot Nothing Then
            Reply(command & vbCrLf & GetParam(name) & vbCrLf & "I/OK" & vbCrLf)
        Else
            Reply("I/ERROR (043)" & vbCrLf)
        End If
    End Sub

End Class
