Public Class mainui
    Public subnet As String
    Public listv As ListView
    Public sbar As StatusBar
    Public subnetMask As String
    Public OnlyMP As Boolean
    Public cmdFind As Button
    Dim tc As New ThreadCounter
    Dim mcol As New Collection
    Dim lc As New ListCollection
    Dim ThdCnt As Integer
    Private WithEvents ThreadDone As GetMACUI


    Public Sub ThreadCounter() Handles ThreadDone.ThreadComplete
        ThdCnt += 1
    End Sub



    Public Sub main()

        Dim tcMax As Integer
        Dim gsl As New GetSubnetList
        Dim bcol As Collection

        On Error GoTo L0
        bcol = gsl.GetIPListInCollection(subnet, subnetMask)
        If bcol Is Nothing Then GoTo L0

        Dim cnt As Integer = 0
        Control.CheckForIllegalCrossThreadCalls = False
        ' The controls are changed on the window's own thread; the scan stays on this one.
        listv.Invoke(New MethodInvoker(AddressOf SetUpList))

        For Each ip As String In bcol 'this loop calls the GetMACUI class

            Dim GMUI As New GetMACUI
            GMUI.IP = ip
            GMUI.tc = tc
            GMUI.lc = lc
            cnt = cnt + 1
            GMUI.tcPointer = cnt
            mcol.Add(GMUI) 'add instance to collectionto count when it is completed
            Dim MACThread As New Threading.Thread(AddressOf GMUI.main)
            MACThread.Start()
            ' Throttle: when more than 28 started workers have not yet been counted in tc.Tc,
            ' pause 15 ms. One worker still starts per address, so this only slows the start rate.
            ' tcMax keeps the largest backlog seen.
            If mcol.Count - tc.Tc > 28 Then  'if there are twenty eight child max running,then wait a bit and check again
                Threading.Thread.Sleep(15)

                If mcol.Count - tc.Tc > tcMax Then
                    tcMax = mcol.Count - tc.Tc
                End If

            End If

        Next
        ' Wait until every started worker is counted in the shared tc; mcol.Count is the number
        ' started.
        While tc.Tc < mcol.Count
            Threading.Thread.Sleep(100)
        End While
        Console.WriteLine("threadcount =" & ThdCnt)
        Console.WriteLine("maxCnt =" & tcMax)
        listv.Invoke(New MethodInvoker(AddressOf FillList))
L0:
        listv.Invoke(New MethodInvoker(AddressOf Terminate))
    End Sub

    Private Sub SetUpList()
        listv.Clear()
        sbar.Panels(0).Text = "Scanning..."

        'setup list with columns

        For Each title As String In New String() {"IP Address", "MAC Address"}
            Dim col As New ColumnHeader
            col.Text = title
            listv.Columns.Add(col)
        Next

        listv.Columns(0).Width = listv.Width / 2
        ' The header autosize width makes the last column fill the remaining width.
        listv.Columns(1).Width = BL.ListViewMsg.LVSCW_AUTOSIZE_USEHEADER

        sbar.Panels(0).Text = "Scanning for MAC..."
    End Sub

    Private Sub FillList()
        Dim lv As ListViewItem
        Dim lvsi As ListViewItem.ListViewSubItem

        'at this point we should have a sorted array (lc.LC) containing all subnet mac address's
        For i As Integer = 0 To lc.LC.Count - 1

            ' Keys are IP strings and values are MAC strings, read in the collection's index
            ' order.
            lv = New ListViewItem(CType(lc.LC.GetKey(i), String))
            ' With OnlyMP False, every address pair is listed.
            If IsMarathonProduct(CType(lc.LC.GetByIndex(i), String)) = True Or OnlyMP = False Then  'only show ethernet products
                lvsi = New ListViewItem.ListViewSubItem
                lvsi.Text = CType(lc.LC.GetByIndex(i), String)
                lv.SubItems.Add(lvsi)
                listv.Items.Add(lv)
            End If
        Next


        listv.Columns(0).Width = listv.Width / 2
        listv.Columns(1).Width = BL.ListViewMsg.LVSCW_AUTOSIZE_USEHEADER
    End Sub

    ' Reached after the list is filled, when no address list could be made and on any error
    ' trapped by On Error, so the button and cursor are restored in each case.
    Private Sub Terminate()
        sbar.Panels(0).Text = "Terminated"
        cmdFind.Enabled = True
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub


    Public Function IsMarathonProduct(ByVal MAC As String) As Boolean

        Dim tmp() As Byte
        Dim MyListnum As Integer = 0
        Dim InMyList As Boolean = False
        ReDim tmp(5)
        Dim sa() As String

        ' Expects six colon-separated hex bytes. Fewer parts or non-hex text throws, and the Catch
        ' returns False.
        sa = Split(MAC, ":")

        Try
            tmp(0) = Convert.ToByte(sa(0), 16)
            tmp(1) = Convert.ToByte(sa(1), 16)
            tmp(2) = Convert.ToByte(sa(2), 16)
            tmp(3) = Convert.ToByte(sa(3), 16)
            tmp(4) = Convert.ToByte(sa(4), 16)
            tmp(5) = Convert.ToByte(sa(5), 16)

            If tmp(0) = &H0 And tmp(1) = &H3 And tmp(2) = &H94 Then
                Return True
            End If

            'InMyList is True if product is a marathon product
            If tmp(0) = &H0 And tmp(1) = &H50 And tmp(2) = &HC2 And tmp(3) = &HAC And (tmp(4) And &HF0) = &H60 Then
                InMyList = True
            ElseIf tmp(0) = &H0 And tmp(1) = &H23 And tmp(2) = &HA7 Then

                InMyList = True
            ElseIf tmp(0) = &H0 And tmp(1) = &H40 And tmp(2) = &H9D Then
                InMyList = True
            End If
            Return InMyList

        Catch ex As Exception
            Return False
        End Try

    End Function
End Class

Public Class ThreadCounter
    Public Tc As Integer
End Class
