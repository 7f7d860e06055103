' The form tests and the error-log test share ErrorLog and the current folder: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' These tests reach private members of FrmMain by reflection, so renaming any of those members
''' makes the tests fail when they run.
''' </summary>
Public Class FrmMainTests

    ''' <summary>
    ''' Finds a non-public instance method by name and invokes it. Reflection writes ByRef results
    ''' back into the args array, which is how callers read a method's second output.
    ''' </summary>
    Private Shared Function CallPrivate(ByVal form As FrmMain, ByVal name As String, ByVal args As Object()) As Object
        Return GetType(FrmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

    ''' <summary>
    ''' The flag tells ProcessMessage whether an incoming line answers a poll; the tests set it
    ''' before each line and read it back afterwards.
    ''' </summary>
    Private Shared Function IsAwaitingReplyField() As FieldInfo
        Return GetType(FrmMain).GetField("IsAwaitingReply", BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ' As the program builds its main form; Show raises Load.
    Private Shared Function LoadedForm() As FrmMain
        Dim form As New FrmMain()
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub LoadFillsTheListsAndSelectsTheSavedPortAndSpeed()
        ' The program's name as its own code reads it: under the test host, Application.ProductName
        ' called from this assembly may give another name.
        SaveSetting(MessageDefaults.Title, "SerialParams", "portName", "COM7")
        ' SaveSetting stores these under the current user's VB program settings, which Load reads
        ' back to preselect the port and the speed.
        SaveSetting(MessageDefaults.Title, "SerialParams", "baudRate", "57600")
        Dim form = LoadedForm()
        Try
            Assert.Contains("COM1", form.InterfaceComboBox.Items.Cast(Of String)())
            Assert.Contains("None", form.InterfaceComboBox.Items.Cast(Of String)())
            For Each speed In {"4800", "9600", "19200", "38400", "57600", "115200"}
                Assert.Contains(speed, form.AddressComboBox.Items.Cast(Of String)())
            Next
            Assert.Equal("COM7", form.InterfaceComboBox.Text)
            Assert.Equal("57600", form.AddressComboBox.Text)
        Finally
            form.Close()
            ' Removes the whole section, so the saved values cannot leak into later runs.
            DeleteSetting(MessageDefaults.Title, "SerialParams")
        End Try
    End Sub

    <Fact>
    Public Sub ExtractTrailingPartSplitsAtTheFirstEqualsSign()
        Dim form As New FrmMain()
        ' Each case is input, expected head, expected tail. "ab=cd" gives "ab" and "cd"; with no
        ' "=" the whole input is the head and the tail is empty. The "stale" start value shows the
        ' head is always overwritten.
        For Each c In {({"ab=cd", "ab", "cd"}), ({"ab=", "ab", ""}), ({"abcd", "abcd", ""}), ({"", "", ""})}
            Dim args As Object() = {c(0), "stale"}
            Assert.Equal(c(2), CallPrivate(form, "ExtractTrailingPart", args))
            Assert.Equal(c(1), args(1))
        Next
        form.Dispose()
    End Sub

    <Fact>
    Public Sub ProcessMessageLogsOrFillsTheFieldOfItsPollNumber()
        Dim form = LoadedForm()
        Try
            ' Sets the awaiting flag, feeds one line and checks that the flag is cleared
            ' afterwards, whichever way the line was handled.
            Dim receive = Sub(logging As Boolean, line As String)
                              IsAwaitingReplyField().SetValue(form, logging)
                              CallPrivate(form, "ProcessMessage", {line})
                              Assert.False(CBool(IsAwaitingReplyField().GetValue(form)))
                          End Sub

            ' With the flag off, the line is only logged, trimmed of its spaces and carriage
            ' return, and no field changes.
            receive(False, "  X00ID=1.2" & vbCr)
            Assert.Equal("X00ID=1.2", form.LogRichTextBox.Text.TrimEnd())
            Assert.Equal("X00ID=1.2", form.LogRichTextBox.Lines(0))
            Assert.Equal("", form.PortTextBox.Text)
            Assert.False(form.AddressGroupBox.Enabled)

            ' Poll 00 with the flag on: the text between the poll number and "=" goes to
            ' PortTextBox and the rest is shown as the firmware version.
            receive(True, "X00ID=1.2")
            Assert.Equal("ID", form.PortTextBox.Text)
            Assert.Equal("1.2", form.MaskTextBox.Text)
            Assert.Equal("Firmware: 1.2", form.AddressGroupBox.Text)
            Assert.True(form.AddressGroupBox.Enabled)
            Assert.True(form.LogGroupBox.Enabled)

            receive(True, "X011=AB:CD")
            Assert.Equal("AB:CD", form.IdTextBox.Text)
            receive(True, "X013=4")
            Assert.Equal("4", form.NumberTextBox.Text)
            ' A poll-1 reply whose command is not a whole number is logged as unknown.
            receive(True, "X01ID=5")
            ' The log ends with a line break, so the last element of Lines is empty and the
            ' unknown reply sits just before it.
            Assert.Equal("X01ID=5", form.LogRichTextBox.Lines(form.LogRichTextBox.Lines.Length - 2))
            ' Polls 06 and 22 carry no "=", so every character after the poll number fills the
            ' field.
            receive(True, "X06250")
            Assert.Equal("250", form.CommandTextBox.Text)
            receive(True, "X2212")
            Assert.Equal("12", form.GatewayTextBox.Text)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ApplyInputChannelsIgnoresANumberBeyondTheIntegerRange()
        Dim form As New FrmMain()
        ' This is above Int32.MaxValue (2147483647), and the test passes only if the handler
        ' returns without throwing.
        form.NumberTextBox.Text = "99999999999"
        CallPrivate(form, "HandleApplyInputChannelsClick", {Nothing, EventArgs.Empty})
        form.Dispose()
    End Sub

End Class
