''' <summary>
''' Builds lists of host addresses to probe on a subnet, as Collections or arrays.
''' </summary>
Public Class GetSubnetList

    ''' <summary>
    ''' Returns a list of IP of a given subnet based on the maskID
    ''' </summary>
    ''' <param name="subnet">A string containing the subnet "xxx.xxx.xxx.xxx"</param>
    ''' <param name="mask">A string containg the subnet mask "xxx.xxx.xxx.xxx"</param>
    ''' <returns>A collection containing all the IP of the subnet</returns>
    Public Function GetIPListInCollection(ByVal subnet As String, ByVal mask As String) As Collection
        'step 1 figure out the mask (which bit is not set
        Dim ba(0 To 7) As Byte
        Dim n As Integer = 0
        Dim b As Integer
        Dim p As Long
        Dim it() As Integer  '2nd LSD to MSD
        Dim ta() As Long     '2nd LSD to MSD
        Dim rta As Long
        Dim ipn As Integer
        Dim ipp As Long
        Dim vip As Collection

        Dim tp() As String

        tp = Split(mask, ".")
        Try
            ba(0) = CByte(tp(3))
            ba(1) = CByte(tp(2))
            ba(2) = CByte(tp(1))
            ba(3) = CByte(tp(0))
            ba(4) = 0
            ba(5) = 0
            ba(6) = 0
            ba(7) = 0

            p = BitConverter.ToInt64(ba, 0)
            'number of bits that are not set
            For b = 0 To 31
                If (p And (2 ^ b)) = 0 Then 'if it is not set (we have a value of 0
                    'add 1 to the number of bits that are not set
                    n = n + 1
                    'increments the size of the it array by 1 to contain the address of the unset bit
                    Try
                        ' UBound on the still-unassigned array throws, so the first zero bit
                        ' starts the array with one slot.
                        ReDim Preserve it(UBound(it) + 1)
                    Catch ex As Exception
                        ReDim it(0)
                    End Try
                    'pass the value of the bit to be set to the array it
                    it(UBound(it)) = b
                End If
            Next

            'determine all the possibilities range list of the sub-subnets
            ReDim ta(0 To ((2 ^ n) - 1))
            'step 204
            'value of 0 to the number of bits of 0 
            For ipn = 0 To ((2 ^ n) - 1)
                rta = 0
                'step 205
                For b = 0 To n - 1
                    If ((ipn And (2 ^ b)) <> 0) Then
                        rta = rta Or (2 ^ it(b))
                    End If
                Next
                'rta takes "value assigned to the index
                ta(ipn) = rta
            Next
            'step 209
            tp = Split(subnet, ".")

            Try
                ba(0) = CByte(tp(3))
                ba(1) = CByte(tp(2))
                ba(2) = CByte(tp(1))
                ba(3) = CByte(tp(0))
                ba(4) = 0
                ba(5) = 0
                ba(6) = 0
                ba(7) = 0
                ipp = BitConverter.ToInt64(ba, 0)
                ipp = ipp And p
            Catch ex As Exception
                MsgBox("Error generating root net address")
                Exit Function
            End Try
            'Data listing implentation
            vip = New Collection
            '210
            For ipn = 0 To ((2 ^ n) - 1)
                ' Both the all-zero and all-one host values are listed, so a /24 yields 256
                ' entries, .0 to .255.
                rta = ipp Or ta(ipn)
                ' Integer division then And 255 extracts each octet, top byte first. tp still has
                ' four slots from the subnet split.
                tp(0) = CType(rta \ 16777216 And 255, String)
                tp(1) = CType(rta \ 65536 And 255, String)
                tp(2) = CType(rta \ 256 And 255, String)
                tp(3) = CType(rta \ 1 And 255, String)
                vip.Add(Join(tp, "."))
            Next

            Return vip
        Catch ex As Exception
            ' After the message the function ends without Return, so the caller gets Nothing.
            MsgBox("Error generating list of address to search.")
        End Try

    End Function
    ''' <summary>
    ''' Fast way to get an IP list based on a subnet ... assumes the subnet mask is 255.255.255.0
    ''' </summary>
    ''' <param name="subnet">String xxx.xxx.xxx.xxx two first numbers can be ommited</param>
    ''' <returns>a brand new collection containing all the 255 addresses</returns>
    Public Function GetIPListInCollection(ByVal subnet As String) As Collection
        Dim r As String()
        Dim i As Integer
        Dim vip As Collection
        r = Split(subnet, ".")
        'make sure the lower part of the address is set properly
        If UBound(r) <> 3 Then
            'Return Empty collection
            Exit Function
        End If
        'prefill the vip with a brand new collection
        vip = New Collection
        'assume the subnet mask is 255.255.255.00
        For i = 1 To 255
            'set the lower part of the address
            r(3) = CStr(i)
            vip.Add(Join(r, "."))
        Next
        'return the array containing all the IP adresses
        Return vip
    End Function

    ''' <summary>
    ''' Fast way to get an IP list based on a subnet ... assumes the subnet mask is 255.255.255.0
    ''' </summary>
    ''' <param name="subnet">String xxx.xxx.xxx.xxx two first numbers can be ommited</param>
    ''' <returns>a brand new array of 256 entry containing all the addresses</returns>
    Public Function GetIPListInArray(ByVal subnet As String) As String()
        Dim r As String()
        Dim i As Integer
        Dim vip() As String
        r = Split(subnet, ".")
        'make sure the lower part of the address is set properly
        If UBound(r) <> 3 Then
            'Return Empty collection
            Exit Function
        End If
        'prefill the vip with a brand new collection
        ReDim vip(255) 'This will generate an array of 256 entry from 0 to 255
        'assume the subnet mask is 255.255.255.00
        For i = 1 To 255
            'set the lower part of the address
            r(3) = CStr(i)
            vip(i) = Join(r, ".")
        Next
        'return the array containing all the IP adresses
        Return vip
    End Function

    ''' <summary>
    ''' Fast way to get an IP list based on a subnet ... assumes the subnet mask is 255.255.255.0
    ''' </summary>
    ''' <param name="subnet">String xxx.xxx.xxx.xxx two first numbers can be ommited</param>
    ''' <returns>a brand new array of 256 entry containing all the addresses</returns>
    Public Function GetIPAddressListInArray(ByVal subnet As String) As System.Net.IPAddress()
        Dim r As String()
        Dim i As Integer
        Dim ipl() As System.Net.IPAddress
        r = Split(subnet, ".")
        'make sure the lower part of the address is set properly
        If UBound(r) <> 3 Then
            'Return Empty collection
            Exit Function
        End If
        'prefill the vip with a brand new collection
        ReDim ipl(255) 'This will generate an array of 256 entry from 0 to 255
        'assume the subnet mask is 255.255.255.00
        For i = 1 To 255
            'set the lower part of the address
            r(3) = CStr(i)
            ' IPAddress.Parse throws on a malformed part and nothing here catches it. ipl(0) stays
            ' Nothing.
            ipl(i) = System.Net.IPAddress.Parse(Join(r, "."))
        Next
        'return the array containing all the IP adresses
        Return ipl
    End Function

    ''' <summary>
    ''' Fast way to get an IP list based on a subnet ... assumes the subnet mask is 255.255.255.0
    ''' </summary>
    ''' <param name="subnet">String xxx.xxx.xxx.xxx two first numbers can be ommited</param>
    ''' <returns>a brand new collection containing all the 255 addresses</returns>
    Public Function GetIPAddressListInCollection(ByVal subnet As String) As Collection
        Dim r As String()
        Dim i As Integer
        Dim ipl As Collection
        r = Split(subnet, ".")
        'make sure the lower part of the address is set properly
        If UBound(r) <> 3 Then
            'Return Empty collection
            Exit Function
        End If
        'prefill the vip with a brand new collection
        ipl = New Collection
        'assume the subnet mask is 255.255.255.00
        For i = 1 To 255
            'set the lower part of the address
            r(3) = CStr(i)
            ' Collection indexes start at 1, so item 1 is the .1 address.
            ipl.Add(System.Net.IPAddress.Parse(Join(r, ".")))
        Next
        'return the array containing all the IP adresses
        Return ipl
    End Function

End Class

''' <summary>
''' Resolves one address by reverse DNS and appends the name as a subitem of lvi. Any lookup failure
''' shows "- unknown -". tc is not touched here.
''' </summary>
Public Class GetHostName
    Public IP As String
    Public lvi As ListViewItem
    Public tc As ThreadCounter
    Public Sub Main()
        Dim ihe As System.Net.IPHostEntry
        Dim hostname As String
        Dim lvsi As ListViewItem.ListViewSubItem
        Try
            ihe = System.Net.Dns.GetHostEntry(IP)
            hostname = ihe.HostName
        Catch ex As Exception
            hostname = "- unknown -"
        End Try
        lvsi = New ListViewItem.ListViewSubItem
        lvsi.Text = hostname
        lvi.SubItems.Add(lvsi)
    End Sub

End Class
Public Class GetMac
    ''' <summary>
    ''' SrcIP 0 lets the system choose the interface. PhyAddrLen goes in as the buffer size and
    ''' comes back as the address length.
    ''' </summary>
    Private Declare Function SendARP Lib "iphlpapi.dll" (ByVal DestIP As Integer, ByVal SrcIP As Integer, ByRef pMacAddr As Int64, ByRef PhyAddrLen As Integer) As Integer
    Private Declare Function inet_addr Lib "wsock32.dll" (ByVal s As String) As Integer

    Public Function GetMacAddress(ByVal IP As String) As Byte()
        Dim pmac As Int64
        Dim dst As Integer = inet_addr(IP)
        Dim maclen As Integer = 6
        Dim d As Integer = 0
        Try
            ' A nonzero result gives Nothing, which formats as "". An exception gives six zero
            ' bytes, which format as "00:00:00:00:00:00" and are still stored.
            If SendARP(dst, d, pmac, maclen) = 0 Then
                If maclen <> 0 And Not IsNothing(pmac) Then
                    Dim it As IntegerTypes
                    it.Long0 = pmac
                    Return New Byte() {it.Byte0, it.Byte1, it.Byte2, it.Byte3, it.Byte4, it.Byte5}
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return New Byte(5) {}
        End Try
    End Function

    ''' <summary>
    ''' The array needs at least six bytes. Left drops the trailing colon.
    ''' </summary>
    Public Function GetMACStringHex(ByVal tab() As Byte) As String
        Dim index As Integer
        Dim res As String

        If IsNothing(tab) Then
            Return ""
        Else
            index = 0
            While index < 6
                res &= customformat(tab(index)) & ":"
                index += 1
            End While
            Return Left(res, Len(res) - 1)
        End If
    End Function

    Public Function customformat(ByVal c As Byte) As String
        Dim s As String
        ' "x" gives lowercase hex without padding, so 10 becomes "a" and is padded to "0a".
        s = Format(c, "x")
        Select Case Len(s)
            Case 0
                s = "00"
            Case 1
                s = "0" & s
        End Select
        Return s

    End Function

End Class
Public Class GetMACUI
    Public IP As String
    Public tc As ThreadCounter
    Public tcPointer As Integer = 0
    Public lc As ListCollection

    Public Event ThreadComplete()

    Public Sub main()
        ' The event fires when work begins, before the lookup. Completion is counted in tc.Tc.
        RaiseEvent ThreadComplete()
        'Step 1 Get the MAC address
        Try
            Dim gm As New GetMac
            Dim MacString As String
            MacString = gm.GetMACStringHex(gm.GetMacAddress(IP))
            'step 2 place the MAC in the collection
            If MacString <> "" Then
                ' Workers share lc. SortedList.Add throws on a duplicate IP, and the catch below
                ' still counts the thread.
                SyncLock lc
                    lc.LC.Add(IP, MacString)
                End SyncLock
            End If
            'step 3 increments thread worker counter
            SyncLock tc
                ' The counter goes up on both paths so every started worker is accounted for.
                tc.Tc += 1
            End SyncLock
        Catch ex As Exception
            SyncLock tc
                tc.Tc += 1
            End SyncLock
        End Try
    End Sub
End Class

Public Class ListCollection
    Public LC As New System.Collections.SortedList
End Class

''' <summary>
''' The Int64 that SendARP fills, overlaid by its bytes in memory order: Byte0 to Byte5 are the
''' MAC's six bytes.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)>
Public Structure IntegerTypes
    <Runtime.InteropServices.FieldOffset(0)> Public Long0 As Long
    <Runtime.InteropServices.FieldOffset(0)> Public Byte0 As Byte
    <Runtime.InteropServices.FieldOffset(1)> Public Byte1 As Byte
    <Runtime.InteropServices.FieldOffset(2)> Public Byte2 As Byte
    <Runtime.InteropServices.FieldOffset(3)> Public Byte3 As Byte
    <Runtime.InteropServices.FieldOffset(4)> Public Byte4 As Byte
    <Runtime.InteropServices.FieldOffset(5)> Public Byte5 As Byte
End Structure
