' Drives USB serial-converter devices through the FTDI D2XX .NET wrapper, and picks each unit by
' its serial number. Every operation opens the device, does one piece of work and closes it again,
' so no handle stays open between calls. The work is one of: write a command and collect the
' reply, read or set pin states, configure the port, or read or write the EEPROM. All functions
' return True on failure and False on success, and put a message in an error string. The shared
' ftdi object and FT_Status field carry state from one call to the next, and GetListOfDevices must
' run before the Descriptions, PIDs and SNs properties, which read the list it stores.
Option Explicit On
Imports FTD2XX_NET

Public Class dqUSB_IO

    ''' <summary>
    ''' Single driver object used by every method. Each method opens and closes it in turn, so two
    ''' calls running at once would act on the same handle.
    ''' </summary>
    Public ftdi As New FTDI
    ''' <summary>
    ''' Status of the most recent driver call, overwritten by every method. GetListOfDevices reads
    ''' it after calling getNumOfDevices rather than using that function's return value.
    ''' </summary>
    Public FT_Status As FTDI.FT_STATUS = FTDI.FT_STATUS.FT_OK
    ''' <summary>
    ''' EEPROM images for the two chip families that GetPID and SetPID handle. Those methods take
    ''' parameters of the same names, which hide these fields inside them.
    ''' </summary>
    Public ObjEE_Struct As FTDI.FT232B_EEPROM_STRUCTURE = New FTDI.FT232B_EEPROM_STRUCTURE()
    Public ObjEE_StructX As FTDI.FT_XSERIES_EEPROM_STRUCTURE = New FTDI.FT_XSERIES_EEPROM_STRUCTURE()
    Public FT_Device_Count As Integer
    Public FT_Serial_Number As String
    Public FT_Description As String
    Public FT_Handle As Integer
    Public ft As FTDI.FT_STATUS
    ''' <summary>
    ''' Receives the messages of GetCBUS, SetCBUS, GetPID and SetPID, which have no error parameter.
    ''' Methods that have an errDesc or ErrDesc parameter write to that parameter instead, since VB
    ''' names ignore case and the parameter hides this field.
    ''' </summary>
    Private errDesc As String
    ''' <summary>
    ''' Device info nodes filled by GetListOfDevices, one per attached device; stays Nothing until
    ''' that call gets past its count check.
    ''' </summary>
    Private USBList() As FTDI.FT_DEVICE_INFO_NODE

    ''' <summary>
    ''' Applied by InitDevice through SetTimeouts; SetTimeOut can put other values on a device.
    ''' </summary>
    Public Const ReadTimeOut As UInteger = 100          'msec
    Public Const WriteTimeOut As UInteger = 100         'msec  used to be 2500   6/7/2018
    Public Const CommandModeTimeOut As UInteger = 4000  'msec
    Public Const Desc_edlWiFi As String = "Marathon edlWiFi"
    Public Const Desc_edlNet As String = "Marathon edlNet"
    Public Const Desc_BaseStation As String = "Marathon Base Station"
    Public Const Desc_MicroDL As String = "MicroDL Reader"
    Public Const Desc_DataCable As String = "Marathon Data Cable"


    ''' <summary>
    ''' Sends CmdArray whole and returns whatever reply arrives. After a 50 ms pause it polls the
    ''' receive count every 100 ms (500 ms with WaitLonger4Data). It stops once two polls in a row
    ''' see the same non-zero count, or once 4 seconds have passed. Example at 100 ms polling:
    ''' counts 0, 12, 30, 30 end the wait on the fourth poll, and 30 bytes are read. The result is
    ''' True on any failure, with errDesc set, except when an exception is shown in a message box.
    ''' </summary>
    Public Function SendCmdGetResult(ByVal FT_Serial_Number As String, ByRef CmdArray As Byte(), ByVal numBytesToRead As UInteger, ByRef ReturnArray() As Byte, ByRef errDesc As String, Optional ByVal WaitLonger4Data As Boolean = False) As Boolean
        SendCmdGetResult = True
        ' Exit Function inside this Try still runs the Finally block, so Close is called on every
        ' path, including when opening failed.
        Try
            FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            ' The full array length is written, so the caller sizes CmdArray to exactly the
            ' command bytes.
            Dim cmdLen As Integer = CmdArray.Count()    'modified for longer commands
            Dim bytesWritten As UInteger
            FT_Status = ftdi.Write(CmdArray, cmdLen, bytesWritten)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to write to device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            ' Gives the device time to start replying before the first poll.
            System.Threading.Thread.Sleep(50)

            Dim NumRxBytes As UInteger = 0
            Dim LastNumRxBytes As UInteger
            Dim StartTime As Date
            ' The deadline is fixed once, before polling starts, so a reply that keeps growing is
            ' cut off at 4 seconds and only what has arrived by then is read.
            StartTime = Now.AddSeconds(4)
            Do
                If WaitLonger4Data Then
                    System.Threading.Thread.Sleep(500)
                Else
                    System.Threading.Thread.Sleep(100)
                End If
                LastNumRxBytes = NumRxBytes
                FT_Status = ftdi.GetRxBytesAvailable(NumRxBytes)
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    errDesc = "Failed to GetRxBytesAvailable, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                    Exit Function
                End If
            Loop Until LastNumRxBytes = NumRxBytes And NumRxBytes > 0 Or Now > StartTime
            Dim ActualBytesRead As UInteger = 0
            ' Reads the count seen at the last poll into the array the caller supplied; bytes that
            ' arrive after that poll are not part of this read.
            FT_Status = ftdi.Read(ReturnArray, NumRxBytes, ActualBytesRead)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to read device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If
            ' Trims the buffer to the bytes actually read. ActualBytesRead - 1 is computed as
            ' Long, so zero bytes read gives an upper bound of -1 and an empty array rather than
            ' an overflow.
            ReDim Preserve ReturnArray(ActualBytesRead - 1)

            SendCmdGetResult = False    'Success
        Catch ex As Exception
            ' The return value stays True, so callers see a failure, but errDesc keeps whatever it
            ' held before.
            MsgBox("Exception in SendCmdGetResult" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "SendCmdGetResult")
        Finally
            FT_Status = ftdi.Close()
        End Try

    End Function

    ''' <summary>
    ''' Same exchange as SendCmdGetResult, tuned for short replies: no pause after writing, polls
    ''' every 20 ms, and gives up after 1 second. Example: counts 0, 5, 5 end the loop after about
    ''' 60 ms with 5 bytes. There is no WaitLonger4Data option.
    ''' </summary>
    Public Function SendCmdGetResultFast(ByVal FT_Serial_Number As String, ByRef CmdArray As Byte(), ByVal numBytesToRead As UInteger, ByRef ReturnArray() As Byte, ByRef errDesc As String) As Boolean
        SendCmdGetResultFast = True
        Try
            FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            Dim cmdLen As Integer = CmdArray.Count()    'modified for longer commands
            Dim bytesWritten As UInteger
            FT_Status = ftdi.Write(CmdArray, cmdLen, bytesWritten)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to write to device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            Dim NumRxBytes As UInteger = 0
            Dim LastNumRxBytes As UInteger
            Dim StartTime As Date
            ' One-second deadline, polled every 20 ms so that a reply still arriving shows a growing count.
            StartTime = Now.AddSeconds(1)
            Do
                System.Threading.Thread.Sleep(20)
                LastNumRxBytes = NumRxBytes
                FT_Status = ftdi.GetRxBytesAvailable(NumRxBytes)
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    errDesc = "Failed to GetRxBytesAvailable, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                    Exit Function
                End If
            Loop Until LastNumRxBytes = NumRxBytes And NumRxBytes > 0 Or Now > StartTime
            Dim ActualBytesRead As UInteger = 0
            FT_Status = ftdi.Read(ReturnArray, NumRxBytes, ActualBytesRead)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to read device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If
            ' As in SendCmdGetResult, zero bytes read leaves an empty array.
            ReDim Preserve ReturnArray(ActualBytesRead - 1)

            SendCmdGetResultFast = False    'Success
        Catch ex As Exception
            MsgBox("Exception in SendCmdGetResult" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "SendCmdGetResult")
        Finally
            FT_Status = ftdi.Close()
        End Try

    End Function

    ''' <summary>
    ''' Collects queued or arriving bytes without sending anything first. The timing and stopping
    ''' rule match SendCmdGetResult: a 50 ms pause, 100 or 500 ms polls, a 4-second deadline, and a
    ''' read of the last stable count.
    ''' </summary>
    Public Function GetResult(ByVal FT_Serial_Number As String, ByVal numBytesToRead As UInteger, ByRef ReturnArray() As Byte, ByRef errDesc As String, Optional ByVal WaitLonger4Data As Boolean = False) As Boolean
        GetResult = True
        Try
            FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            System.Threading.Thread.Sleep(50)

            Dim NumRxBytes As UInteger = 0
            Dim LastNumRxBytes As UInteger
            Dim StartTime As Date
            StartTime = Now.AddSeconds(4)
            Do
                If WaitLonger4Data Then
                    System.Threading.Thread.Sleep(500)
                Else
                    System.Threading.Thread.Sleep(100)
                End If
                LastNumRxBytes = NumRxBytes
                FT_Status = ftdi.GetRxBytesAvailable(NumRxBytes)
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    errDesc = "Failed to GetRxBytesAvailable, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                    Exit Function
                End If
            Loop Until LastNumRxBytes = NumRxBytes And NumRxBytes > 0 Or Now > StartTime
            Dim ActualBytesRead As UInteger = 0
            FT_Status = ftdi.Read(ReturnArray, NumRxBytes, ActualBytesRead)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to read device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If
            ' Zero bytes read gives an upper bound of -1 here too, leaving ReturnArray empty.
            ReDim Preserve ReturnArray(ActualBytesRead - 1)

            GetResult = False    'Success
        Catch ex As Exception
            MsgBox("Exception in GetResult" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "GetResult")
        Finally
            FT_Status = ftdi.Close()
        End Try

    End Function

    ''' <summary>
    ''' Takes one sample of the receive queue size and returns it in RxQ_Bytes without reading the
    ''' data. The sample is taken after 150 ms, or 550 ms with WaitLonger4Data, which is the fixed
    ''' pause plus the chosen wait.
    ''' </summary>
    Public Function GetNumRxBytesAvailable(ByVal FT_Serial_Number As String, ByRef RxQ_Bytes As UInteger, ByRef errDesc As String, Optional ByVal WaitLonger4Data As Boolean = False) As Boolean
        GetNumRxBytesAvailable = True
        Try
            FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            System.Threading.Thread.Sleep(50)

            If WaitLonger4Data Then
                System.Threading.Thread.Sleep(500)
            Else
                System.Threading.Thread.Sleep(100)
            End If
            FT_Status = ftdi.GetRxBytesAvailable(RxQ_Bytes)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                errDesc = "Failed to GetRxBytesAvailable, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Exit Function
            End If

            GetNumRxBytesAvailable = False    'Success
        Catch ex As Exception
            MsgBox("Exception in GetNumRxBytesAvailable" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "GetNumRxBytesAvailable")
        Finally
            FT_Status = ftdi.Close()
        End Try

    End Function


    ''' <summary>
    ''' Reads the pin state byte and maps bit value 2 to relay 1 and bit value 8 to relay 2. For
    ''' example, a state of &amp;H0A sets both True, and &amp;H08 sets only Rly2On. The outputs are
    ''' written only after a successful close, so any failure leaves Rly1On and Rly2On as the caller
    ''' passed them.
    ''' </summary>
    Public Function GetRelayStatus(ByVal FT_Serial_Number As String, ByRef Rly1On As Boolean, ByRef Rly2On As Boolean, ByRef ErrDesc As String) As Boolean
        GetRelayStatus = True
        Dim lclRelayStates As Byte
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else 
            FT_Status = ftdi.GetPinStates(lclRelayStates)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                ErrDesc = "Failed to read USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                ' This close result is not stored, so FT_Status and ErrDesc keep the pin-read
                ' failure.
                ftdi.Close()
            Else
                FT_Status = ftdi.Close()
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    ErrDesc = "Failed to Close USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Else
                    Rly1On = (lclRelayStates And 2) <> 0
                    Rly2On = (lclRelayStates And 8) <> 0
                    GetRelayStatus = False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Builds one byte from the relay flags using the bit values GetRelayStatus reads back: neither
    ''' on gives 0, relay 1 only gives 2, relay 2 only gives 8, and both give 2 Or 8 = 10. The byte
    ''' is sent as a one-character string.
    ''' </summary>
    Public Function SetRelays(ByVal FT_Serial_Number As String, ByVal Rly1On As Boolean, ByVal Rly2On As Boolean, ByRef ErrDesc As String) As Boolean
        SetRelays = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to open USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If

        Dim CmdArray(0) As Byte
        CmdArray(0) = 0         'all off (RS-232 idle)
        If Rly1On Then CmdArray(0) = 2
        If Rly2On Then CmdArray(0) = CmdArray(0) Or 8

        ' Every value built above is below 128, so Chr gives a single plain character with that
        ' code.
        Dim strCmd As String = Chr(CmdArray(0))
        Dim bytesWritten As UInteger
        FT_Status = ftdi.Write(strCmd, 1, bytesWritten)  'if string contains 1 character, one byte is sent to base station
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to write to USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            ftdi.Close()
            Exit Function
        End If

        FT_Status = ftdi.Close()
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to Close USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            SetRelays = False
        End If
    End Function

    ''' <summary>
    ''' Same open, read pins, close sequence as GetRelayStatus, reading bit values 32 and 64. A
    ''' state byte of &amp;H60 sets both In1 and In2, and &amp;H20 sets only In1. In1 and In2 are
    ''' untouched on any failure.
    ''' </summary>
    Public Function GetInputStatus(ByVal FT_Serial_Number As String, ByRef In1 As Boolean, ByRef In2 As Boolean, ByRef ErrDesc As String) As Boolean
        GetInputStatus = True
        Dim lclStates As Byte
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            FT_Status = ftdi.GetPinStates(lclStates)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                ErrDesc = "Failed to read USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                ftdi.Close()
            Else
                FT_Status = ftdi.Close()
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    ErrDesc = "Failed to Close USB device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Else
                    '       PIN 4 = 32
                    In1 = (lclStates And 32) <> 0
                    '       PIN 5 = 64
                    In2 = (lclStates And 64) <> 0

                    GetInputStatus = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks the driver how many devices are attached. The count is copied back into DeviceCount
    ''' even when the call fails. The incoming DeviceCount is first converted to UInteger, so it
    ''' must not be negative.
    ''' </summary>
    Public Function getNumOfDevices(ByRef DeviceCount As Integer, ByRef errDesc As String) As Boolean
        Dim localDeviceCount As UInteger = DeviceCount
        getNumOfDevices = True
        FT_Status = ftdi.GetNumberOfDevices(localDeviceCount)
        DeviceCount = localDeviceCount
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to get device count , FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If
        getNumOfDevices = False
    End Function

    ''' <summary>
    ''' Brings a device to a known state in a fixed order. The steps are: reset; clear both buffers;
    ''' 9600 baud, 8 data bits, 1 stop bit, no parity; no flow control; RTS and DTR raised; the
    ''' class timeouts; a 100 ms pause; and a query of the receive count. Each step runs only if the
    ''' one before succeeded. A failure records its message, closes the device and returns True.
    ''' False comes back only after the final close succeeds.
    ''' </summary>
    Public Function InitDevice(ByVal FT_Serial_Number As String, ByRef ErrDesc As String) As Boolean
        InitDevice = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            FT_Status = ftdi.ResetDevice()
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                ErrDesc = "Failed to Reset device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                ftdi.Close()
            Else
                ' Purging after the reset drops any bytes left from before, so nothing stale is
                ' still queued when the configuration steps below run.
                FT_Status = ftdi.Purge(FTDI.FT_PURGE.FT_PURGE_RX Or FTDI.FT_PURGE.FT_PURGE_TX)
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    ErrDesc = "Failed to Purge device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                    ftdi.Close()
                Else
                    ' Set the baud rate
                    FT_Status = ftdi.SetBaudRate(9600)
                    If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                        ErrDesc = "Failed to Set Baud rate, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                        ftdi.Close()
                    Else
                        ' Set the data characteristics
                        FT_Status = ftdi.SetDataCharacteristics(FTDI.FT_DATA_BITS.FT_DATA_BITS_8, FTDI.FT_STOP_BITS.FT_STOP_BITS_1, FTDI.FT_PARITY.FT_PARITY_NONE)
                        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                            ErrDesc = "Failed to Set Data Characteristics, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                            ftdi.Close()
                        Else
                            'Set Flow control
                            FT_Status = ftdi.SetFlowControl(FTDI.FT_FLOW_CONTROL.FT_FLOW_NONE, 0, 0)
                            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                                ErrDesc = "Failed to Set Flow Control, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                                ftdi.Close()
                            Else
                                FT_Status = ftdi.SetRTS(True)
                                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                                    ErrDesc = "Failed to Set RTS, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                                    ftdi.Close()
                                Else
                                    'Turns RXLED off of base station
                                    FT_Status = ftdi.SetDTR(True)
                                    If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                                        ErrDesc = "Failed to Set DTR, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                                        ftdi.Close()
                                    Else
                                        'Sets the read and write timeouts in milliseconds for the FT232R
                                        FT_Status = ftdi.SetTimeouts(ReadTimeOut, WriteTimeOut)    'read time out changed from 500 ms to 100 ms to prevent slamming the MicroDL reader
                                        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                                            ErrDesc = "Failed to Set DTR, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                                            ftdi.Close()
                                        Else
                                            Dim numBytesNotRead As UInteger
                                            ' A short pause before the last status query; a
                                            ' failure of that query still makes the whole
                                            ' initialization fail.
                                            System.Threading.Thread.Sleep(100)
                                            FT_Status = ftdi.GetRxBytesAvailable(numBytesNotRead)
                                            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                                                ErrDesc = "Failed to Get number of bytes waiting to be read, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                                                ftdi.Close()
                                            Else
                                                FT_Status = ftdi.Close()
                                                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                                                    ErrDesc = "Failed to Close device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                                                Else
                                                    InitDevice = False
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills USBList with one info node per attached device. It calls getNumOfDevices and then
    ''' judges success by the FT_Status field that call left. On success, Descriptions, PIDs and SNs
    ''' can be read.
    ''' </summary>
    Public Function GetListOfDevices(ByRef ErrDesc As String) As Boolean
        GetListOfDevices = True
        Dim DevCount As Integer

        getNumOfDevices(DevCount, ErrDesc)

        If FT_Status <> FTDI.FT_STATUS.FT_OK Then
            Exit Function
        Else
            ' A zero count would size USBList with upper bound -1, so it is treated as a failure
            ' before any allocation.
            If DevCount = 0 Then
                ErrDesc = "Failed to get number of devices (error " & FT_Status.ToString() & ")"
                Exit Function
            End If
        End If

        ' Allocate storage for device info list
        ReDim USBList(DevCount - 1)

        ' Populate device info list
        FT_Status = ftdi.GetDeviceList(USBList)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to get List of Devices , FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If

        GetListOfDevices = False
    End Function

    ''' <summary>
    ''' Copies each node's description into a new array, index for index with PIDs and SNs. USBList
    ''' must have been filled by GetListOfDevices first; while it is Nothing, UBound raises an
    ''' exception.
    ''' </summary>
    Public ReadOnly Property Descriptions() As String()
        Get
            Dim lclDescriptions() As String
            ReDim lclDescriptions(UBound(USBList))
            For idx As Integer = 0 To UBound(USBList)
                lclDescriptions(idx) = USBList(idx).Description
            Next
            Return lclDescriptions
        End Get
    End Property

    ''' <summary>
    ''' Keeps only the low 16 bits of each device ID; for example, an ID of &amp;H12345678 yields
    ''' &amp;H5678.
    ''' </summary>
    Public ReadOnly Property PIDs() As Integer()
        Get
            Dim lclPIDs() As Integer
            ReDim lclPIDs(UBound(USBList))
            For idx As Integer = 0 To UBound(USBList)
                lclPIDs(idx) = CInt(USBList(idx).ID And &HFFFF)
            Next
            Return lclPIDs
        End Get
    End Property

    ''' <summary>
    ''' Serial numbers in the same order as Descriptions and PIDs, so an index found in one array
    ''' picks the serial to pass to the other methods of this class.
    ''' </summary>
    Public ReadOnly Property SNs() As String()
        Get
            Dim lclSNs() As String
            ReDim lclSNs(UBound(USBList))
            For idx As Integer = 0 To UBound(USBList)
                lclSNs(idx) = USBList(idx).SerialNumber
            Next
            Return lclSNs
        End Get
    End Property

    ''' <summary>
    ''' Opens the device, sets the given read and write timeouts in milliseconds and closes it,
    ''' returning True on failure. InitDevice applies the class constants instead.
    ''' </summary>
    Public Function SetTimeOut(ByVal FT_Serial_Number As String, ByVal locReadTimeOut As UInteger, ByVal locWriteTimeOut As UInteger, ByRef ErrDesc As String) As Boolean
        SetTimeOut = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            ErrDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            FT_Status = ftdi.SetTimeouts(locReadTimeOut, locWriteTimeOut)
            If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                ErrDesc = "Failed to Set DTR, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                ftdi.Close()
            Else
                FT_Status = ftdi.Close()
                If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
                    ErrDesc = "Failed to Close device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
                Else
                    SetTimeOut = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the pin state byte into Mask. Errors go to the private errDesc field because the
    ''' method has no error parameter, so a caller only sees True.
    ''' </summary>
    Public Function GetCBUS(ByVal FT_Serial_Number As String, ByRef Mask As Byte) As Boolean
        GetCBUS = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If
        FT_Status = ftdi.GetPinStates(Mask)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to GetPinStates for CBUS. " & CStr(FT_Status) & " :" & FT_Status.ToString()
            ftdi.Close()
            Exit Function
        End If
        FT_Status = ftdi.Close()
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to Close device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            GetCBUS = False
        End If
    End Function

    ''' <summary>
    ''' Sets bit mode &amp;H20, which is the library's CBUS bit-bang mode, with Mask as the pin
    ''' setting, so Mask acts on the CBUS pins. Errors go to the private errDesc field.
    ''' </summary>
    Public Function SetCBUS(ByVal FT_Serial_Number As String, ByRef Mask As Byte) As Boolean
        Dim lclEnable As Byte = &H20
        SetCBUS = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If
        FT_Status = ftdi.SetBitMode(Mask, lclEnable)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to GetPinStates for CBUS. " & CStr(FT_Status) & " :" & FT_Status.ToString()
            ftdi.Close()
            Exit Function
        End If
        FT_Status = ftdi.Close()
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to Close device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            SetCBUS = False
        End If
    End Function

    ''' <summary>
    ''' Reads the EEPROM into one of the two objects passed in, chosen by chip type:
    ''' ReadXSeriesEEPROM for X-series and ReadFT232BEEPROM for BM. For any other type nothing is
    ''' read, and the status left by GetDeviceType decides the result. The parameters hide the
    ''' public fields of the same names, so the reads go into the objects passed in, not into those
    ''' fields.
    ''' </summary>
    Public Function GetPID(ByVal FT_Serial_Number As String, ObjEE_Struct As FTDI.FT232B_EEPROM_STRUCTURE, ObjEE_StructX As FTDI.FT_XSERIES_EEPROM_STRUCTURE) As Boolean
        Dim ft_type As FTDI.FT_DEVICE
        GetPID = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If
        FT_Status = ftdi.GetDeviceType(ft_type)

        ' Only the object that matches the chip is read into; the other one passed in is left as
        ' it was.
        Select Case ft_type
            Case FTDI.FT_DEVICE.FT_DEVICE_X_SERIES
                FT_Status = ftdi.ReadXSeriesEEPROM(ObjEE_StructX)
            Case FTDI.FT_DEVICE.FT_DEVICE_BM
                FT_Status = ftdi.ReadFT232BEEPROM(ObjEE_Struct)
        End Select

        If FT_Status <> FTDI.FT_STATUS.FT_OK Then
            errDesc = "Failed to GetPID. " & CStr(FT_Status) & " :" & FT_Status.ToString()
            ftdi.Close()
            Exit Function
        End If

        FT_Status = ftdi.Close()
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to Close device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            GetPID = False
        End If
    End Function

    ''' <summary>
    ''' Writes the EEPROM object that matches the chip type, X-series or BM, choosing the same way
    ''' as GetPID, so objects read by GetPID can be changed and passed back. Other chip types write
    ''' nothing. Errors go to the private errDesc field.
    ''' </summary>
    Public Function SetPID(ByVal FT_Serial_Number As String, ByVal ObjEE_Struct As FTDI.FT232B_EEPROM_STRUCTURE, ByVal ObjEE_StructX As FTDI.FT_XSERIES_EEPROM_STRUCTURE) As Boolean
        SetPID = True
        FT_Status = ftdi.OpenBySerialNumber(FT_Serial_Number)
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to open device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
            Exit Function
        End If

        ' The EEPROM of the unit's own chip is written, as GetPID reads it.
        Dim ft_type As FTDI.FT_DEVICE
        FT_Status = ftdi.GetDeviceType(ft_type)
        Select Case ft_type
            Case FTDI.FT_DEVICE.FT_DEVICE_X_SERIES
                FT_Status = ftdi.WriteXSeriesEEPROM(ObjEE_StructX)
            Case FTDI.FT_DEVICE.FT_DEVICE_BM
                FT_Status = ftdi.WriteFT232BEEPROM(ObjEE_Struct)
        End Select

        If FT_Status <> FTDI.FT_STATUS.FT_OK Then
            errDesc = "Failed to SetPID. " & CStr(FT_Status) & " :" & FT_Status.ToString()
            ftdi.Close()
            Exit Function
        End If

        FT_Status = ftdi.Close()
        If (FT_Status <> FTDI.FT_STATUS.FT_OK) Then
            errDesc = "Failed to Close device, FTStatus= " & CStr(FT_Status) & " :" & FT_Status.ToString()
        Else
            SetPID = False
        End If
    End Function

End Class
