Namespace Launcher
Module CommandCodes


    ' List of commands recognizable by the flash programmer 
    ' cmds are defined this way to make sure that they have a fixed length 
    ' If the command number becomes more than two digits modify this 

    Public Const Code00 = "00"
    ''' <summary>
    ''' Each code has the same two-character width as Code00, so a 9 is written "09" and never "9".
    ''' </summary>
    Public Const Code01 = "01"
    Public Const Code02 = "02"
    Public Const Code03 = "03"
    Public Const Code04 = "04"
    Public Const Code05 = "05"
    Public Const Code06 = "06"
    Public Const Code07 = "07"
    Public Const Code08 = "08"
    Public Const Code09 = "09"
    Public Const Code10 = "10"
    Public Const Code11 = "11"
    Public Const Code12 = "12"
    Public Const Code13 = "13"
    Public Const Code14 = "14"
    Public Const Code15 = "15"
    Public Const Code16 = "16"
    Public Const Code17 = "17"
    Public Const Code18 = "18"
    Public Const Code19 = "19"
    Public Const Code20 = "20"
    Public Const Code21 = "21"
    Public Const Code22 = "22"
    Public Const Code23 = "23"
    Public Const Code24 = "24"
    Public Const Code25 = "25"
    Public Const Code26 = "26"

    ' Various commands recognizable By the programmer 
    'Description:  Set Serial Number of the device 
    Public Const SerialSetCommand = "CMD_SRLSET"
    ''' <summary>
    ''' These names are plain text with the CMD_ prefix and differ in length. Only the numeric codes
    ''' above have a fixed width.
    ''' </summary>
    Public Const OpModeSetCommand = "CMD_OPMODESET"
    Public Const BoardIdSetCommand = "CMD_BRDIDSET"
    Public Const DeviceConfigCommand = "CMD_DEVCONFIG"
    Public Const EncryptCommand = "CMD_ENCRYPT"

End Module
End Namespace
