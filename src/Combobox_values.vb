''' <summary>
''' One entry of a settings row's drop-down: the Text shown for the Value sent to the unit.
''' </summary>
Public Class Combobox_values
    Public ReadOnly Property Text As String
    Public ReadOnly Property Value As String
    Public ReadOnly Property Command As String

    Public Sub New(ByVal Text As String, ByVal Value As String, ByVal Command As String)
        Me.Text = Text
        Me.Value = Value
        Me.Command = Command
    End Sub
End Class
