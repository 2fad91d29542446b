''' <summary>
''' What the USB guard's forms share: the slots taken by the alert windows now shown, and the
''' null-safe text of a database value.
''' </summary>
Module mMain

    ''' <summary>One bit a slot (1, 2, 4 ... 128) for each alert window on the screen.</summary>
    Public m_iActiveAlertWindows As Integer

    ' solves the looping through the 2 possible nulls into one function
    Public Function NotNull(ByVal objStr As String) As String
        If objStr = CType(Nothing, String) Then
            NotNull = ""
        Else
            NotNull = objStr
        End If
    End Function

End Module
