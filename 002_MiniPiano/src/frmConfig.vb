''' <summary>
''' Options > Select MIDI device: lists the output devices winMM finds (index 0 is the MIDI
''' mapper, device -1; index d + 1 is device d) and on OK keeps the one picked in
''' Global_MidiOutputObj.DeviceID. frmMain then reopens the output.
''' </summary>
Public Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListDevices As New ListBox
    Friend WithEvents BtnOK As New Button
    Private BtnCancel As New Button

    Public Sub New()
        Me.Text = "Select MIDI device"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False : Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 190)
        Dim wLabel As New Label With {.Text = "MIDI output device:", .Location = New Point(10, 10), .AutoSize = True}
        ListDevices.SetBounds(10, 30, 280, 115)
        BtnOK.Text = "OK" : BtnOK.SetBounds(130, 155, 75, 25)
        BtnCancel.Text = "Cancel" : BtnCancel.SetBounds(215, 155, 75, 25)
        BtnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = BtnOK : Me.CancelButton = BtnCancel
        Me.Controls.AddRange(New Control() {wLabel, ListDevices, BtnOK, BtnCancel})
    End Sub

    ''' <summary>
    ''' The default instance is shown again and again, so the list is refilled each time it shows.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then FillDevices()
    End Sub

    Friend Sub FillDevices()
        MidiGetDevices()
        ListDevices.Items.Clear()
        For d As Integer = 0 To MidiDeviceNum
            ListDevices.Items.Add(MidiDeviceName(d))
        Next
        Dim wIndex As Integer = Global_MidiOutputObj.DeviceID + 1
        If wIndex < ListDevices.Items.Count Then ListDevices.SelectedIndex = wIndex
    End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click, ListDevices.DoubleClick
        If ListDevices.SelectedIndex >= 0 Then Global_MidiOutputObj.DeviceID = ListDevices.SelectedIndex - 1
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
