' Declares the main form's controls as WithEvents fields of a partial form class, so that any part
' of the class can attach event handlers to them with Handles clauses. Only the exit button's
' click is handled here, and it ends the application.
Namespace IfaceConfig
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents ties Handles clauses to whatever instance a field holds at the time, so assigning
    ''' a new control to a field moves its handlers to that control. Friend makes these fields
    ''' reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents InterfaceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AddressComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents InterfaceLabel As System.Windows.Forms.Label
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents PortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents GatewayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents MaskLabel As System.Windows.Forms.Label
    Friend WithEvents MaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents CommandTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents SpeedLabel As System.Windows.Forms.Label
    Friend WithEvents DuplexLabel As System.Windows.Forms.Label
    Friend WithEvents DuplexComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MtuLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents DisconnectButton As System.Windows.Forms.Button
    Friend WithEvents AddressGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LogGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TestButton As System.Windows.Forms.Button
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents DigInputsDisableButton As System.Windows.Forms.Button
    Friend WithEvents HostLabel As System.Windows.Forms.Label
    Friend WithEvents DigInputsEnableButton As System.Windows.Forms.Button
    Friend WithEvents LogRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ScanButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can update these
    ''' controls without marshalling.
    ''' </summary>
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents EnableButton As System.Windows.Forms.Button
    Friend WithEvents DisableButton As System.Windows.Forms.Button
    Friend WithEvents IdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AboutButton As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents NumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectButton As System.Windows.Forms.Button
    Friend WithEvents HintLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' The method name does not matter to the wiring; the Handles clause is what connects it to
    ''' ExitButton.Click.
    ''' </summary>
    Private Sub ExitApplication(sender As Object, e As System.EventArgs) Handles ExitButton.Click
        ' Application.Exit asks every message loop to stop and closes open forms. A FormClosing
        ' handler can cancel that close, so the application may keep running, and Exit returns to
        ' this handler instead of ending it.
        System.Windows.Forms.Application.Exit()
    End Sub
End Class
End Namespace
