''' <summary>
''' Shows a modal countdown that the user cannot close until WaitTime seconds pass or a button is
''' clicked. STime is taken when the form object is created, and Timer1 rewrites the close button's
''' caption each tick. Once the elapsed time exceeds WaitTime, the tick enables the button and sets
''' AllowClose, which FormClosing checks before letting user closes through. Callers set WaitTime
''' and label text before calling ShowDialog with an owner, because Load uses Owner to centre the
''' dialog.
''' </summary>
Public Class frmSharewareDialog
    Public WaitTime As Integer = 10
    ''' <summary>
    ''' Holds seconds since midnight, captured at construction, so any delay before ShowDialog
    ''' counts toward the wait.
    ''' </summary>
    Private STime As Single = DateAndTime.Timer
    Private AllowClose As Boolean = False

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' AllowClose must be set before Close, or FormClosing would cancel it.
        AllowClose = True
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBuy.Click

        Try
            Dim p As System.Diagnostics.Process
            p = Process.Start("http://www.vendor.example/registerLittlePiano")
        Catch ex As Exception

        End Try
        ' The dialog closes with OK whether or not the browser started.
        AllowClose = True
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmSharewareDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If AllowClose = False Then
            ' Only user closes, such as the close box or Alt+F4, are cancelled; closes for any
            ' other reason go ahead.
            If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        End If
    End Sub

    Private Sub frmSharewareDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = "Little Piano"
        Label1.Text = Util_ReplaceWildcards(Label1.Text)
        Label2.Text = Util_ReplaceWildcards(Label2.Text)

        If Not Me.Owner.WindowState = FormWindowState.Minimized Then
            ' This centres the dialog over its owner: an owner 600 high at top 100 with a 200-high
            ' dialog gives 300 - 100 + 100 = 300.
            Me.Top = ((Me.Owner.Height / 2) - (Me.Height / 2)) + Me.Owner.Top
            Me.Left = ((Me.Owner.Width / 2) - (Me.Width / 2)) + Me.Owner.Left
        End If

        Timer1.Enabled = True
        ' An immediate tick sets the countdown caption now instead of after the first interval.
        Timer1_Tick(Nothing, Nothing)
    End Sub

    Private Function Util_ReplaceWildcards(ByVal s As String) As String
        Dim Tmp As String = s

        ' Text comparison makes the match case-insensitive, so "[DAYS]" is replaced with "30" too.
        Tmp = Replace(Tmp, "[days]", CInt(30), , , CompareMethod.Text)
        Tmp = Replace(Tmp, "[SoftwareTitle]", "Little Piano", , , CompareMethod.Text)

        Return Tmp
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim ElapsedTime As Single = DateAndTime.Timer - STime

        If ElapsedTime > WaitTime Then
            Timer1.Enabled = False
            ButtonClose.Text = "Close"
            ButtonClose.Enabled = True

            AllowClose = True
        Else
            ' With WaitTime 10 and 2.3 seconds elapsed, Int(11 - 2.3) = 8, so the caption reads
            ' "(8) Close".
            ButtonClose.Text = "(" & Int((WaitTime + 1) - ElapsedTime) & ") Close"
        End If

    End Sub

End Class
