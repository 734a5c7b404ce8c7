''' <summary>
''' Declares the frmStatus form class with no members in this body.
''' </summary>
Public Class frmStatus


End Class
