''' <summary>
''' The scanner's state, shared with the programs that drive it: the per-attribute file counters, the
''' archive counter, the stop flag and the scanner's own settings.
''' </summary>
Public Module mMain
    Public mintNormalFiles, mintCompressedFiles, mintSystemFiles, mintHiddenFiles As Long
    Public mintArchive, mintEncr, mintTotalFiles, FArchive As Long
    ''' <summary>Set by the caller to end a walk.</summary>
    Public stop_Scan As Boolean
    Public EnableUnpack As Boolean
    ''' <summary>No setting names it, so shortcuts are always followed.</summary>
    Public EnableLnkScan As Boolean = True
    Public UnpackFormats As String = ""

    ''' <summary>
    ''' Reads the unpack settings from the values the engine's ReadRegistrys reads.
    ''' </summary>
    Public Sub ReadSetting()
        EnableUnpack = My.Computer.Registry.GetValue(TEngine.cEngine32.SettingsKey, "EnableUnpack", False)
        UnpackFormats = My.Computer.Registry.GetValue(TEngine.cEngine32.SettingsKey, "UnpackFormats", "")
    End Sub
End Module
