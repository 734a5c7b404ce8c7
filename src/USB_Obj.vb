''' <summary>
''' Describes one USB device by description, serial, product ID and logger type, and turns it into
''' display text. ToString picks one of three formats, depending on the serial and on
''' SelectConvertString. isDefault_PID reports whether the PID is one of the two Default constants.
''' </summary>
Public Class USB_Obj
    Public Const WiFi_PID As Integer = &HE0AC
    Public Const edlNet_PID As Integer = &HE0AD
    Public Const BaseStation_PID As Integer = &HE0AA
    Public Const Default_PID01 As Integer = &H6001
    Public Const Default_PID As Integer = &H6015
    Public Const MicroDL_PID As Integer = &HE0A8
    Public Const Dialer_PID As Integer = &HE0A9
    Public Const DataCable_PID As Integer = &HE0AB

    Public Description As String
    Public SN As String
    Public PID As Integer
    Public LgrType As LgrTypes
    Public SelectConvertString As Boolean = False

    Public Sub New(ByVal NewDescription As String, ByVal NewSN As String, ByVal NewPID As Integer, ByVal NewLgrType As LgrTypes, Optional ByVal NewSelectConvertString As Boolean = False)
        SN = NewSN
        PID = NewPID
        Description = NewDescription
        LgrType = NewLgrType
        SelectConvertString = NewSelectConvertString
    End Sub

    Public Overrides Function ToString() As String
        ' A serial of exactly "0" shows the description alone, even when SelectConvertString is
        ' set.
        If SN = "0" Then
            Return Description
        End If
        If SelectConvertString Then
            If isDefault_PID() Then
                ' For example, PID &H6015 gives "Description - SN - 6015= Default PID".
                Return Description & " - " & SN.ToString() & " - " & Hex(PID) & "= Default PID"
            End If
            Return Description & " - " & SN.ToString() & " - " & Hex(PID) & "= Custom PID"
        End If
        Return Description & " - " & SN.ToString()
    End Function

    Public Function isDefault_PID() As Boolean
        ' Or evaluates both comparisons, so &H6001 and &H6015 each count as default.
        Return PID = Default_PID Or PID = Default_PID01
    End Function

    ''' <summary>
    ''' Numbered 0 to 5, with none = 5 for a device that has no logger type.
    ''' </summary>
    Public Enum LgrTypes As Integer
        WiFi = 0
        edlNet = 1
        BaseStation = 2
        MicroDL = 3
        DataCable = 4
        none = 5
    End Enum
End Class
