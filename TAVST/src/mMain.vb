''' <summary>
''' The scan window's own state: the items counted, the infections found, the archives unpacked, the
''' system files passed over by the process scan, and the target that frmLocate hands back.
''' </summary>
Public Module mMain
    Public inCounter, infound2, inUPXCured, mintlbluncheck As Long
    ''' <summary>Set by frmLocate's OK, read by frmAmain once the picker closes.</summary>
    Public nNewSelectDisk As String = ""
End Module
