' Creates blank XML table files and lays out the DataGridView columns that show default and
' setting tables. CreateEmptyTable writes a file holding one row element of empty column elements.
' The two format routines clear a grid, switch off automatic column generation, and add fixed text
' columns bound by DataPropertyName to fields named Description, Default, Command, HW_Version,
' Value and the OEM flags, so any data source assigned afterwards must expose fields with those
' names. The file name fields name the default and setting files for each link type.
Imports System.Xml
Module WiFi_XML

    ''' <summary>
    ''' Each folder and file name starts with a backslash and carries no root, so a full path is
    ''' made by appending it after a base directory.
    ''' </summary>
    Friend SubDir As String = "\MPConfig"
    Friend edlWiFiDefault_filePath As String = "\edlWiFi_Default.xml"
    Friend edlNetDefault_filePath As String = "\edlNet_Default.xml"
    Friend edlBSNetDefault_filePath As String = "\edlBSNet_Default.xml"
    Friend edlBSRadioDefault_filePath As String = "\edlBSRadio_Default.xml"
    Friend edlWiFiSet_filePath As String = "\edlWiFi_Setting.xml"
    Friend edlNetSet_filePath As String = "\edlNet_Setting.xml"
    Friend edlBSNetSet_filePath As String = "\edlBS_Net_Setting.xml"
    Friend edlBSRadioSet_filePath As String = "\edlBS_Radio_Setting.xml"

    ''' <summary>
    ''' Writes Table &gt; TableName &gt; one empty element per ColumnNames entry, in the given
    ''' order; for example ("Setting", path, "Description", "Value") gives a single Setting row with
    ''' empty Description and Value children. Returns False after a message box if writing fails.
    ''' </summary>
    Public Function CreateEmptyTable(ByVal TableName As String, ByVal PathNFileName As String, ByVal ParamArray ColumnNames() As String) As Boolean
        ' The writer creates or overwrites the file here, outside the Try, so a bad path raises an
        ' exception to the caller instead of returning False.
        Dim x As XmlTextWriter = New XmlTextWriter(PathNFileName, System.Text.Encoding.UTF8)
        Try
            ' Write down the XML declaration
            '-------------------------------
            x.WriteStartDocument(True)

            ' Indent child elements
            '----------------------

            x.Formatting = Formatting.Indented
            ' Indentation counts characters of the default space IndentChar, so each nesting level
            ' is indented by two spaces.
            x.Indentation = 2

            ' Write down a Row as a parent node
            '----------------------------------
            x.WriteStartElement("Table")
            x.WriteStartElement(TableName)


            For Each tmpName As String In ColumnNames
                x.WriteStartElement(tmpName)
                x.WriteString(String.Empty)
                x.WriteEndElement()
            Next
            ' End TableName node
            x.WriteEndElement()

            ' Here we are closing the parent i.e. Table node
            '---------------------------------------------
            x.WriteEndElement()

            ' Ends the document.
            '-------------------
            x.WriteEndDocument()
            ' close the Xmltextwriter stream
            '-------------------------------
            x.Close()
        Catch ex As Exception
            ' Close releases the file even after a partial write, and whatever was written up to
            ' the failure stays in the file.
            MsgBox("Cannot create new table.")
            x.Close()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the grid with four editable columns in the order Description, Default, Command,
    ''' HW_Version, with widths 200, 100, 100 and 60. The HW_Version header reads "Hardware
    ''' Version", so GetColNumByName must be given that text, not the column name.
    ''' </summary>
    Public Function FormatDgvDefault(ByRef ObjDgv As DataGridView) As Boolean
        Dim colHw_Version As New DataGridViewTextBoxColumn
        Dim colDefault As New DataGridViewTextBoxColumn
        Dim colDecription As New DataGridViewTextBoxColumn
        Dim colCmd As New DataGridViewTextBoxColumn

        colDecription.Name = "Description"
        colDecription.HeaderText = "Description"
        colDecription.Width = 200
        colDecription.DataPropertyName = "Description"
        colDecription.Visible = True
        colDecription.ReadOnly = False

        colDefault.Name = "Default"
        colDefault.HeaderText = "Default"
        colDefault.Width = 100
        colDefault.DataPropertyName = "Default"
        colDefault.Visible = True
        colDefault.ReadOnly = False

        colCmd.Name = "Command"
        colCmd.HeaderText = "Command"
        colCmd.Width = 100
        colCmd.DataPropertyName = "Command"
        colCmd.Visible = True
        colCmd.ReadOnly = False

        colHw_Version.Name = "HW_Version"
        colHw_Version.HeaderText = "Hardware Version"
        colHw_Version.Width = 60
        colHw_Version.DataPropertyName = "HW_Version"
        colHw_Version.Visible = True
        colHw_Version.ReadOnly = False

        Try
            'Remove unwanted columns
            ObjDgv.Columns.Clear()
            ' The grid must not add the data source's columns again beside these.
            ObjDgv.AutoGenerateColumns = False


            ' AddRange gives these columns indexes 0 to 3 in the listed order.
            ObjDgv.Columns.AddRange(colDecription, colDefault, colCmd, colHw_Version)
            ' Under Mono a current cell left from the replaced columns breaks the next DataSource.
            ObjDgv.CurrentCell = Nothing

            ' These commands allow user input value of a hidden ID field to be viewed.
            ObjDgv.AllowUserToAddRows = True

        Catch ex As Exception
            MsgBox("Cannot format datagridview.")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds the settings grid in one of two layouts. The normal view shows only Description (310)
    ''' and Value (200). OEMView narrows those to 180 and 40 and adds Command plus the seven flag
    ''' and tooltip columns, ten in all with a total width of 825.
    ''' </summary>
    Public Function FormatDgvSetting(ByRef ObjDgv As DataGridView, Optional ByVal OEMView As Boolean = False) As Boolean
        Dim colValue As New DataGridViewTextBoxColumn
        Dim colDecription As New DataGridViewTextBoxColumn
        Dim colCmd As New DataGridViewTextBoxColumn

        Dim colDropDown As New DataGridViewTextBoxColumn
        Dim colHex As New DataGridViewTextBoxColumn
        Dim colRdOnly As New DataGridViewTextBoxColumn
        Dim colHide As New DataGridViewTextBoxColumn
        Dim colIngErr As New DataGridViewTextBoxColumn
        Dim colWrtOnChange As New DataGridViewTextBoxColumn
        Dim colToolTip As New DataGridViewTextBoxColumn


        colDecription.Name = "Description"
        colDecription.HeaderText = "Description"
        colDecription.Width = 310
        colDecription.DataPropertyName = "Description"
        colDecription.Visible = True
        colDecription.ReadOnly = False

        colValue.Name = "Value"
        colValue.HeaderText = "Value"
        colValue.Width = 200
        colValue.DataPropertyName = "Value"
        colValue.Visible = True
        colValue.ReadOnly = False

        colCmd.Name = "Command"
        colCmd.HeaderText = "Command"
        colCmd.Width = 60
        colCmd.DataPropertyName = "Command"
        colCmd.Visible = True
        colCmd.ReadOnly = False

        'Remove unwanted columns
        ObjDgv.Columns.Clear()
        ' The grid must not add the data source's columns again beside these.
        ObjDgv.AutoGenerateColumns = False
        If OEMView Then
            colDecription.Width = 180
            colValue.Width = 40
            colDropDown.Name = "ComboBox"
            colDropDown.HeaderText = "ComboBox"
            colDropDown.Width = 135
            colDropDown.DataPropertyName = "ComboBox"
            colDropDown.Visible = True
            colDropDown.ReadOnly = False

            colHex.Name = "Hex"
            colHex.HeaderText = "Hex"
            colHex.Width = 30
            colHex.DataPropertyName = "Hex"
            colHex.Visible = True
            colHex.ReadOnly = False

            colRdOnly.Name = "ReadOnly"
            colRdOnly.HeaderText = "ReadOnly"
            colRdOnly.Width = 60
            colRdOnly.DataPropertyName = "ReadOnly"
            colRdOnly.Visible = True
            colRdOnly.ReadOnly = False

            colHide.Name = "Hide"
            colHide.HeaderText = "Hide"
            colHide.Width = 40
            colHide.DataPropertyName = "Hide"
            colHide.Visible = True
            colHide.ReadOnly = False

            colIngErr.Name = "IgnoreErr"
            colIngErr.HeaderText = "IgnoreErr"
            colIngErr.Width = 60
            colIngErr.DataPropertyName = "IgnoreErr"
            colIngErr.Visible = True
            colIngErr.ReadOnly = False

            colWrtOnChange.Name = "WrtOnChange"
            colWrtOnChange.HeaderText = "WrtOnChange"
            colWrtOnChange.Width = 80
            colWrtOnChange.DataPropertyName = "WrtOnChange"
            colWrtOnChange.Visible = True
            colWrtOnChange.ReadOnly = False

            colToolTip.Name = "ToolTip"
            colToolTip.HeaderText = "ToolTip"
            colToolTip.Width = 140
            colToolTip.DataPropertyName = "ToolTip"
            colToolTip.Visible = True
            colToolTip.ReadOnly = False


            ' The listed order sets indexes 0 to 9, from Description to ToolTip.
            ObjDgv.Columns.AddRange(colDecription, colValue, colCmd, _
                                  colDropDown, colHex, colRdOnly, colHide, colIngErr, colWrtOnChange, colToolTip)
        Else
            ' In the normal view the Command column is never added, so GetColNumByName("Command")
            ' finds no match there and returns 0, the Description index.
            colCmd.Visible = False
            ObjDgv.Columns.AddRange(colDecription, colValue)
        End If
        ' Under Mono a current cell left from the replaced columns breaks the next DataSource.
        ObjDgv.CurrentCell = Nothing

        ' Columns.Clear and AddRange above sit outside the Try, so their exceptions reach the
        ' caller; only the row setting is caught here.
        Try
            ' These commands allow user input value of a hidden ID field to be viewed.
            ObjDgv.AllowUserToAddRows = True

        Catch ex As Exception
            MsgBox("Cannot format datagridview.")
            Return False
        End Try
        Return True
    End Function


End Module
