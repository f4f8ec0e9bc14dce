''' <summary>
''' Tells the steps of the main window.
''' </summary>
Public Class frmHelp

End Class
