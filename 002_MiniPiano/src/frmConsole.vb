''' <summary>
''' Console form that MainModule declares; nothing opens it.
''' </summary>
Public Class frmConsole
    Inherits System.Windows.Forms.Form
End Class
