' Lets the user open or close a serial link and send device commands as text. OnConnectClick
' configures and opens _serialPort, starts the ReadSerialLoop reader thread and sends a first
' query. After that, each button handler builds a command string through WriteCommand, which hands
' it to WriteAsync. WriteAsync writes it on a short-lived background thread. Texts, port settings
' and flags all come from StringTable and EmbeddedBlobReader entries, and CurrentMode, IsConnected
' and IsAwaitingReply are shared with code outside these handlers.
Imports System.IO.Ports
Imports System.Threading
Imports Launcher

Namespace IfaceConfig
Partial Public Class FrmMain
  Inherits System.Windows.Forms.Form

#Region "Port Events"
  Private Sub OnConnectClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
    ' The button caption selects the branch. Entry 2280 means the connect branch runs, a
    ' successful connect sets the caption to entry 2835, and disconnecting restores 2280.
    If ApplyButton.Text = StringTable.GetString(2280) Then

      If InterfaceComboBox.Text = "" Then Return
      If InterfaceComboBox.Text = StringTable.GetString(2464) Then
        MsgBox(StringTable.GetString(2562), CType(EmbeddedBlobReader.ReadInt32(1568), MsgBoxStyle))
        Return
      End If

      ' In this branch _serialPort is not opened here, so the later WriteCommand reaches the wire
      ' only if the port is already open.
      If InterfaceComboBox.Text = StringTable.GetString(2487) Then
        CurrentMode = CType(EmbeddedBlobReader.ReadInt32(1580), InputValidation.ProgramStep)
      Else
        CurrentMode = CType(EmbeddedBlobReader.ReadInt32(1584), InputValidation.ProgramStep)
        If AddressComboBox.Text = StringTable.GetString(829) Then
          MsgBox(StringTable.GetString(2681), CType(EmbeddedBlobReader.ReadInt32(1596), MsgBoxStyle))
          Return
        End If

        Try
          With _serialPort
            .PortName = InterfaceComboBox.Text
            ' Speed text that does not convert to Integer goes to the Catch below, as a failed Open
            ' does.
            .BaudRate = CInt(AddressComboBox.Text)
            .Parity = CType(EmbeddedBlobReader.ReadInt32(1600), Parity)
            .StopBits = CType(EmbeddedBlobReader.ReadInt32(1604), StopBits)
            .DataBits = EmbeddedBlobReader.ReadInt32(1608)
            .ReadBufferSize = EmbeddedBlobReader.ReadInt32(1612)
            .ReceivedBytesThreshold = EmbeddedBlobReader.ReadInt32(1616)
            .Handshake = CType(EmbeddedBlobReader.ReadInt32(1620), Handshake)
          End With

          _serialPort.Open()
        Catch ex As Exception
          ' In a Catch block the Err object holds the caught exception's number and description,
          ' which go into the message.
          MsgBox(StringTable.GetString(2764) + CStr(Err.Number) + StringTable.GetString(2823) + Err.Description, CType(EmbeddedBlobReader.ReadInt32(1624), MsgBoxStyle))
          Return
        End Try
      End If

      ' These flags are set before Start, so the reader thread sees them from its first step.
      IsConnected = EmbeddedBlobReader.ReadInt32(1628) <> 0
      WorkerThread = New Thread(AddressOf ReadSerialLoop)
      WorkerThread.IsBackground = EmbeddedBlobReader.ReadInt32(1632) <> 0
      WorkerThread.Start()

      ' IsAwaitingReply is raised just before a query is sent, as OnReadSamplingIntervalClick also
      ' does.
      IsAwaitingReply = EmbeddedBlobReader.ReadInt32(1636) <> 0
      WriteCommand(StringTable.GetString(2830), "")

      IsTimestamped = EmbeddedBlobReader.ReadInt32(1640) <> 0
      IsAutoSaved = EmbeddedBlobReader.ReadInt32(1644) <> 0

      ' The interface and speed text are stored under the product name with
      ' Interaction.SaveSetting, and only after a successful open or the entry-2487 branch.
      SaveSetting(Application.ProductName, StringTable.GetString(2503), StringTable.GetString(2528), InterfaceComboBox.Text)
      SaveSetting(Application.ProductName, StringTable.GetString(2503), StringTable.GetString(2545), AddressComboBox.Text)

      InterfaceComboBox.Enabled = EmbeddedBlobReader.ReadInt32(1648) <> 0
      AddressComboBox.Enabled = EmbeddedBlobReader.ReadInt32(1652) <> 0
      ApplyButton.Text = StringTable.GetString(2835)

    Else
      ' The flag is cleared before Close, while the port object still exists.
      IsConnected = EmbeddedBlobReader.ReadInt32(1656) <> 0

      _serialPort.Close()
      InterfaceComboBox.Enabled = EmbeddedBlobReader.ReadInt32(1660) <> 0
      AddressComboBox.Enabled = EmbeddedBlobReader.ReadInt32(1664) <> 0

      AddressGroupBox.Enabled = EmbeddedBlobReader.ReadInt32(1668) <> 0
      LogGroupBox.Enabled = EmbeddedBlobReader.ReadInt32(1672) <> 0
      AddressGroupBox.Text = StringTable.GetString(1177)
      PortTextBox.Clear()
      MaskTextBox.Clear()
      ApplyButton.Text = StringTable.GetString(2280)
    End If
  End Sub

  Private Sub SendCommand(ByVal code As Short, Optional ByVal data As String = "")
    ' Only a mode one above the base value at entry 1676 writes anything. Codes above the limit at
    ' entry 1680 are dropped, and code is formatted with entry 2859, the same format
    ' OnSetFilterDepthClick uses.
    Select Case CInt(CurrentMode) - EmbeddedBlobReader.ReadInt32(1676)
      Case 0
      Case 1
        If code <= EmbeddedBlobReader.ReadInt32(1680) Then
          If data = "" Then
            _serialPort.Write(StringTable.GetString(2856) + code.ToString(StringTable.GetString(2859)) + StringTable.GetString(2864))
          Else
            ' With data the frame is prefix, code, separator, data, then entry 2408, the same
            ' terminator OnSetSerialClick appends.
            _serialPort.Write(StringTable.GetString(2856) + code.ToString(StringTable.GetString(2859)) + StringTable.GetString(2869) + data + StringTable.GetString(2408))
          End If
        End If
      Case 2
      Case 3
    End Select
  End Sub

#End Region

#Region "DevWork"


#Region "ComLines"

  Public Sub WriteAsync(ByRef PortObj As SerialPort, ByRef Data2Write As String)
    ' VB lambdas cannot capture ByRef parameters, so the port and text are copied into locals the
    ' thread lambda can use.
    Dim port As SerialPort = PortObj
    Dim text As String = Data2Write
    ' When the port is closed the text is dropped without notice, so WriteCommand sends nothing while
    ' disconnected.
    If PortObj.IsOpen Then
      ' Each write gets its own thread, so two quick calls have no guaranteed order on the wire.
      ' An exception from Write goes to the error log, as one from Close does.
      Dim WriteThread As Thread = New Thread(Sub()
                                               Try
                                                 port.Write(text)
                                               Catch
                                                 ErrorLog.WriteEntry(Err.Number & " - " & Err.Description)
                                               End Try
                                             End Sub)
      WriteThread.IsBackground = EmbeddedBlobReader.ReadInt32(1780) <> 0
      WriteThread.Start()
    End If
  End Sub

  Private Sub OnSetSerialClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
    ' Comparing a string to Nothing treats Nothing as empty, so blank or whitespace-only input
    ' sends nothing.
    If MaskTextBox.Text.Trim = Nothing Then Return
    ' This raw text goes straight to WriteAsync and does not get WriteCommand's prefix and
    ' terminator.
    WriteAsync(_serialPort, StringTable.GetString(2872) + MaskTextBox.Text.Trim + StringTable.GetString(2408))
  End Sub

  Private Sub OnSetBaudClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
    If DuplexComboBox.Text.Trim = Nothing Then Return
    ' IsNumeric checks the untrimmed text, and that same untrimmed text is what gets sent.
    If Not IsNumeric(DuplexComboBox.Text) Then Return
    WriteCommand(StringTable.GetString(2899), DuplexComboBox.Text)
  End Sub

  Private Sub OnSetFilterDepthClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
    If Not InputValidation.IsValidNumber(GatewayTextBox, StringTable.GetString(2904)) Then Exit Sub
    Dim value As Integer
    Try
      ' If the text has a fraction, CInt rounds it with halves going to even, so 2.5 becomes 2.
      ' Text too large for Integer exits silently through the OverflowException catch.
      value = CInt(GatewayTextBox.Text)
    Catch ex As OverflowException
      Exit Sub
    End Try
    ' Both bounds are inclusive, so values equal to entry 1732 or entry 1736 pass and are sent.
    If value < EmbeddedBlobReader.ReadInt32(1732) Or value > EmbeddedBlobReader.ReadInt32(1736) Then
      MsgBox(StringTable.GetString(2929), CType(EmbeddedBlobReader.ReadInt32(1740), MsgBoxStyle))
      GatewayTextBox.Focus()
      Exit Sub
    End If
    WriteCommand(StringTable.GetString(3018), value.ToString(StringTable.GetString(2859)))
  End Sub

  Private Sub OnSetAdcReadDelayClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
    If Not InputValidation.IsValidNumber(CommandTextBox, StringTable.GetString(3023)) Then Exit Sub
    ' This sends the same command as OnReadSamplingIntervalClick, but with a value, and does not
    ' raise IsAwaitingReply.
    WriteCommand(StringTable.GetString(3052), CommandTextBox.Text.Trim)
  End Sub

  Private Sub OnReadSamplingIntervalClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectButton.Click
    IsAwaitingReply = EmbeddedBlobReader.ReadInt32(1744) <> 0
    WriteCommand(StringTable.GetString(3052), "")
  End Sub

#End Region

  Private Sub WriteCommand(ByVal command As String, Optional ByVal value As String = "")
    ' The frame is prefix 3057, then the command, then separator 2458 and the value only when the
    ' value is non-empty, then terminator 3066. For example, a command C with value V gives
    ' P+C+S+V+T, and an empty value gives P+C+T.
    Dim text As String = StringTable.GetString(3057)
    If value = "" Then
      text = text + command + StringTable.GetString(3066)
    Else
      text = text + command + StringTable.GetString(2458) + value + StringTable.GetString(3066)
    End If
    WriteAsync(_serialPort, text)
  End Sub


  Private Sub OnClearLogClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanButton.Click
    LogRichTextBox.Clear()
  End Sub

  Private Sub OnHideAdvancedSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
    ' OnInputKeyPress also sets this visibility, from entry 1804, when the typed sequence matches.
    LogGroupBox.Visible = EmbeddedBlobReader.ReadInt32(1784) <> 0
  End Sub

  Private Sub OnInputKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PortTextBox.KeyPress
    ' e.Handled is never set, so keystrokes still reach the text box while they are tracked here.
    Select Case CStr(e.KeyChar)
      Case StringTable.GetString(2408)
        ' The buffer is compared only when the key from entry 2408 arrives, and it is reset on
        ' that key whether or not it matched.
        If InputBuffer = StringTable.GetString(3071) And InputValidation.VerboseMode Then
          LogGroupBox.Visible = EmbeddedBlobReader.ReadInt32(1804) <> 0
        End If
        InputBuffer = ""
      ' Case To uses string ordering. Characters inside the range are appended, and other
      ' characters neither append nor reset the buffer.
      Case StringTable.GetString(3094) To StringTable.GetString(3097)
        InputBuffer += CStr(e.KeyChar)
    End Select
  End Sub

  Private Sub OnDigOutputsDisableClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestButton.Click
    ' The four digital input and output handlers send the same command, entry 3100, and differ
    ' only in the value entry they pass.
    WriteCommand(StringTable.GetString(3100), StringTable.GetString(3105))
  End Sub

  Private Sub OnDigOutputsEnableClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
    WriteCommand(StringTable.GetString(3100), StringTable.GetString(3114))
  End Sub

  Private Sub OnDigInputsDisableClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DigInputsDisableButton.Click
    WriteCommand(StringTable.GetString(3100), StringTable.GetString(3123))
  End Sub

  Private Sub OnDigInputsEnableClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DigInputsEnableButton.Click
    WriteCommand(StringTable.GetString(3100), StringTable.GetString(3132))
  End Sub

#End Region


End Class
End Namespace
