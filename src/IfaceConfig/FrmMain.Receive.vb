Imports System.ComponentModel
Imports System.Text
Imports System.IO.Ports
Imports System.Threading
Imports Launcher

Namespace IfaceConfig
Partial Public Class FrmMain
    Inherits Form

#Region " Variables "

    ' Temp data for concatenating SerialPort responses

    ' Mutex to avoid concurrent access to _receiveBuffer

    ' Boolean that keeps the thread running the port polling subroutine

    ' Boolean to signal the end of initialization

    ' Boolean to wait for a SerialPort response

    ' Boolean to signal the end of the IFace identification

    ' Serial comm port

#End Region

#Region " Port output processing "
    ' This private subroutine of the main form runs in its own thread
    ' It continuously reads and concatenates data from the serial port and passes
    ' each complete line to the GUI thread
    Private Sub ReadSerialLoop()

        Dim i_ptr As Short
        Dim buffer As String
        Dim localInputData = ""

        ' Runs until the closing handler clears IsConnected. Every path below that takes the mutex
        ' releases it exactly once before the next pass, and a Mutex must be released by the
        ' thread that acquired it.
        Do While (IsConnected)

            Try

                ' Get data if any exists at the port
                If _serialPort.BytesToRead > 0 Then
                    ' ReadExisting returns whatever has arrived, which may be part of a line or
                    ' several lines, so the text is collected in _receiveBuffer rather than
                    ' handled on its own.
                    localInputData = _serialPort.ReadExisting()
                Else
                    localInputData = ""
                    ' Sleep if there's no available data and skip the mutex, unless a complete
                    ' line is still waiting in _receiveBuffer.
                    If _receiveBuffer.IndexOf(vbCr) < 0 Then
                        Thread.Sleep(500)
                        Continue Do
                    End If
                End If

            Catch
                ' If an error occurs go on with the loop, adding nothing to the buffer
                localInputData = ""

            End Try

            ' Access to _receiveBuffer (needed to process the received data stream incrementally)
            _instanceMutex.WaitOne()

            ' Concatenate the buffer contents with the data just read from the port
            _receiveBuffer = _receiveBuffer + localInputData

            ' Five characters is the shortest valid length for the buffer at this stage
            ' Continue processing only if the serial input data has begun
            If _receiveBuffer.Length < 5 Then
                ' Release the mutex
                _instanceMutex.ReleaseMutex()
                ' The short fragment stays in _receiveBuffer and is extended by the next read.
                Thread.Sleep(50)
                Continue Do
            End If

            ' A return character (vbCr) ends the line. If found in the serial input buffer with an index >= 0
            ' then there's a successfully read question or answer line.
            i_ptr = _receiveBuffer.IndexOf(vbCr)

            ' Only one line is taken per pass; anything after the first vbCr stays buffered. For
            ' example "0001TX5" & vbCr & "RX" gives i_ptr = 7, the line "0001TX5" & vbCr (8
            ' characters) and the remainder "RX".
            If i_ptr >= 0 Then
                ' Remove the processed line from the serial input data, but keep the rest of it for the
                ' next cycle
                Try
                    ' Get the substring of _receiveBuffer from 0 up to and including i_ptr
                    buffer = _receiveBuffer.Substring(0, i_ptr + 1)
                    ' Get the substring of _receiveBuffer after i_ptr to the end
                    _receiveBuffer = _receiveBuffer.Substring(i_ptr + 1, _receiveBuffer.Length - i_ptr - 1)
                Catch ex As Exception
                    ' If there is an error then release the mutex and loop again
                    _instanceMutex.ReleaseMutex()
                    ' The mutex has already been released in the Catch block, so it is not
                    ' released again.
                    Continue Do
                End Try

                ' release the mutex, no shared variables involved from here to the end of the do-loop
                _instanceMutex.ReleaseMutex()

                ' Verify the validity of the response/question strings, then process the
                ' successfully read line inside this cycle
                If buffer.Length >= 7 Then
                    ' Lines starting with unprintable characters are ignored
                    If buffer.Substring(0, 1) = vbTab Then Continue Do
                    ' Only the first character is tested. The length of at least 7 guarantees that
                    ' Substring(4, 2) below is in range.
                    If buffer.Substring(0, 1) = vbLf Then Continue Do

                    ' Invoke the GUI thread with the read line
                    If buffer.Substring(4, 2) = "TX" Then
                        ' Invoke waits until the GUI thread has run the handler, so lines reach
                        ' the form in the order they were read.
                        Dim deleg_1 As New SetTextCallback(AddressOf ProcessMessage)
                        Me.Invoke(deleg_1, New Object() {buffer})
                    Else
                        Dim deleg_2 As New SetTextCallback(AddressOf AppendLog)
                        Me.Invoke(deleg_2, New Object() {buffer})
                    End If

                End If

            Else
                ' If there isn't a line end character (return) in _receiveBuffer, release the mutex and loop again
                _instanceMutex.ReleaseMutex()

                ' No need to push the whole CPU because we're short of data
                Thread.Sleep(100)

            End If

        Loop

    End Sub

#End Region

#Region " SerialPort data processing (Main thread) "
    ' This private subroutine of the main form runs in the GUI thread, invoked by the reading thread.
    ' It processes the input line to update the GUI appropriately
    Private Sub ProcessMessage(read_textline As String)

        ' Temporary string variables
        Dim aux_readstring = ""       ' return parameter/value
        Dim aux_targetstring = ""     ' text before the delimiter
        Dim aux_commandident As Integer ' Integer representation
        Dim pollcharnum As Short      ' Poll number read as the second part of the read line

        ' This subroutine will send the input data to the GUI fields, so we trim it
        ' just in case there is any garbage at both ends of the input data
        read_textline = read_textline.Trim

        ' Only one line is parsed each time IsAwaitingReply is set, because it is cleared at the end.
        If IsAwaitingReply Then

            ' Get the poll number
            pollcharnum = read_textline.Substring(1, 2)

            ' Get the command text from the received line
            aux_readstring = read_textline.Substring(3, read_textline.Length - 3)

            ' The line has already been trimmed, and the character at index 0 is skipped. For
            ' "X013=ABC", pollcharnum is 1 and aux_readstring is "3=ABC", which ends up in
            ' NumberTextBox as "ABC".
            Select Case pollcharnum
                Case 0
                    ApplyConnectedState(aux_readstring)
                    IsTimestamped = False
                    IsAutoSaved = True
                Case 1
                    ' Split the answer into the command identifier and its value
                    aux_readstring = ExtractTrailingPart(aux_readstring, aux_targetstring)

                    ' Based on the returned command identifier, send the value to the GUI
                    ' Text before "=" that is not a whole number leaves 0, an unknown command.
                    Integer.TryParse(aux_targetstring, aux_commandident)

                    Select Case aux_commandident
                        Case 1
                            IdTextBox.Text = aux_readstring
                        ' Cases 2 and 5 to 8 do nothing, so those replies are dropped rather than
                        ' logged as unknown commands.
                        Case 2

                        Case 3
                            NumberTextBox.Text = aux_readstring
                        Case 4
                            AppendLog(read_textline)
                        Case 5

                        Case 6

                        Case 7

                        Case 8

                        Case Else
                            ' Unknown commands are sent to the log
                            AppendLog(read_textline)
                    End Select

                Case 2
                    AppendLog(read_textline)
                Case 6
                    CommandTextBox.Text = aux_readstring
                Case 22
                    GatewayTextBox.Text = aux_readstring
                Case Else
                    AppendLog(read_textline)
            End Select

            ' Cleared after any parsed line, whatever its poll number.
            IsAwaitingReply = False

        Else
            ' If we have a sync problem, send everything to the log box and wait until a clean read is done
            AppendLog(read_textline)

        End If
    End Sub

    ' Writes a string to the log box and scrolls down
    Private Sub AppendLog(xShowString As String)
        ' Trimming removes the trailing vbCr, so each log entry takes exactly one line.
        Me.LogRichTextBox.AppendText(xShowString.Trim() & vbNewLine)
    End Sub


#End Region

#Region " Line processing "

    Private Sub ApplyConnectedState(read_textline As String)

        'Create an identifier string and adjust the serial string
        Dim aux_readstring As String = ""
        _settingsLocked = False

        ' Send all lines to the log for peeking
        AppendLog(read_textline)

        ' Enable relevant boxes
        AddressGroupBox.Enabled = True
        LogGroupBox.Enabled = True

        ' Process the read line so that the ID is not in the way
        read_textline = ExtractTrailingPart(read_textline, aux_readstring)

        ' Show the identifier string
        PortTextBox.Text = aux_readstring

        ' read_textline now holds only the part after the first "=". Without "=" it is empty, and
        ' the whole line has gone to PortTextBox.
        AddressGroupBox.Text = "Firmware: " & read_textline
        MaskTextBox.Text = read_textline

    End Sub

    ''' <summary>
    ''' 	Split the string at the first "=" delimiter
    ''' </summary>
    ''' <param name="commandstring"> Valid read line as a String </param>
    ''' <param name="targetname"> Receives the characters before the delimiter </param>
    ''' <returns> The part of the string after the delimiter </returns>
    ''' <remarks>Without a delimiter the whole string goes to targetname and an empty string is returned</remarks>
    Private Function ExtractTrailingPart(ByVal commandstring As String, ByRef targetname As String) As String
        Dim commandlen As Integer
        Dim delimiterpos As Integer
        Dim valuestring As String
        Dim charstart As String

        ' Variables
        '
        '    commandlen : length of commandstring
        '    delimiterpos : location of the = delimiter
        '    targetname : characters before the delimiter
        '    valuestring : remaining portion of the string after the delimiter
        '    charstart : stores each individual character in a loop

        ' Get the length of the commandstring
        commandlen = Len(commandstring)

        ' Reset first so that a value passed in by the caller never ends up in the result.
        targetname = ""
        valuestring = ""

        ' Get the location of the = delimiter
        If commandlen > 0 Then

            ' Scan from the left for the first delimiter
            For delimiterpos = 1 To commandlen
                ' Get the current character and verify its contents
                charstart = Mid(commandstring, delimiterpos, 1)
                ' Mid counts from 1 while Substring counts from 0. The start expression below
                ' reduces to delimiterpos, so for "ab=cd" the "=" is at delimiterpos 3 and
                ' Substring(3, 2) returns "cd". A trailing "=" gives an empty value.
                If charstart <> "=" Then
                    targetname = targetname & charstart
                Else
                    ' Exit loop and keep the rest of the string
                    valuestring = commandstring.Substring((commandstring.Length - (commandlen - delimiterpos)), (commandlen - delimiterpos))
                    Exit For
                End If

            Next delimiterpos


        Else
            ' Empty input returns an empty string and leaves targetname empty.
            valuestring = commandstring
        End If

        ' Return the value after the delimiter
        Return valuestring

    End Function

#End Region

#Region " Form base subroutines "

    Private Sub OnMainFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stop all processing and close the port
        IsConnected = False

        ' Close the port
        If _serialPort.IsOpen Then
            _serialPort.DiscardInBuffer()
            _serialPort.DiscardOutBuffer()
            Try
                _serialPort.Close()

            Catch
                Dim errorText As String = Err.Number & " - " & Err.Description
                ErrorLog.WriteEntry(errorText)
            End Try

        End If

        ' Processes queued messages, including an Invoke from the reading thread that is waiting
        ' on this thread.
        Application.DoEvents()

        ' Clean up (dispose of an object that is no longer going to be used)
        _serialPort.Dispose()
        ErrorLog.CloseLog()

    End Sub

    Private Sub OnMainFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Opened here and closed in the closing handler, which also writes close errors to it.
        ErrorLog.OpenLog(True, False)

        ' Fill the device list string collection
        InterfaceComboBox.Items.Add("COM1")
        ' Names from GetPortNames are added without filtering, so COM1 can be listed twice.
        InterfaceComboBox.Items.Add("None")
        Dim _availablePorts() As String
        Dim _onePort As String
        _availablePorts = SerialPort.GetPortNames()
        For Each _onePort In _availablePorts
            InterfaceComboBox.Items.Add(_onePort)
        Next

        ' Baudrate combobox
        With AddressComboBox
            .Items.Add(StringTable.GetString(829))
            .Items.Add("4800")
            .Items.Add("9600")
            .Items.Add("19200")
            .Items.Add("38400")
            .Items.Add("57600")
            .Items.Add("115200")
            .Items.Add(StringTable.GetString(907))
            ' Entry 829 is the default text for both combo boxes and the fallback when no baud
            ' rate was saved.
            .Text = StringTable.GetString(829)
        End With
        DuplexComboBox.Text = StringTable.GetString(829)

        ' Recall last comm parameters selected or fill default settings
        Dim portName As String = GetSetting(Application.ProductName, "SerialParams", "portName", "")
        ' An empty result means no port name has been saved yet for this product name.
        If portName = "" Then
            InterfaceComboBox.Text = "COM1"
        Else
            InterfaceComboBox.Text = portName

        End If

        Dim baudRate As String = GetSetting(Application.ProductName, "SerialParams", "baudRate", "")
        If baudRate = "" Then
            AddressComboBox.Text = StringTable.GetString(829)
        Else
            AddressComboBox.Text = baudRate

        End If

        ' Set up the mutex guarding the received data
        _instanceMutex = New Mutex(False)

        ' The reading loop relies on _instanceMutex, which is created just above this flag being
        ' set.
        _initialized = True

    End Sub

#End Region

#Region " Declarations "

#End Region

End Class
End Namespace
