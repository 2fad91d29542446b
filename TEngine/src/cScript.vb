''' <summary>
''' Holds one script's aliases in an array used from index 1. parent links back to the owning cMain.
''' </summary>
Friend Class cScript

    Private aliases() As cAlias
    Private alias_count As Short
    '----' script aliases
    Public parent As cMain
    Public returnVal As String
    Public bExecuted As Boolean

    Private Sub ClearScript()
        Dim aliases(1) As cAlias

    End Sub
    Public Sub dev_evalaliases()
        Dim i As Short
        For i = 1 To alias_count
            aliases(i).dev_evalaliasx()

        Next i
    End Sub
    ''' <summary>
    ''' Only the first alias with a matching name runs. bExecuted tells the caller whether any name
    ''' matched, because the return value stays Nothing when none did.
    ''' </summary>
    Public Function ExecuteAlias(ByRef strName As String, ByRef Params() As Object) As String
        Dim i As Short
        Dim tmpAlias As New cAlias

        For i = 1 To alias_count
            If aliases(i).GetName = strName Then
                aliases(i).CopyAlias(aliases(i), tmpAlias)
                ExecuteAlias = tmpAlias.Execute(Params)

                bExecuted = True
                returnVal = ""

                Exit Function
            End If
        Next i

        bExecuted = False
    End Function
    ''' <summary>
    ''' A line "alias NAME [extra params]" or "event NAME [extra params]" starts a routine; the lines
    ''' after it, up to the next such line, are its code. Leading blanks are dropped, because the
    ''' parser reads a line's keyword from its first character. Lines before the first routine are
    ''' ignored. The file is read in the encoding the engine's FileOpen writes it in.
    ''' </summary>
    Public Sub LoadScript(ByRef strFilename As String, ByRef parent As cMain)
        Dim strLine As String
        Dim words() As String

        For Each strLine In IO.File.ReadAllLines(strFilename, System.Text.Encoding.Default)
            strLine = strLine.TrimStart(" "c, ControlChars.Tab)
            words = Split(strLine, " ", 3)
            If UBound(words) >= 1 AndAlso (LCase(words(0)) = "alias" Or LCase(words(0)) = "event") Then
                ' the type is cAlias's at_ALIAS (0) or at_EVENT (1)
                NewAlias(words(1), If(LCase(words(0)) = "event", 1, 0), If(UBound(words) = 2, words(2), ""))
                aliases(alias_count).rootEngine = parent
            ElseIf alias_count > 0 Then
                aliases(alias_count).AddCodeLine(strLine)
            End If
        Next
    End Sub
    Private Sub NewAlias(ByRef strName As String, ByRef the_type As Short, Optional ByRef strExtraParams As String = "")

        ' The count grows before the ReDim so the new alias sits at alias_count.
        alias_count += 1

        ReDim Preserve aliases(alias_count)
        aliases(alias_count) = New cAlias

        aliases(alias_count).SetInfo(strName, the_type, strExtraParams)
    End Sub


End Class
