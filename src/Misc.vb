' Shares one dqUSB_IO instance, used by the RF command routines as ft, plus selection label text
' and a grid column lookup.
Imports dqUSB.dqUSBFunctions

Module Misc
    Public ft As New dqUSB_IO 'instance of class with USB interface functions

    ' Temp Text
    Public Const txtMkSel As String = "Please Make Selection"
    Public Const txtWiFi As String = "WiFi"
    Public Const txtNet As String = "edlNet"
    Public Const txtBS As String = "Base Station"

    ''' <summary>
    ''' Matches header text exactly; no match or an exception yields 0, the first column's index.
    ''' </summary>
    Public Function GetColNumByName(ByVal name As String, ByRef dgv As DataGridView) As Integer
        Try
            Dim colNum As Integer
            For Each col As DataGridViewColumn In dgv.Columns
                If col.HeaderText = name Then
                    colNum = col.Index
                    Exit For
                End If
            Next
            Return colNum
        Catch ex As Exception
        End Try
    End Function
End Module
