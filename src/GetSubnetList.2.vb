Option Strict On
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
