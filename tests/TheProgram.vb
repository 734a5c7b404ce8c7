Imports System.Threading
Imports Marathon_Configuration_Application

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program, started once for the whole run the way it starts itself (My.Application, whose
''' main form is frmMain), on a thread of its own. Steps run on that thread; the message boxes,
''' input boxes and dialogs that a step opens are answered while it runs.
''' </summary>
Public Class TheProgram
    Public Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Messages As New List(Of String)
    Public Shared InputText As String = ""
    ''' <summary>
    ''' The exceptions that a step left to the program's message loop, where the user's own clicks
    ''' land; Mono would end the program on them.
    ''' </summary>
    Public Shared ReadOnly Failures As New List(Of Exception)
    Private Shared started As frmMain

    ''' <summary>
    ''' The main window, once the program has started and frmMain_Load has titled it.
    ''' </summary>
    Public Shared ReadOnly Property Form As frmMain
        Get
            If started Is Nothing Then Start()
            Return started
        End Get
    End Property

    Private Shared Sub Start()
        Environment.SetEnvironmentVariable("FTDI_DEVICES", IO.Path.Combine(Folder, "devices.xml"))
        If IO.Directory.Exists(IO.Path.Combine(Folder, "MPConfig")) Then IO.Directory.Delete(IO.Path.Combine(Folder, "MPConfig"), True)
        Dim ui As New Thread(Sub()
                                 AddHandler Application.ThreadException, Sub(sender, e) Failures.Add(e.Exception)
                                 Global.Marathon_Configuration_Application.My.MyApplication.Main(New String() {})
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Dim deadline As Date = Now.AddSeconds(60)
        Dim main As frmMain = Nothing
        Do Until main IsNot Nothing AndAlso main.IsHandleCreated AndAlso CStr(main.Invoke(Function() main.Text)).Contains(" - ")
            If Now > deadline Then Throw New TimeoutException("the main window did not open")
            Thread.Sleep(100)
            main = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
        Loop
        started = main
    End Sub

    ''' <summary>
    ''' Runs action on the program's thread. Each message box is recorded in Messages and answered
    ''' Yes or OK, an input box gets InputText, and any other dialog goes to onDialog.
    ''' </summary>
    Public Shared Sub Run(ByVal action As Action, Optional ByVal onDialog As Action(Of Form) = Nothing)
        Dim main As frmMain = Form
        Dim failure As Exception = Nothing
        Messages.Clear()
        main.Invoke(Sub()
                        Dim answering As New Windows.Forms.Timer With {.Interval = 200}
                        AddHandler answering.Tick, Sub() Answer(main, onDialog)
                        answering.Start()
                        Try
                            action()
                        Catch ex As Exception
                            failure = ex
                        Finally
                            answering.Dispose()
                        End Try
                    End Sub)
        If failure IsNot Nothing Then Throw New Exception("the step failed", failure)
    End Sub

    ''' <summary>
    ''' A click on a control without PerformClick, as the mouse gives it.
    ''' </summary>
    Public Shared Sub Click(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared Sub Answer(ByVal main As frmMain, ByVal onDialog As Action(Of Form))
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f Is main OrElse Not f.Visible Then Continue For
            Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(f)))
                Dim buttons = f.GetType().GetField("msgbox_buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                f.DialogResult = If(buttons.ToString().StartsWith("YesNo"), DialogResult.Yes, DialogResult.OK)
            ElseIf f.GetType() Is GetType(Form) AndAlso f.Controls.OfType(Of TextBox)().Any() Then
                f.Controls.OfType(Of TextBox)().First().Text = InputText
                f.DialogResult = DialogResult.OK
            ElseIf onDialog IsNot Nothing Then
                onDialog(f)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Attaches the units of a device file of the FTD2XX_NET stand-in.
    ''' </summary>
    Public Shared Sub Attach(ByVal devices As XElement)
        devices.Save(IO.Path.Combine(Folder, "devices.xml"))
    End Sub

    Public Shared Function Unit(ByVal serialNumber As String) As XElement
        Return XElement.Load(IO.Path.Combine(Folder, "devices.xml")).Elements("Device").First(Function(d) d.@SerialNumber = serialNumber)
    End Function

    ''' <summary>
    ''' Changes a parameter of an attached unit behind the program's back, as another tool would.
    ''' </summary>
    Public Shared Sub ChangeParam(ByVal serialNumber As String, ByVal name As String, ByVal value As String)
        Dim devices = Unit(serialNumber).Parent
        devices.Elements("Device").First(Function(d) d.@SerialNumber = serialNumber).Elements("Param").Single(Function(p) p.@Name = name).@Value = value
        Attach(devices)
    End Sub

    Public Shared Function Param(ByVal serialNumber As String, ByVal name As String, Optional ByVal path As String = Nothing) As String
        Return Unit(serialNumber).Elements("Param").Where(Function(p) p.@Name = name AndAlso p.@Path = path).Select(Function(p) p.@Value).FirstOrDefault()
    End Function

    Public Shared ReadOnly SettingColumns As String() = {"Description", "Value", "Command", "ComboBox", "Hex", "ReadOnly", "Hide", "IgnoreErr", "WrtOnChange", "ToolTip"}
    Public Shared ReadOnly DefaultColumns As String() = {"Description", "Default", "Command", "HW_Version"}

    ''' <summary>
    ''' Writes a settings or defaults file as the Settings and Defaults tabs save it; each row gives
    ''' its fields in the order of columns, separated by "~".
    ''' </summary>
    Public Shared Sub WriteTable(ByVal path As String, ByVal columns As String(), ByVal ParamArray rows As String())
        Dim table As New DataTable("Row")
        For Each column As String In columns
            table.Columns.Add(column)
        Next
        For Each row As String In rows
            Dim fields As String() = row.Split("~"c)
            table.Rows.Add(columns.Select(Function(c, i) If(i < fields.Length, fields(i), "")).ToArray())
        Next
        table.WriteXml(path)
    End Sub
End Class
