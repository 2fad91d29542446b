''' <summary>
''' Runs a small script language: NewScript creates a script slot, LoadScript fills it, and every
''' call by name goes through ExecuteAlias. ExecuteAlias tries the script routines in load order and
''' then a public function_ method found by reflection. Each function_ method takes the call's word
''' array, where element 0 is the routine name and the arguments start at 1. Global variables live
''' in a 1-based array searched by name, and the scripts array is 1-based too, so element 0 of each
''' stays unused.
''' </summary>
Friend Class cMain


    Private Enum enumVarType
        xString = 0
        xInteger = 1
        xReal = 2
    End Enum

    ''' <summary>
    ''' Each variable keeps its value as text, whatever its type tag says.
    ''' </summary>
    Private Structure typVariable
        Dim name As String
        Dim Value As String
        Dim type As enumVarType
    End Structure

    ''' <summary>
    ''' Slot 0 stays Nothing; script_count is both the number of scripts and the highest valid
    ''' index.
    ''' </summary>
    Private scripts() As cScript
    Private script_count As Short

    ''' <summary>
    ''' Same 1-based layout as scripts: varCount is the count and the last used index.
    ''' </summary>
    Private variables() As typVariable
    Private varCount As Short

    Public cChildAlias As New cAlias

    '=======================================
    '
    '   BUILT IN FUNCTIONS
    '
    '=======================================
    Public Function function_eval(ByRef paramlist() As Object) As Object

        ' UBound below 1 means only the routine name was given, so there is nothing to evaluate
        ' and -1 comes back.
        If UBound(paramlist) < 1 Then
            Return -1
        Else
            Dim val As String
            val = cAlias.evaluator(cAlias.argJoiner(paramlist, " ", 2))
            Return val
        End If
    End Function
    Public Function function_inc(ByRef paramlist() As Object) As Object

        If UBound(paramlist) < 1 Then
            Return -1
        ElseIf UBound(paramlist) >= 2 Then
            ' there is also the increment sum
            Return Val(paramlist(1)) + Val(paramlist(2))
        Else
            ' Val reads the leading number of the text, so "5" gives 6 and "abc" gives 0 + 1 = 1.
            Return Val(paramlist(1)) + 1
        End If
    End Function
    Public Function function_set(ByRef paramlist() As Object) As Object

        ' Needs the name word plus at least one value word, otherwise -1.
        If UBound(paramlist) < 2 Then
            Return -1
        Else
            ' For a name like "count:2", SetLocalVar gets "count" with 2 as its third argument; a
            ' non-numeric part after the colon makes CShort throw.
            If paramlist(1) Like "*:*" Then
                ' set local var
                cChildAlias.SetLocalVar(Mid(paramlist(1), 1, InStr(paramlist(1), ":") - 1), cAlias.argJoiner(paramlist, " ", 3), CShort(Mid(paramlist(1), InStr(paramlist(1), ":") + 1)))
            End If
            ' This runs in every case, so "count:2" is also stored under the whole text "count:2"
            ' with 0. There is no Return here, so the caller gets Nothing.
            cChildAlias.SetLocalVar(CStr(paramlist(1)), cAlias.argJoiner(paramlist, " ", 3), 0)
        End If
    End Function
    Public Function function_ticks(ByRef paramlist() As Object) As Object
        ' Timer gives seconds since midnight as a Double with fractions, so it starts again from 0
        ' at midnight.
        Return Timer
    End Function

    '=======================================
    '
    '   GLOBAL VAR FUNCTIONS
    '
    '=======================================
    Public Function GetGlobalVar(ByRef strName As String) As String
        Dim i As Int16

        ' Linear scan from index 1; the first matching entry wins.
        For i = 1 To varCount
            If variables(i).name = strName Then
                GetGlobalVar = variables(i).Value
                Exit Function
            End If

        Next i

        ' A missing name and a name holding "" both give "", so callers cannot tell them apart.
        GetGlobalVar = ""
    End Function
    Private Sub AddGlobalVar(ByRef strName As String, ByRef strValue As String,
                            Optional ByRef tvType As Short = enumVarType.xString)

        varCount += 1

        ' Every add grows the array by exactly one slot, and ReDim Preserve copies the whole array
        ' each time.
        ReDim Preserve variables(varCount)
        variables(varCount).name = strName
        variables(varCount).Value = strValue
        variables(varCount).type = tvType
    End Sub
    Private Sub SetGlobalVar(ByRef strName As String, ByRef strValue As String)
        Dim i As Int16

        For i = 1 To varCount
            If variables(i).name = strName Then
                variables(i).Value = strValue
                Exit Sub
            End If
        Next i

        ' No match was found, so the name is appended with the default xString type.
        AddGlobalVar(strName, strValue)
    End Sub

    '====================================
    '
    ' SCRIPT FUNCTIONS
    '
    '====================================
    Public Sub dev_evalscript(ByRef script_id As Short)
        scripts(script_id).dev_evalaliases()
    End Sub
    ''' <summary>
    ''' Runs the first script routine of that name, else the built-in function_&lt;name&gt; with the same
    ''' word list (word 0 is the name), else gives "". An empty name (a blank or comment line) does
    ''' nothing.
    ''' </summary>
    Public Function ExecuteAlias(ByRef strAliasNameX As String, ByRef strParamList() As Object) As Object
        Dim i As Short
        Dim builtIn As Reflection.MethodInfo

        If strAliasNameX = "" Then Return ""
        For i = 1 To script_count
            ExecuteAlias = scripts(i).ExecuteAlias(strAliasNameX, strParamList)
            ' A script that found no routine of this name sets bExecuted to False, so its return
            ' value is overwritten by the next script or by the built-in path.
            If scripts(i).bExecuted Then Exit Function
        Next i

        ' IgnoreCase lets a script write "SET" or "Set" and still reach function_set.
        builtIn = Me.GetType().GetMethod("function_" & strAliasNameX, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
        If builtIn Is Nothing Then Return ""
        ' The word array is wrapped in a new array so that it arrives as the single paramlist
        ' argument.
        Return builtIn.Invoke(Me, New Object() {strParamList})
    End Function
    Public Function function_mypath(ByRef paramlist() As Object) As Object
        On Error Resume Next

        Return My.Application.Info.DirectoryPath
    End Function
    Public Sub LoadScript(ByRef script_id As Short, ByRef strFilename As String)
        ' NewScript must already have created slot script_id; passing Me lets each loaded routine
        ' call back into this engine.
        scripts(script_id).LoadScript(strFilename, Me)
    End Sub
    Public Sub NewScript()
        script_count += 1

        ReDim Preserve scripts(script_count)
        scripts(script_count) = New cScript
        ' The parent link lets the script reach this engine's built-ins and variables.
        scripts(script_count).parent = Me
    End Sub
    Public Function ScriptCount() As Short
        ScriptCount = script_count
    End Function
    Public Function function_cmp(ByRef paramlist() As Object) As Object
        On Error GoTo CompareError

        ' vbTextCompare ignores case, so "ABC" and "abc" give -1; script truth follows the VB
        ' convention of -1 for true and 0 for false.
        If StrComp(paramlist(1), paramlist(2), vbTextCompare) = 0 Then
            Return -1
        Else
            Return 0
        End If


' Reached only through an error, for example when fewer than three words make paramlist(2) out of
' range; the result is then the string "0".
CompareError:
        Return "0"
    End Function
    ''' <summary>
    ''' Deletes the file the first argument names (a removal script's remove "%filename%"), a read-only
    ''' one too. Gives -1 when it is gone, 0 when it could not be deleted or no file was named.
    ''' </summary>
    Public Function function_remove(ByRef paramlist() As Object) As Object
        On Error GoTo RemoveError

        ' Clearing the attributes first lets a read-only file be deleted, because File.Delete
        ' refuses read-only files.
        If System.IO.File.Exists(paramlist(1)) Then System.IO.File.SetAttributes(paramlist(1), IO.FileAttributes.Normal)
        ' File.Delete does not throw for a file that does not exist, so a missing file also yields
        ' -1.
        System.IO.File.Delete(paramlist(1))
        Return -1

RemoveError:
        Return 0
    End Function
    Public Function function_sendkeys(ByRef paramlist() As Object) As Object
        On Error GoTo ExecuteError

        Return True

ExecuteError:
        Return False
    End Function

End Class
