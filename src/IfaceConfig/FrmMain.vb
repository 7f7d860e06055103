Namespace IfaceConfig
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field stays Nothing
    ''' until it is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form Initialization"
    ' ========================== INITIALIZATION ===========================

    Private _receiveBuffer As String = ""

    Private _instanceMutex As System.Threading.Mutex                                                 ' Main System mutex

    ''' <summary>
    ''' Field initializers run before the constructor body, so these start-up flags are read before
    ''' any control exists. Any non-zero Int32 counts as True.
    ''' </summary>
    Private IsConnected As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1872) <> 0
    Private _initialized As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1876) <> 0

    Private _commandBuffer As String = ""

    Private IsLogging As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1880) <> 0
    ''' <summary>
    ''' With no initializer, these two flags start as False.
    ''' </summary>
    Private IsTimestamped As Boolean
    Private IsAutoSaved As Boolean

    Private _settingsLocked As Boolean = Launcher.EmbeddedBlobReader.ReadInt32(1884) <> 0

    Private CurrentMode As Launcher.InputValidation.ProgramStep

#End Region

#Region "Serial"
    ' ========================== INTERFACE : TRX Variables ===========================

    Private _serialPort As New System.IO.Ports.SerialPort()    'The interface serial port

    Private WorkerThread As System.Threading.Thread                             ' Declare IFACE TRX Thread
    Private InputBuffer As String = ""                                            ' String for preserving Bytes Received at end of a non-complete line

    Private _valueA, _valueB, _valueC As Short ' Packet Parsing Variables

#End Region

#Region "Form Designer"
    ' ================================= FORM DESIGNER ==================================
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form release its handle even if disposing the component
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose. On the finalizer path
            ' they may already have been finalized.
            If disposing Then
                ' The container is created only when the designer adds a component that needs it,
                ' so it may still be Nothing here.
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' Components added to this container are released by Dispose above.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Because these fields are WithEvents, their Handles clauses stay bound when a field is
    ''' reassigned: the handlers are detached from the old control and attached to the new one.
    ''' </summary>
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

#End Region

End Class
End Namespace
