Imports System.Text
Imports System.Threading
Imports dqUSB.dqUSBFunctions

Module RF_Functions
    ''' <summary>
    ''' Result True means failure, with the reason in errDesc. Base stations use the radio path when
    ''' OptRadio is set and the network path otherwise. Other logger types return False without
    ''' touching the device.
    ''' </summary>
    Public Function RFCommandMode(ByVal State As Boolean, ByVal SerialNum_USB As String, ByVal lgrType As USB_Obj.LgrTypes, ByRef errDesc As String, ByVal OptRadio As Boolean) As Boolean
        Select Case lgrType
            Case USB_Obj.LgrTypes.WiFi
                Return RFCommandModeRF(State, SerialNum_USB, errDesc)
            Case USB_Obj.LgrTypes.edlNet
                Return RFCommandMode_NET(State, SerialNum_USB, errDesc)
            Case USB_Obj.LgrTypes.BaseStation
                If OptRadio Then
                    Return RFCommandModeRF(State, SerialNum_USB, errDesc)
                Else
                    Return RFCommandMode_NET(State, SerialNum_USB, errDesc)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Sends "+++" and expects a reply containing "OK". The ft calls are treated as returning True
    ''' on error. NotInCmdMode is Static, so one flag is shared by every call and every adapter
    ''' serial number.
    ''' </summary>
    Function RFCommandModeRF(ByVal State As Boolean, ByVal SerialNum_USB As String, ByRef errDesc As String) As Boolean

        ' Use AT mode to command USB/RF links
        '************************************
        Static NotInCmdMode As Boolean = True
        Dim packread(270) As Byte
        Dim sendStrb() As Byte
        Dim bRFCommandMode As Boolean = True

        If State Then              ' Set WiFiConfig to AT mode
            '*************************** ENTER Command Mode ****************'

            ' byte sequence to send
            Dim cmdStr() As Byte = {CByte(Asc("+")), CByte(Asc("+")), CByte(Asc("+"))}
            sendStrb = cmdStr

            ' The flag is cleared before the attempt, so a later exit call sends "ATCN" even if
            ' entering failed.
            NotInCmdMode = False              ' Set command mode flag

            ' Set USB Timeout
            If ft.SetTimeOut(SerialNum_USB, dqUSB_IO.CommandModeTimeOut, dqUSB_IO.CommandModeTimeOut, errDesc) Then
                errDesc = "Error setting Timeout, RFCommandModeRF." & vbNewLine & errDesc
                Return True
            End If

            ' The 500 ms pauses before and after "+++" keep the line quiet around the escape
            ' sequence.
            Thread.Sleep(500)

            ' Send +++ to enter command mode
            If Not ft.SendCmdGetResult(SerialNum_USB, sendStrb, 20, packread, errDesc, False) Then

                ' Now that the RF module is in command mode, see respond with Hex "2B 4F 4B 0D 0A" = +OK
                ' Create a UTF8Encoding.
                Dim ByteConverter As UTF8Encoding = New UTF8Encoding()
                ' Trim does not strip the zero bytes left in the 271-byte buffer, so the reply is
                ' searched with InStr rather than compared whole.
                Dim RFResponse As String = ByteConverter.GetString(packread).Trim

                If InStr(RFResponse, "OK") <> 0 Then
                    bRFCommandMode = False
                Else
                    errDesc = "Error entering into command mode, incorrect reply. Unit may not be connected to USB adapter" & vbNewLine & errDesc
                End If
            Else
                errDesc = "Error entering into command mode" & vbNewLine & errDesc
                bRFCommandMode = True
            End If
            ' Afterwards the timeouts drop to 100 ms for the following commands. The result of
            ' that call is not checked.
            Thread.Sleep(500)

            '*************** Change USB port TimeOut to 100 mSecs *************'
            ft.SetTimeOut(SerialNum_USB, dqUSB_IO.ReadTimeOut, dqUSB_IO.WriteTimeOut, errDesc)

        Else ' turn AT mode off 

            ' Exit is sent only while the shared flag says command mode was entered. The flag is
            ' set again before sending, so a failed exit is not retried.
            If Not NotInCmdMode Then

                ' Produces "ATCN" plus CR, 5 bytes.
                Dim cmdStr() As Byte = CreateCmdBArray_WiFi("CN")
                NotInCmdMode = True

                ' Send AT+ command to exit command mode
                If Not ft.SendCmdGetResult(SerialNum_USB, cmdStr, 3, packread, errDesc, False) Then
                    Return False
                Else
                    errDesc = "Error exiting command mode" & vbNewLine & errDesc
                    bRFCommandMode = True
                End If
            End If
        End If
        Return bRFCommandMode
    End Function

    ''' <summary>
    ''' Network version of the same exchange. It uses the same result convention (True means
    ''' failure) and a separate shared Static flag. A failure to set the timeout is only noted in
    ''' errDesc and does not stop the attempt.
    ''' </summary>
    Function RFCommandMode_NET(ByVal State As Boolean, ByVal SerialNum_USB As String, ByRef errDesc As String) As Boolean

        ' Use AT command mode to command the edlNET link
        '***********************************************
        Static NotInCmdMode As Boolean = True
        Dim packread(270) As Byte
        Dim sendStrb() As Byte
        Dim bRFCommandMode As Boolean = True

        If State Then              ' Set WiFiConfig to AT mode
            '*************************** ENTER Command Mode ****************'

            ' byte sequence to send
            Dim cmdStr() As Byte = {CByte(Asc("+")), CByte(Asc("+")), CByte(Asc("+"))}
            sendStrb = cmdStr

            NotInCmdMode = False              ' Set command mode flag

            ' Set USB Timeout
            If ft.SetTimeOut(SerialNum_USB, dqUSB_IO.CommandModeTimeOut, dqUSB_IO.CommandModeTimeOut, errDesc) Then
                errDesc = "Failed to set USB timeout." & vbNewLine & errDesc
            End If

            Thread.Sleep(500)

            ' Send +++ to enter command mode
            If Not ft.SendCmdGetResult(SerialNum_USB, sendStrb, 20, packread, errDesc, False) Then
                ' Now that the RF module is in command mode, see respond with ?????

                ' Create a UTF8Encoding.
                Dim ByteConverter As UTF8Encoding = New UTF8Encoding()
                Dim RFResponse As String = ByteConverter.GetString(packread).Trim


                ' Either of these replies to "+++" counts as being in command mode.
                If InStr(RFResponse, "I/ONLINE") <> 0 Or InStr(RFResponse, "I/ERROR (056)") <> 0 Then
                    bRFCommandMode = False
                ElseIf RFResponse = "+++" Then
                    '************************** Prepare for AT Command Response *********************
                    Dim ATCmd() As Byte = {CByte(Asc("A")), CByte(Asc("T")), CByte(Asc("+")), CByte(Asc("I")), CByte(&HD), CByte(&HA)}
                    ' Second probe, sent when the first reply equals "+++": "AT+I" plus CR LF,
                    ' which must be answered with "I/OK".
                    sendStrb = ATCmd
                    Dim inpack(270) As Byte

                    ' Send the sendBuf byte array to the FTDI Device
                    ' and read the response (inpack) from the FTDI device. 
                    ' Note that .SendCmdGetResult also checks the
                    ' number of bytes sent and received match tje expect number

                    If ft.SendCmdGetResult(SerialNum_USB, sendStrb, 20, inpack, errDesc, True) Then
                        errDesc = "Error entering into command mode" & vbNewLine & errDesc

                        bRFCommandMode = True
                    Else
                        ' Now that the RF module is in command mode, see respond with Hex "49 2F 4F 4B 0D 0A" = +OK
                        ' Convert inpack byte array to string
                        Dim RFResponse1 As String = ByteConverter.GetString(inpack).Trim


                        If InStr(RFResponse1, "I/OK") <> 0 Then
                            bRFCommandMode = False
                        Else
                            errDesc = "Error entering into command mode, incorrect reply. Unit may not be connected to USB adapter" & vbNewLine & errDesc
                        End If
                    End If
                Else
                    errDesc = "Error entering into command mode, incorrect reply. Unit may not be connected to USB adapter" & vbNewLine & errDesc
                End If
            Else
                errDesc = "Error entering into command mode" & vbNewLine & errDesc
                bRFCommandMode = True
            End If
            Thread.Sleep(500)

            '*************** Change USB port TimeOut to 100 mSecs *************'
            ft.SetTimeOut(SerialNum_USB, dqUSB_IO.ReadTimeOut, dqUSB_IO.WriteTimeOut, errDesc)
            ' An extra 800 ms wait follows the switch to 100 ms timeouts, before control returns.
            Thread.Sleep(800)

        Else ' turn AT mode off 

            If Not NotInCmdMode Then

                ' Produces "AT+ISNMD" plus CR.
                Dim cmdStr() As Byte = CreateCmdBArray_EdlNET("SNMD")
                NotInCmdMode = True

                ' Send AT command to exit command mode
                If ft.SendCmdGetResult(SerialNum_USB, cmdStr, 3, packread, errDesc, False) Then
                    errDesc = "Error sending command to put edlNet in serial mode." & vbNewLine & errDesc
                Else
                    bRFCommandMode = False
                End If
            End If
        End If
        Return bRFCommandMode
    End Function

#Region "***Validation Functions***"
    ''' <summary>
    ''' Returns "AT" &amp; cmd &amp; CR as UTF-8 bytes. Example: "CN" gives 5 bytes. A cmd of
    ''' Nothing throws at cmd.Count.
    ''' </summary>
    Function CreateCmdBArray_WiFi(ByVal cmd As String) As Byte()
        ' Commands are of the type ATCMD_SNRdBm? 
        '
        ' sn = serial number
        ' cmd = command
        Dim sendBuf = New Byte(3 + cmd.Count) {} 'Byte array to be sent 
        Dim ByteIdx As Integer = 0

        ' Fiirst two chanrtr must be "AT"
        '********************************

        cmd = "AT" & cmd & vbCr

        ' We need UTF8Encoding to convert a string containig ASCII chars
        ' to a byte array of hex values
        Dim ByteConverter As UTF8Encoding = New UTF8Encoding()
        ' Convert string to byte array
        Return ByteConverter.GetBytes(cmd)

    End Function

    ''' <summary>
    ''' Returns "AT+I" &amp; cmd &amp; CR as UTF-8 bytes. Example: "SNMD" gives "AT+ISNMD" plus CR,
    ''' 9 bytes.
    ''' </summary>
    Function CreateCmdBArray_EdlNET(ByVal cmd As String) As Byte()
        ' Commands are of the type ATCMD_SNRdBm? 
        '
        ' sn = serial number
        ' cmd = command
        Dim sendBuf = New Byte(3 + cmd.Count) {} 'Byte array to be sent 
        Dim ByteIdx As Integer = 0

        ' first three CHAR must be "AT+" 
        '===============================

        cmd = "AT+I" & cmd & vbCr

        ' We need UTF8Encoding to convert a string containig ASCII chars
        ' to a byte array of hex values
        Dim ByteConverter As UTF8Encoding = New UTF8Encoding()
        ' Convert string to byte array
        Return ByteConverter.GetBytes(cmd)

    End Function

    ''' <summary>
    ''' Only the exact two-digit codes "00" to "03" are mapped. Anything else, including "0", "4" or
    ''' Nothing, gives "?".
    ''' </summary>
    Function SecurityType(ByVal Index As String) As String
        Select Case Index
            Case "00"
                Return "Open"
            Case "01"
                Return "WPA"
            Case "02"
                Return "WPA2"
            Case "03"
                Return "WEP"
            Case Else
                Return "?"
        End Select
    End Function




#End Region

End Module
