' Handles the advanced-settings buttons and the poll timer by sending device commands through
' WriteCommand. The command and argument strings come from StringTable, and the flags, limits and
' dialog settings come from EmbeddedBlobReader. Some read handlers set IsAwaitingReply before
' writing. Apply handlers check their text box first and send nothing when a check fails. On each
' tick the timer sends one request while IsTimestamped is False, then another through WriteAsync
' while IsAutoSaved is False, and once both are True it sets PollTimer.Enabled from a stored
' value.
Imports System.IO.Ports        'For Serial Port Communications
Imports Launcher

Namespace IfaceConfig
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Delegate Sub SetTextCallback(ByVal [text] As String)

    Private Sub HandleReadFilterDepthClick(sender As Object, e As EventArgs) Handles DisconnectButton.Click
        ' The flag is assigned before the write, so it already holds when the command goes out.
        IsAwaitingReply = EmbeddedBlobReader.ReadInt32(1832) <> 0
        WriteCommand(StringTable.GetString(3018), "")
    End Sub

    Private Sub HandleLoadDefaultsClick(sender As Object, e As EventArgs) Handles StopButton.Click
        WriteCommand(StringTable.GetString(3141), "")
    End Sub

    Private Sub HandleFootswitchDisableClick(sender As Object, e As EventArgs) Handles DetailsButton.Click
        WriteCommand(StringTable.GetString(3100), StringTable.GetString(3146))
    End Sub

    Private Sub HandleFootswitchEnableClick(sender As Object, e As EventArgs) Handles CopyButton.Click
        WriteCommand(StringTable.GetString(3100), StringTable.GetString(3155))
    End Sub

    Private Sub HandlePollRequest(sender As Object, e As EventArgs) Handles PollTimer.Tick
        ' Each tick sends at most one message, and the flags are tested in order, so the
        ' WriteAsync request is only sent once IsTimestamped is True.
        If Not IsTimestamped Then
            WriteCommand(StringTable.GetString(2830), "")
        ElseIf Not IsAutoSaved Then
            WriteAsync(_serialPort, StringTable.GetString(3164))
        Else
            PollTimer.Enabled = EmbeddedBlobReader.ReadInt32(1836) <> 0
        End If
    End Sub

    Private Sub HandleResetCalibrationClick(sender As Object, e As EventArgs) Handles EnableButton.Click
        ' The button set is cast from a stored integer, and the command below is written only when
        ' the user's choice equals a second stored value.
        Dim result As DialogResult = MessageBox.Show(StringTable.GetString(3193), StringTable.GetString(3314), CType(EmbeddedBlobReader.ReadInt32(1840), MessageBoxButtons))
        If result = EmbeddedBlobReader.ReadInt32(1844) Then
            WriteCommand(StringTable.GetString(3341), "")
        End If

    End Sub

    Private Sub HandleApplyMacAddressClick(sender As Object, e As EventArgs) Handles AboutButton.Click
        ' The length is measured after trimming, yet the text appended below is sent as typed,
        ' spaces included.
        If IdTextBox.Text.Trim.Length < EmbeddedBlobReader.ReadInt32(1848) Then
            MsgBox(StringTable.GetString(3346), EmbeddedBlobReader.ReadInt32(1852), MessageDefaults.Caption)
            IdTextBox.Focus()
            Exit Sub
        End If
        WriteCommand(StringTable.GetString(3100), String.Concat(StringTable.GetString(3441), IdTextBox.Text))
    End Sub

    Private Sub HandleReadInputChannelsClick(sender As Object, e As EventArgs) Handles RestoreButton.Click
        IsAwaitingReply = EmbeddedBlobReader.ReadInt32(1856) <> 0
        WriteCommand(StringTable.GetString(3100), StringTable.GetString(2830))
    End Sub

    Private Sub HandleApplyInputChannelsClick(sender As Object, e As EventArgs) Handles SelectButton.Click
        Dim OperatingMode As Integer
        ' Non-numeric text leaves without any message.
        If IsNumeric(NumberTextBox.Text) = False Then
            Exit Sub
        End If
        ' The implicit conversion rounds to even, so "2.5" becomes 2 and "3.5" becomes 4. Numbers
        ' outside the Integer range throw OverflowException and exit with no message.
        Try
            OperatingMode = NumberTextBox.Text
        Catch ex As OverflowException
            Exit Sub
        End Try
        ' Only an upper limit is checked, so any value at or below it, negative ones included,
        ' goes on to be sent.
        If OperatingMode > EmbeddedBlobReader.ReadInt32(1860) Then
            MsgBox(StringTable.GetString(3448), EmbeddedBlobReader.ReadInt32(1864), MessageDefaults.Caption)
            Exit Sub
        End If
        ' The value is formatted with a stored format string and appended to a stored prefix, and
        ' the result becomes the command's argument.
        WriteCommand(StringTable.GetString(3100), String.Concat(StringTable.GetString(3551), OperatingMode.ToString(StringTable.GetString(2859))))
    End Sub

    Private Sub HandleReadMacAddressClick(sender As Object, e As EventArgs) Handles DisableButton.Click
        IsAwaitingReply = EmbeddedBlobReader.ReadInt32(1868) <> 0
        WriteCommand(StringTable.GetString(3100), StringTable.GetString(2899))
    End Sub

End Class
End Namespace
