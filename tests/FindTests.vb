Imports Marathon_Configuration_Application

''' <summary>
''' The test hosts of testhosts.sh, made for the tests of tab Find and removed after them.
''' Discovery runs on their subnet alone, never on this machine's own network.
''' </summary>
Public Class TestHosts
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds this fixture once for the tests of FindTests; a non-zero exit of the script's
    ''' up step throws, which fails them all.
    ''' </summary>
    Public Sub New()
        Dim up = Process.Start("sh", IO.Path.Combine(TheProgram.Folder, "testhosts.sh") & " up")
        up.WaitForExit()
        If up.ExitCode <> 0 Then Throw New InvalidOperationException("the test hosts could not be made (root and iproute2 are needed)")
    End Sub

    ''' <summary>
    ''' Runs the down step once those tests are done; its exit code is not checked.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("sh", IO.Path.Combine(TheProgram.Folder, "testhosts.sh") & " down").WaitForExit()
    End Sub
End Class

''' <summary>
''' Tab Find: this computer's addresses, discovery of the hosts on a subnet, sorting the list and
''' opening a device's page.
''' </summary>
Public Class FindTests
    Implements IClassFixture(Of TestHosts)

    Private Shared ReadOnly Form As frmMain = TheProgram.Form

    ''' <summary>
    ''' Each list row as its first two columns, address and MAC, joined by a space.
    ''' </summary>
    Private Shared Function Rows() As String()
        Return Form.listv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
    End Function

    ''' <summary>
    ''' Runs discovery on the test hosts' subnet with the mask given and waits for its end, answering
    ''' the message boxes that the search opens.
    ''' </summary>
    Private Shared Sub Discover(ByVal onlyUnits As Boolean, Optional ByVal mask As String = "255.255.255.0")
        TheProgram.Run(Sub()
                           ' Leaving the Find tab and entering it again makes the selection change
                           ' fire, which setting the index it already has would not.
                           Form.TabControl1.SelectedIndex = 0
                           Form.TabControl1.SelectedIndex = 1
                           ' FindIndex gives -1, and so no selection, if the test hosts' address
                           ' is not in the list.
                           Form.cboAddress.SelectedIndex = Form.cboAddress.Items.Cast(Of Object)().ToList().FindIndex(Function(a) a.ToString() = "10.213.77.1")
                           Form.txtMask.Text = mask
                           Form.chkOnlyMP.Checked = onlyUnits
                           Form.discovermac.PerformClick()
                           ' The search goes on while this code holds the UI thread, so events are
                           ' pumped until the search button is enabled again or two minutes pass.
                           Dim deadline As Date = Now.AddSeconds(120)
                           Do Until Form.discovermac.Enabled OrElse Now > deadline
                               Application.DoEvents()
                               Threading.Thread.Sleep(50)
                           Loop
                       End Sub)
    End Sub

    ''' <summary>
    ''' A real mouse click at a point of the list, as a user gives it, and the time to take it.
    ''' </summary>
    Private Shared Sub ClickList(ByVal point As Func(Of Point))
        ' The point is converted on the UI thread; the second's pause lets the click's handlers
        ' run before the test looks.
        Dim spot As Point = CType(Form.Invoke(Function() Form.listv.PointToScreen(point())), Point)
        Process.Start("xdotool", String.Format("mousemove {0} {1} click 1", spot.X, spot.Y)).WaitForExit()
        Threading.Thread.Sleep(1000)
    End Sub

    Private Shared Sub ClickHeader(ByVal column As Integer)
        ' The header lies above the first item, so half that item's top is its middle; x is the
        ' earlier columns' widths plus 20, so a first column 100 pixels wide puts column 1's click
        ' at x 120.
        ClickList(Function() New Point(Form.listv.Columns.Cast(Of ColumnHeader)().Take(column).Sum(Function(c) c.Width) + 20, Form.listv.Items(0).Bounds.Top \ 2))
    End Sub

    <Fact>
    Public Sub ListsEachAddressOfThisComputerOnceWithItsMaskAndMac()
        TheProgram.Run(Sub()
                           Form.TabControl1.SelectedIndex = 0
                           Form.TabControl1.SelectedIndex = 1
                           ' Entering the tab twice must not list any of this computer's addresses
                           ' twice.
                           Form.TabControl1.SelectedIndex = 0
                           Form.TabControl1.SelectedIndex = 1
                           Form.cboAddress.SelectedIndex = Form.cboAddress.Items.Cast(Of Object)().ToList().FindIndex(Function(a) a.ToString() = "10.213.77.1")
                       End Sub)
        Assert.Empty(TheProgram.Messages)
        Dim addresses = Form.cboAddress.Items.Cast(Of Object)().Select(Function(a) a.ToString()).ToList()
        Assert.Equal(addresses.Distinct(), addresses)
        Assert.Equal("10.213.77.1", Form.cboAddress.Text)
        Assert.Equal("255.255.255.0", Form.txtMask.Text)
        Assert.Equal("0a:00:00:00:00:01", Form.lblMAC.Text)
        Assert.False(Form.lblNoNetwork.Visible)
    End Sub

    <Fact>
    Public Sub DiscoversTheHostsThatAnswerAndSortsThem()
        Discover(False)
        Assert.Equal({"10.213.77.1 0a:00:00:00:00:01", "10.213.77.2 00:50:c2:ac:61:01", "10.213.77.3 02:00:00:00:00:03"}, Rows())
        Assert.Equal("Terminated", Form.SBar.Panels(0).Text)

        ' The first click on the address header sorts ascending, the second descending.
        ClickHeader(0)
        Assert.Equal({"10.213.77.1", "10.213.77.2", "10.213.77.3"}, Rows().Select(Function(r) r.Split(" "c)(0)))
        ClickHeader(0)
        Assert.Equal({"10.213.77.3", "10.213.77.2", "10.213.77.1"}, Rows().Select(Function(r) r.Split(" "c)(0)))
        ' Column 1 sorts on the MAC text, compared as strings, ascending.
        ClickHeader(1)
        Assert.Equal({"10.213.77.2", "10.213.77.3", "10.213.77.1"}, Rows().Select(Function(r) r.Split(" "c)(0)))

        ' A new search keeps the sort on the MAC column.
        Discover(False)
        Assert.Equal({"10.213.77.2 00:50:c2:ac:61:01", "10.213.77.3 02:00:00:00:00:03", "10.213.77.1 0a:00:00:00:00:01"}, Rows())

        ' A mask of three octets cannot be expanded: one message is shown and the search ends with
        ' its button enabled again.
        Discover(False, "255.255.255")
        Assert.Equal({"Error generating list of address to search."}, TheProgram.Messages)
        Assert.True(Form.discovermac.Enabled)
        Assert.Equal("Terminated", Form.SBar.Panels(0).Text)
    End Sub

    <Fact>
    Public Sub OnlyUnitsOfTheProductRangesAreListedWhenAsked()
        Discover(True)
        ' Only the host whose MAC falls in the product ranges is kept.
        Assert.Equal({"10.213.77.2 00:50:c2:ac:61:01"}, Rows())
    End Sub

    <Fact>
    Public Sub AClickOnARowSelectsItAndAsksForItsPageWhichNoBrowserServesHere()
        Discover(True)
        Assert.Equal("Terminated", Form.SBar.Panels(0).Text)
        ' Emptied so that the one failure counted is the click's.
        TheProgram.Failures.Clear()
        ClickList(Function() Form.listv.Items(0).Bounds.Location + New Size(10, 5))
        Assert.Equal({0}, Form.listv.SelectedIndices.Cast(Of Integer)())
        ' The click selects the row and then asks to open its page; with no browser Process.Start
        ' throws a Win32Exception from listv_Click.
        Dim noBrowser = Assert.IsType(Of ComponentModel.Win32Exception)(Assert.Single(TheProgram.Failures))
        Assert.Contains("Process.Start", noBrowser.StackTrace)
        Assert.Contains("listv_Click", noBrowser.StackTrace)
        ' The exception left Mono's item area of the list holding the mouse; it lets go, so that
        ' later clicks reach their controls.
        TheProgram.Run(Sub() CType(GetType(ListView).GetField("item_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form.listv), Control).Capture = False)
    End Sub

    <Fact>
    Public Sub SubnetsProductRangesAndMacText()
        Assert.Equal({"10.1.2.0", "10.1.2.1", "10.1.2.2", "10.1.2.3"}, New GetSubnetList().GetIPListInCollection("10.1.2.3", "255.255.255.252").Cast(Of String)())
        Assert.Equal(256, New GetSubnetList().GetIPListInCollection("10.1.2.3", "255.255.255.0").Count)
        Dim ui As New mainui
        Assert.True(ui.IsMarathonProduct("00:03:94:12:34:56"))
        ' The edge of a range: this MAC passes and the next value of the fifth byte does not; text
        ' that is not a MAC gives False.
        Assert.True(ui.IsMarathonProduct("00:50:c2:ac:6f:00"))
        Assert.False(ui.IsMarathonProduct("00:50:c2:ac:70:00"))
        Assert.True(ui.IsMarathonProduct("00:23:a7:00:00:01"))
        Assert.True(ui.IsMarathonProduct("00:40:9d:00:00:01"))
        Assert.False(ui.IsMarathonProduct("02:00:00:00:00:03"))
        Assert.False(ui.IsMarathonProduct("not a MAC"))
        ' The bytes as two-digit lowercase hex joined by colons; Nothing gives an empty string.
        Assert.Equal("00:50:c2:ac:61:01", New GetMac().GetMACStringHex({&H0, &H50, &HC2, &HAC, &H61, &H1}))
        Assert.Equal("", New GetMac().GetMACStringHex(Nothing))
    End Sub
End Class
