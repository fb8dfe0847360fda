Public Class ButtonEffect


  Inherits System.Windows.Forms.Button
  Private OriginalBackColor As System.Drawing.Color
  Private OriginalForeColor As System.Drawing.Color

  Private MouseHover As Boolean


  Private Sub ButtonEffect_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
    If Enabled Then
      BackColor = OriginalBackColor
      ForeColor = OriginalForeColor
    Else
      ' Remember the enabled colors here so re-enabling restores them after the gray disabled
      ' look. While hovering, the back color saved on enter is the enabled one.
      If MouseHover Then MouseHover = False Else OriginalBackColor = BackColor
      OriginalForeColor = ForeColor
      BackColor = Color.LightGray
      ForeColor = Color.DarkGray
    End If
  End Sub

  Private Sub ButtonEffect_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
    ' Saved on every enter so leaving restores whatever color the button had just before
    ' hovering.
    OriginalBackColor = BackColor
    BackColor = Color.Gray
    MouseHover = True
  End Sub

  Private Sub ButtonEffect_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
    ' Only restore after a matching enter.
    If MouseHover Then
      BackColor = OriginalBackColor
      MouseHover = False
    End If
  End Sub

End Class
