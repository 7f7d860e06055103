' Builds a configuration window for a serial-port device and holds the state its handlers share.
' The constructor runs InitializeComponent, which creates every label, button, text box and combo
' box through Place and puts most of them into two group boxes. It also starts a one-second timer,
' disables both groups and hides the advanced one. Boolean flags are read from the embedded blob
' when the form is built, next to the serial port, worker thread and text buffers. Dispose
' releases the component container, which owns the timer.
Namespace IfaceConfig
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before any handler touches a control, because it is the only
    ''' place the control fields are assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form Initialization"
    ' ========================== INITIALIZATION ===========================

    Private _receiveBuffer As String = ""

    Private _instanceMutex As System.Threading.Mutex                                                 ' Main System mutex

    ''' <summary>
    ''' Field initializers run before the constructor body, so these flags are already set when
    ''' InitializeComponent runs; any nonzero Int32 at the given blob offset gives True.
    ''' </summary>
    Private IsConnected As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1872) <> 0
    Private _initialized As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1876) <> 0

    Private _commandBuffer As String = ""

    Private IsAwaitingReply As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1880) <> 0
    ''' <summary>
    ''' These two flags get no initializer and start False.
    ''' </summary>
    Private IsTimestamped As Boolean
    Private IsAutoSaved As Boolean

    Private _settingsLocked As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1884) <> 0

    ''' <summary>
    ''' Starts at the default value of its type until code assigns a step.
    ''' </summary>
    Private CurrentMode As Launcher.InputValidation.ProgramStep

#End Region

#Region "Serial"
    ' ========================== INTERFACE : TRX Variables ===========================

    Private _serialPort As New System.IO.Ports.SerialPort()    'The interface serial port

    ''' <summary>
    ''' Only declared here; no thread is created or started in this part of the class.
    ''' </summary>
    Private WorkerThread As System.Threading.Thread                             ' Declare IFACE TRX Thread
    Private InputBuffer As String = ""                                            ' Keys typed into PortTextBox since the last terminator key

    ''' <summary>
    ''' Short limits each value to -32768..32767.
    ''' </summary>
    Private _valueA, _valueB, _valueC As Short ' Packet Parsing Variables

#End Region

#Region "Form Designer"
    ' ================================= FORM DESIGNER ==================================
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose call (disposing True),
            ' not from the finalizer path.
            If disposing Then
                ' Guards against Dispose running before InitializeComponent has created the
                ' container.
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' PollTimer is created with this container as its owner, so disposing the container also
    ''' disposes the timer.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents _btnClose As System.Windows.Forms.Button
    Friend WithEvents _comboSerialPorts As System.Windows.Forms.ComboBox
    Friend WithEvents _comboBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents _label1 As System.Windows.Forms.Label
    Friend WithEvents _label2 As System.Windows.Forms.Label
    Friend WithEvents _btnConnect As System.Windows.Forms.Button
    Friend WithEvents _txtDeviceTitle As System.Windows.Forms.TextBox
    Friend WithEvents _btnSetFilterDepth As System.Windows.Forms.Button
    Friend WithEvents _txtNewFilterDepth As System.Windows.Forms.TextBox
    Friend WithEvents _btnSetBaud As System.Windows.Forms.Button
    Friend WithEvents _label4 As System.Windows.Forms.Label
    Friend WithEvents _txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents _btnSetSerial As System.Windows.Forms.Button
    Friend WithEvents _txtAdcReadDelay As System.Windows.Forms.TextBox
    Friend WithEvents _btnSetAdcReadDelay As System.Windows.Forms.Button
    Friend WithEvents _label5 As System.Windows.Forms.Label
    Friend WithEvents _label6 As System.Windows.Forms.Label
    Friend WithEvents _label8 As System.Windows.Forms.Label
    Friend WithEvents _comboNewBaudrate As System.Windows.Forms.ComboBox
    Friend WithEvents _label9 As System.Windows.Forms.Label
    Friend WithEvents _btnReadSamplingInterval As System.Windows.Forms.Button
    Friend WithEvents _btnReadFilterDepth As System.Windows.Forms.Button
    Friend WithEvents _groupDeviceInfo As System.Windows.Forms.GroupBox
    Friend WithEvents _groupAdvancedSettings As System.Windows.Forms.GroupBox
    Friend WithEvents _btnDigOutputsDisable As System.Windows.Forms.Button
    Friend WithEvents _label15 As System.Windows.Forms.Label
    Friend WithEvents _btnDigOutputsEnable As System.Windows.Forms.Button
    Friend WithEvents _btnDigInputsDisable As System.Windows.Forms.Button
    Friend WithEvents _label14 As System.Windows.Forms.Label
    Friend WithEvents _btnDigInputsEnable As System.Windows.Forms.Button
    Friend WithEvents _rtbStatus As System.Windows.Forms.RichTextBox
    Friend WithEvents _btnClearStatus As System.Windows.Forms.Button
    Friend WithEvents _btnHideAdvancedSettings As System.Windows.Forms.Button
    Friend WithEvents _btnLoadDefaults As System.Windows.Forms.Button
    Friend WithEvents _btnFootswitchDisable As System.Windows.Forms.Button
    Friend WithEvents _label18 As System.Windows.Forms.Label
    Friend WithEvents _btnFootswitchEnable As System.Windows.Forms.Button
    Friend WithEvents _baseTimer As System.Windows.Forms.Timer
    Friend WithEvents _btnResetCalibration As System.Windows.Forms.Button
    Friend WithEvents _btnReadMacAddress As System.Windows.Forms.Button
    Friend WithEvents _txtNewMacAddress As System.Windows.Forms.TextBox
    Friend WithEvents _btnApplyMacAddress As System.Windows.Forms.Button
    Friend WithEvents _label12 As System.Windows.Forms.Label
    Friend WithEvents _btnReadInputChannels As System.Windows.Forms.Button
    Friend WithEvents _txtInputChannels As System.Windows.Forms.TextBox
    Friend WithEvents _btnApplyInputChannels As System.Windows.Forms.Button
    Friend WithEvents _label3 As System.Windows.Forms.Label

    ''' <summary>
    ''' Creates the controls under the names that the code uses (FrmMain.Controls.vb); the fields above stay
    ''' unused. Each caption follows the FrmMain.vb name of the same control.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        _components = New System.ComponentModel.Container()
        SuspendLayout()
        ExitButton = Place(New Button(), Me, "Close", 530, 10, 120)
        InterfaceComboBox = Place(New ComboBox(), Me, "", 85, 12, 100)
        AddressComboBox = Place(New ComboBox(), Me, "", 270, 12, 100)
        InterfaceLabel = Place(New Label(), Me, "Serial port", 10, 15, 70)
        AddressLabel = Place(New Label(), Me, "Baud rate", 200, 15, 65)
        ApplyButton = Place(New Button(), Me, Launcher.StringTable.GetString(2280), 385, 10, 120)
        AddressGroupBox = Place(New GroupBox(), Me, Launcher.StringTable.GetString(1177), 10, 45, 640, 180)
        PortTextBox = Place(New TextBox(), AddressGroupBox, "", 125, 22, 140)
        SaveButton = Place(New Button(), AddressGroupBox, "Set filter depth", 275, 110, 165)
        GatewayTextBox = Place(New TextBox(), AddressGroupBox, "", 125, 112, 140)
        ResetButton = Place(New Button(), AddressGroupBox, "Set baud", 275, 80, 165)
        MaskLabel = Place(New Label(), AddressGroupBox, "Serial number", 10, 55, 110)
        MaskTextBox = Place(New TextBox(), AddressGroupBox, "", 125, 52, 140)
        BrowseButton = Place(New Button(), AddressGroupBox, "Set serial", 275, 50, 165)
        CommandTextBox = Place(New TextBox(), AddressGroupBox, "", 125, 142, 140)
        RefreshButton = Place(New Button(), AddressGroupBox, "Set ADC read delay", 275, 140, 165)
        StatusLabel = Place(New Label(), AddressGroupBox, "ADC read delay", 10, 145, 110)
        SpeedLabel = Place(New Label(), AddressGroupBox, "Filter depth", 10, 115, 110)
        DuplexLabel = Place(New Label(), AddressGroupBox, "New baud rate", 10, 85, 110)
        DuplexComboBox = Place(New ComboBox(), AddressGroupBox, "", 125, 82, 140)
        MtuLabel = Place(New Label(), AddressGroupBox, "Device title", 10, 25, 110)
        ConnectButton = Place(New Button(), AddressGroupBox, "Read sampling interval", 450, 140, 175)
        DisconnectButton = Place(New Button(), AddressGroupBox, "Read filter depth", 450, 110, 175)
        LogGroupBox = Place(New GroupBox(), Me, "Advanced settings", 10, 230, 640, 365)
        TestButton = Place(New Button(), LogGroupBox, "Dig outputs disable", 125, 20, 140)
        ErrorLabel = Place(New Label(), LogGroupBox, "Digital outputs", 10, 25, 110)
        OkButton = Place(New Button(), LogGroupBox, "Dig outputs enable", 275, 20, 165)
        DigInputsDisableButton = Place(New Button(), LogGroupBox, "Dig inputs disable", 125, 50, 140)
        HostLabel = Place(New Label(), LogGroupBox, "Digital inputs", 10, 55, 110)
        DigInputsEnableButton = Place(New Button(), LogGroupBox, "Dig inputs enable", 275, 50, 165)
        LogRichTextBox = Place(New RichTextBox(), LogGroupBox, "", 10, 205, 615, 150)
        ScanButton = Place(New Button(), LogGroupBox, "Clear status", 450, 170, 175)
        StartButton = Place(New Button(), LogGroupBox, "Hide advanced settings", 275, 170, 165)
        StopButton = Place(New Button(), LogGroupBox, "Load defaults", 10, 170, 110)
        DetailsButton = Place(New Button(), LogGroupBox, "Footswitch disable", 125, 80, 140)
        VersionLabel = Place(New Label(), LogGroupBox, "Footswitch", 10, 85, 110)
        CopyButton = Place(New Button(), LogGroupBox, "Footswitch enable", 275, 80, 165)
        PollTimer = New Timer(_components)
        PollTimer.Interval = 1000
        PollTimer.Enabled = True
        EnableButton = Place(New Button(), LogGroupBox, "Reset calibration", 125, 170, 140)
        DisableButton = Place(New Button(), LogGroupBox, "Read MAC address", 450, 110, 175)
        IdTextBox = Place(New TextBox(), LogGroupBox, "", 125, 112, 140)
        AboutButton = Place(New Button(), LogGroupBox, "Apply MAC address", 275, 110, 165)
        TitleLabel = Place(New Label(), LogGroupBox, "MAC address", 10, 115, 110)
        RestoreButton = Place(New Button(), LogGroupBox, "Read input channels", 450, 140, 175)
        NumberTextBox = Place(New TextBox(), LogGroupBox, "", 125, 142, 140)
        SelectButton = Place(New Button(), LogGroupBox, "Apply input channels", 275, 140, 165)
        HintLabel = Place(New Label(), LogGroupBox, "Input channels", 10, 145, 110)
        AddressGroupBox.Enabled = False
        LogGroupBox.Enabled = False
        LogGroupBox.Visible = False
        ClientSize = New Size(660, 600)
        Text = Application.ProductName
        ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Assigns the caption, sets the bounds, attaches the control to its parent and returns the
    ''' same instance typed as T, so the caller keeps the exact control type. For example, Place(New
    ''' Button(), Me, "Close", 530, 10, 120) gives a 120×23 button at (530,10) on the form.
    ''' </summary>
    Private Shared Function Place(Of T As Control)(ByVal ctl As T, ByVal parent As Control, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, Optional ByVal height As Integer = 23) As T
        ctl.Text = text
        ' Coordinates are relative to the parent, so a child of a group box is placed inside that
        ' box and not on the form.
        ctl.SetBounds(x, y, width, height)
        ' The parent has to exist already, which is why InitializeComponent creates each group box
        ' before its children.
        parent.Controls.Add(ctl)
        Return ctl
    End Function

#End Region

End Class
End Namespace
