' Supplies a grid column whose cells show a hex signal value as a bar image. ProgressColumn fixes
' its cell template to ProgressCell, and the grid calls ProgressCell.GetFormattedValue when it
' formats a cell for display. That method parses the cell's hex text, draws an outlined bar with a
' dBm label onto a new bitmap of the cell's size, and returns that bitmap as the shown image.
Imports System.ComponentModel

Public Class ProgressColumn
    Inherits DataGridViewColumn
    Public Sub New()
        MyBase.New(New ProgressCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Nothing passes this check, because TypeOf on Nothing is False and And evaluates both
            ' sides; any other cell type is rejected.
            If value IsNot Nothing And Not TypeOf value Is ProgressCell Then
                Throw New InvalidCastException("Must be a ProgressCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class

Public Class ProgressCell
    Inherits DataGridViewImageCell

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        Try
            Dim progressVal As Double
            Dim cell As DataGridViewCell
            cell = DataGridView.Rows(rowIndex).Cells(ColumnIndex)
            Dim retImg As New Bitmap(cell.Size.Width, cell.Size.Height)
            Using g As Graphics = Graphics.FromImage(retImg)
                Dim v As Integer
                ' When RowIndex is below zero or the cell is empty, the blank bitmap is returned
                ' without a bar.
                If Me.RowIndex >= 0 AndAlso Convert.ToString(Me.Value) <> "" Then
                    ' The cell text is read as hexadecimal, so "50" gives v = 80 and the label
                    ' "-80dBm"; non-hex text throws and ends in the message box below.
                    v = CInt("&H" & Me.Value.ToString)
                    progressVal = 0
                    Dim rssiString As String
                    rssiString = CInt(0 - v) & "dBm"
                    ' The label keeps the unclamped value, while the bar uses v clamped to 34..97:
                    ' 80 gives (97-80)/63*100 ≈ 27 percent, 34 or less fills the bar, and 97 or
                    ' more leaves it empty.
                    If v > 97 Then v = 97
                    If v < 34 Then v = 34
                    progressVal = ((97 - v) / 63) * 100
                    Dim f As New Font("Verdana", 10, FontStyle.Regular)
                    Dim txtWidth As Integer
                    Dim txtHeight As Integer
                    txtWidth = CInt(g.MeasureString(rssiString, f).Width)
                    txtHeight = CInt(g.MeasureString(rssiString, f).Height)
                    g.DrawRectangle(Pens.Black, New Rectangle(2, 2, Me.Size.Width - 6, Me.Size.Height - 6))
                    ' The fill starts one pixel inside the outline, and its width scales the
                    ' outline width by the percentage.
                    g.FillRectangle(System.Drawing.Brushes.Blue, New Rectangle(3, 3, CInt(((Me.Size.Width - 6) * progressVal / 100)), Me.Size.Height - 7))
                    Dim format As New StringFormat
                    format.Alignment = StringAlignment.Center
                    Dim rect As New RectangleF(0, 0, retImg.Width, retImg.Height)
                    g.DrawString(rssiString, f, Brushes.Gray, rect, format)
                    f.Dispose()
                    format.Dispose()

                End If
            End Using
            Return retImg
        Catch ex As Exception
            ' After showing the message the function returns Nothing, so the cell gets no image.
            If IsNothing(ex.InnerException) Then
                MsgBox("Error in Function GetFormattedValue" & vbNewLine & ex.Message.ToString)
            Else
                MsgBox("Error in Function GetFormattedValue" & vbNewLine & ex.Message.ToString & vbNewLine & ex.InnerException.ToString)
            End If
        End Try
    End Function
End Class
