''' <summary>
''' Small window that tells the user what work is running; ShowStatus fills and shows it.
''' </summary>
Public Class frmStatus
End Class
