Imports Marathon_Configuration_Application

Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithVersionAndSettingsFiles()
        Dim form = TheProgram.Form
        Assert.EndsWith(" - " & GetType(frmMain).Assembly.GetName().Version.ToString(), form.Text)
        Dim files = IO.Directory.GetFiles(IO.Path.Combine(TheProgram.Folder, "MPConfig"), "*.xml").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f)
        Assert.Equal({"edlBS_Net_Setting.xml", "edlBS_Radio_Setting.xml", "edlBSNet_Default.xml", "edlBSRadio_Default.xml", "edlNet_Default.xml", "edlNet_Setting.xml", "edlWiFi_Default.xml", "edlWiFi_Setting.xml"}.OrderBy(Function(f) f), files)
        Assert.Equal({"Introduction", "Find", "USB", "Misc"}, form.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
    End Sub
End Class
