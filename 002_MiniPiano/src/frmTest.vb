''' <summary>
''' Test form holding a drum pattern editor. MainModule keeps a reference to it; nothing opens it.
''' </summary>
Public Class frmTest
    Inherits System.Windows.Forms.Form

    Friend DPatternEditorControl1 As New DPatternEditorControl

    Public Sub New()
        Controls.Add(DPatternEditorControl1)
    End Sub
End Class
