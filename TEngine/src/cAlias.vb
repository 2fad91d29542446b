''' <summary>
''' Interprets a small line-based script language stored as numbered code lines. Lines are added
''' with AddCodeLine, and the routine's name and kind with SetInfo. Execute then steps a line
''' pointer from 1, handing each line to ExecuteLine, until it passes the last line or a return line
''' clears bGotoNextLine. ExecuteLine scans a line character by character into stack_calls: level 0
''' holds the line's own words, and each bracketed call opens a deeper level that, when closed, is
''' replaced in the enclosing word by a local-variable read or by the result of
''' rootEngine.ExecuteAlias. The line's first word then selects a keyword handler or an engine call.
''' The if, while and loop stacks, the local variables and currentLine persist between lines, so
''' control flow works only when lines run in order through Execute.
''' </summary>
Friend Class cAlias
	'Vars
        Public rootEngine As cMain
	
	'Types
	Private Enum enAliasType
		''' <summary>
		''' Kind of routine; dev_evalaliasx labels at_ALIAS as "Sub" and at_EVENT as "Event".
		''' </summary>
		at_ALIAS
		at_EVENT
	End Enum
	
	''' <summary>
	''' State of one open if. bTrueYet says whether the branch now being read runs. bNoEval is set
	''' once some branch has run, or when the enclosing branch is not running, so every later elseif
	''' and else is passed over.
	''' </summary>
	Private Structure typIf
		Dim bTrueYet As Boolean
		Dim bNoEval As Boolean
	End Structure
	
	''' <summary>
	''' State of one open while. iReturnLine is the while line itself, iLastLine is where a false
	''' test jumps (-1 before the first full pass), and bInit keeps both from being reset while the
	''' loop repeats.
	''' </summary>
	Private Structure typWhileLoop
		Dim bIsFalse As Boolean
		Dim iReturnLine As Short
		Dim iLastLine As Short
		Dim bInit As Boolean
	End Structure
	
	''' <summary>
	''' One open loop: current counts passes from 1, and end loop jumps back to linenum until
	''' current passes total.
	''' </summary>
	Private Structure typLoop
		Dim current As Integer
		Dim total As Integer
		Dim linenum As Short 'Return line
		Dim varname As String 'Loop variable name
	End Structure
	
	''' <summary>
	''' One nesting level of the line being parsed. Args holds its words, and ArgCount is the index
	''' of the word being built, one less than the word count. bQuote, toggled by a double quote,
	''' makes spaces part of the word instead of starting a new one.
	''' </summary>
	Private Structure typAliasCall
		Dim ArgCount As Short
		Dim Args() As Object
		Dim bQuote As Boolean
	End Structure
	
	Private Enum enumVarType
		xString
		xInteger
		xReal
	End Enum
	
	''' <summary>
	''' A local variable; Value is an array so "set name:2 text" can store element 2, while element
	''' 0 holds the plain value.
	''' </summary>
	Private Structure typVariable
		Dim name As String
		Dim Value() As String
		Dim type As enumVarType
	End Structure
	
	Private Enum varType_Renamed
		LOCAL_
		GLOBAL_
	End Enum
	
	'Consts
	Private Const BEGIN_FUNCTION As String = "["
	Private Const END_FUNCTION As String = "]"
	Private Const BEGIN_SGROUP As String = "("
	Private Const END_SGROUP As String = ")"
	''' <summary>
	''' A backquote ends parsing of the line. A # toggles bInComment, which carries over to later
	''' lines, so text between two # marks is skipped even across lines.
	''' </summary>
	Private Const COMMENT_CHAR As String = "`"
	Private Const COMMENT_ML_CHAR As String = "#"
	
	Private Const PARAM_DELIM As String = " "
	
	''' <summary>
	''' $ starts a local variable name and % a global one; either one followed by a number reads the
	''' routine's argument of that index instead.
	''' </summary>
	Private Const BEGIN_VARLOCAL As String = "$"
	Private Const BEGIN_VARGLOBAL As String = "%"
	
	''' <summary>
	''' The character after it is passed through GetEscapeChar. Because the comment check looks at
	''' the previous character, an escaped # neither opens nor closes a comment.
	''' </summary>
	Private Const ESCAPE_CHAR As String = "\"
	
	'Sub-specific Variables
	Private currentLine As Short
	
	''' <summary>
	''' Each count is the index of the innermost open entry, with 0 meaning none is open.
	''' </summary>
	Private stack_if() As typIf
	Private stack_ifcount As Short
	''' <summary>
	''' Execute recreates this array with a single entry 0 whose bIsFalse is False, and the
	''' innermost-while checks read that entry at top level.
	''' </summary>
	Private stack_while() As typWhileLoop
	Private stack_whilecount As Short
	Private stack_loop() As typLoop
	Private stack_loopcount As Short
	
	''' <summary>
	''' The routine's own arguments, copied in by CopyToArgs and read by GetVar for numbered
	''' variables such as $1.
	''' </summary>
	Private Args() As String
	Private ArgCount As Short
	
	''' <summary>
	''' 1 after a $ and 2 after a %; GetVar uses it to choose between local and global lookup.
	''' </summary>
	Private variableType As Short
	
	'Current "pseudo-multithreading" is done with these variables (To prevent Infinite blocks)
	Public bInComment As Boolean
	''' <summary>
	''' Cleared by a return line, which makes Execute stop after that line.
	''' </summary>
	Public bGotoNextLine As Boolean
	''' <summary>
	''' Result of the most recently executed line; Execute returns it.
	''' </summary>
	Public returnValue As String
	
	'ALIAS Information
	Private strName As String
	Private AliasType As enAliasType
	Private strExtraParams As String
	
	'ALIAS Variables
	Private variables() As typVariable
	Private varCount As Short '0 is not to be used (used for global variables)
	
	'ALIAS Code
	Private strCode() As String
	''' <summary>
	''' Number of code lines. strCode is filled from index 1, so Execute never reads index 0.
	''' </summary>
	Private intCodeLines As Short
	
	''' <summary>
	''' Level 0 holds the words of the current line; each [ pushes a level and each ] pops it.
	''' </summary>
	Private stack_calls() As typAliasCall
	Private stack_callcount As Short
	
	'Event Monitor Variables
	Private em_total As Short
	Private em_current As Short
	
	
	Public Sub AddCodeLine(ByRef strCodeLine As String)
		
		intCodeLines = intCodeLines + 1
		ReDim Preserve strCode(intCodeLines)
		
		strCode(intCodeLines) = strCodeLine
		
	End Sub
	
	''' <summary>
	''' Always appends, without checking for an existing name; SetLocalVar calls this only after
	''' finding no variable of that name. Only the element named by arrayElement is set, and lower
	''' elements stay Nothing.
	''' </summary>
	Private Sub AddLocalVar(ByRef strVarNameX As String, ByRef strValue As String, Optional ByRef arrayElement As Short = 0, Optional ByRef tvType As Short = 0)
		
		varCount = varCount + 1
		ReDim Preserve variables(varCount)
		variables(varCount).name = strVarNameX
		ReDim variables(varCount).Value(arrayElement)
		variables(varCount).Value(arrayElement) = strValue
		variables(varCount).type = enumVarType.xString
		
	End Sub
	
	''' <summary>
	''' Runs before every line, both in Execute and at the start of ExecuteLine, so words and
	''' nesting never carry from one line into the next.
	''' </summary>
	Private Sub CleanUp()
		On Error Resume Next
		
        ReDim stack_calls(0)
		stack_callcount = 0
        ReDim stack_calls(0).Args(0)
		stack_calls(0).ArgCount = 0
		
	End Sub

	''' <summary>
	''' cAlias is a class, so this makes the caller's newAliasClass variable refer to the same
	''' object as oldAliasClass; no state is copied.
	''' </summary>
	Public Sub CopyAlias(ByRef oldAliasClass As cAlias, ByRef newAliasClass As cAlias) 'Used as a thread passing class
		
		newAliasClass = oldAliasClass
		
	End Sub
	
	''' <summary>
	''' A paramlist whose upper bound is 0 counts as no arguments. Otherwise ArgCount is the element
	''' count, so a list with upper bound 2 gives Args(0) to Args(2) and ArgCount 3.
	''' </summary>
	Private Sub CopyToArgs(ByRef paramlist() As Object)
		Dim i As Short
		
		If UBound(paramlist) = 0 Then
			ReDim Args(0)
			ArgCount = 0
		Else
			ReDim Args(UBound(paramlist))
			ArgCount = UBound(paramlist) + 1
			
			For i = LBound(paramlist) To UBound(paramlist)
				Args(i) = paramlist(i)
			Next i
		End If
		
	End Sub
	
	''' <summary>
	''' Runs this routine through the engine under its own name, using strExtraParams split on
	''' spaces as the argument list. That list is filled only when the split gives two or more
	''' words; otherwise temp2 is passed as Nothing. It also assembles a listing of the name, type
	''' and numbered code lines in totalstring.
	''' </summary>
	Public Sub dev_evalaliasx()
        Dim i As Short = 1
		Dim totalstring As String
		Dim temp() As String
		Dim tempType As Object
		Dim temp2() As Object
		
		If AliasType = enAliasType.at_ALIAS Then tempType = "Sub"
		If AliasType = enAliasType.at_EVENT Then tempType = "Event"
		
		totalstring = "Sub Name:   " & strName & vbNewLine & "Sub Type:   " & tempType & vbNewLine & "Extra Params: " & strExtraParams & vbNewLine & vbNewLine
		
		For i = 1 To intCodeLines
			totalstring = totalstring & i & ":  " & strCode(i) & vbNewLine
		Next i
		
		temp = Split(strExtraParams, " ")
		If UBound(temp) > 0 Then
			ReDim temp2(UBound(temp))
			For i = LBound(temp) To UBound(temp)
				temp2(i) = temp(i)
			Next 
		End If
		
		rootEngine.ExecuteAlias(strName, temp2)
		
	End Sub
	
	Public Function Execute(ByRef paramlist() As Object) As String
		
		currentLine = 1
		bGotoNextLine = True
		bInComment = False
		
		CopyToArgs(paramlist)
		
		ReDim stack_while(0)
		
		Do 
			CleanUp()
			' A jump that leaves the pointer at 0 ends the run with an empty result.
			If currentLine = 0 Then Return ""
			
			returnValue = ExecuteLine(strCode(currentLine))
			
			' Handlers jump by rewriting currentLine, and this step still adds one. End while sets
			' it one before the while line so that line runs again; end loop sets it to the loop
			' line so the body runs next.
			If bGotoNextLine Then currentLine = currentLine + 1
			
		Loop Until currentLine > intCodeLines Or Not bGotoNextLine
		
		Execute = returnValue
		
	End Function
	
	
	''' <summary>
	''' Returns the words of a return line and "" for other lines that reach their handler; a line
	''' that leaves early through skip returns Nothing. Besides its result, it changes the shared
	''' stacks and may rewrite currentLine and bGotoNextLine.
	''' </summary>
	Public Function ExecuteLine(ByRef strLine As String) As Object
		Dim strLen As String
		Dim i As Short
		Dim Ch As String
        Dim lastCh As String
        Dim strVarName As String
        Dim routineReturn As String
		Dim isChar As Boolean
		Dim escapeChar As Boolean
        Dim bInVarName As Boolean
		Dim whileValue As Object
		Dim bSkipWhile As Boolean
		Dim ifValue As Object
		Dim elseifValue As Object
		Dim argIndex As Short
		
		strLen = Len(strLine)
		
		CleanUp()
		
		i = 1
		
		' While the innermost while is false, only lines starting with lowercase "end" are parsed,
		' and those starting with "while" other than its own, so the body is passed over until its
		' end line and a while inside it is opened (as false) before its end while closes it.
		If stack_whilecount <= UBound(stack_while) Then
			If stack_while(stack_whilecount).bIsFalse And Left(strLine, 3) <> "end" And (Left(strLine, 5) <> "while" Or currentLine = stack_while(stack_whilecount).iReturnLine) Then GoTo skip
		End If
		
		' Each character either extends the word being built at the innermost level, ends a word,
		' opens or closes a level, or goes into a pending variable name, which is resolved and
		' appended to the word when the name ends.
		Do Until i > strLen
			Ch = Mid(strLine, i, 1)
			
			If lastCh <> ESCAPE_CHAR Then
                If Ch = COMMENT_ML_CHAR Then
                    isChar = False
                    bInComment = Not bInComment
                End If
                ' Inside a comment every character is passed over, yet lastCh is still updated.
                If Me.bInComment Or Ch = COMMENT_ML_CHAR Then GoTo skipProcessing
			End If
			
			' The previous character was a backslash: any pending variable is resolved first, then
			' the mapped character is appended, so "\n" adds a new line.
			If escapeChar Then
				isChar = False
                If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
				
                strVarName = ""
                bInVarName = False
				
				stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetEscapeChar(Ch)
                escapeChar = False
				
			Else
				
				' The rest of the line is ignored. A pending name is resolved here with
				' GetLocalVar, because the jump goes past the flush that follows the loop.
				If Ch = COMMENT_CHAR Then
					
					isChar = False
                    If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetLocalVar(strVarName)
                    strVarName = ""
                    bInVarName = False
					
					GoTo evaluateLine
					
				End If
				
				Select Case Ch
					
                    ' A doubled backslash reaches the escape branch with the second one, which
                    ' GetEscapeChar returns unchanged, giving one literal backslash.
                    Case ESCAPE_CHAR
                        isChar = False
                        If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                        strVarName = ""
                        bInVarName = False

                        If escapeChar Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & ESCAPE_CHAR

                        escapeChar = True

                    ' Opens a nested call with one empty word; in "say [add 1 2] ok" the words
                    ' add, 1 and 2 are gathered at level 1.
                    Case BEGIN_FUNCTION 'Begin New Call!
                        isChar = False
                        If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                        strVarName = ""
                        bInVarName = False

                        stack_callcount = stack_callcount + 1
                        ReDim Preserve stack_calls(stack_callcount)

                        ReDim stack_calls(stack_callcount).Args(0)
                        stack_calls(stack_callcount).ArgCount = 0
                    ' A ] with no open call is ignored. Otherwise the level's first word decides:
                    ' a name starting with $ reads a local variable with the second word as the
                    ' element, so "[$a 2]" gives element 2 of a and "[$a]" gives "". Any other
                    ' name runs through the engine with the level's full word list, name included.
                    Case END_FUNCTION 'End Call
                        isChar = False
                        If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                        strVarName = ""
                        bInVarName = False
                        If stack_callcount = 0 Then GoTo skipProcessing

                        If Left(CStr(stack_calls(stack_callcount).Args(0)), 1) = BEGIN_VARLOCAL Then 'If variable, get it!
                            If stack_calls(stack_callcount).ArgCount < 1 Then
                                routineReturn = ""
                            Else
                                routineReturn = GetLocalVar(Mid(CStr(stack_calls(stack_callcount).Args(0)), 2), stack_calls(stack_callcount).Args(1))
                            End If
                        Else 'If not variable, call sub!
                            rootEngine.cChildAlias = Me
                            routineReturn = rootEngine.ExecuteAlias(stack_calls(stack_callcount).Args(0), stack_calls(stack_callcount).Args)
                        End If

                        stack_calls(stack_callcount).ArgCount = 0
                        stack_callcount = stack_callcount - 1
                        ' The result is appended to the word being built one level out, so "x[f]y"
                        ' forms a single word with f's result between x and y.
                        stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & routineReturn


                    ' Outside quotes a space starts a new word, so two spaces in a row leave an
                    ' empty word between them; inside quotes the space is kept in the word.
                    Case " " 'Current Char is Space!
                        If isChar Then GoTo skipProcessing
                        If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                        strVarName = ""
                        bInVarName = False
                        If stack_calls(stack_callcount).bQuote Then
                            stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & " "
                        Else
                            stack_calls(stack_callcount).ArgCount = stack_calls(stack_callcount).ArgCount + 1
                            ReDim Preserve stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount)
                        End If
                    ' The quote mark itself is not kept, and each nesting level has its own quote
                    ' state.
                    Case """" 'Current Char is ""!
                        isChar = False
                        stack_calls(stack_callcount).bQuote = Not stack_calls(stack_callcount).bQuote
                    ' Right after [, the $ is kept in the word so the closing ] treats the call as
                    ' a variable read. Elsewhere it ends any pending name and starts a new local
                    ' one, so "$a$b" gives the two values run together.
                    Case BEGIN_VARLOCAL 'Current Char is single var def
                        isChar = False
                        If lastCh = BEGIN_FUNCTION Then
                            stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & "$"
                        Else
                            If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                            strVarName = ""
                            bInVarName = False
                            variableType = 1
                            bInVarName = True
                            strVarName = ""
                        End If
                    Case BEGIN_VARGLOBAL 'Current Char is Global Var!
                        isChar = False
                        ' For "%1", GetVar still reads argument 1, because numbers are checked
                        ' before the lookup kind.
                        variableType = 2
                        bInVarName = True
                        strVarName = ""
                    Case Else 'Current Char is anything else!
                        isChar = False
                        ' Inside a name, the listed punctuation ends the name and is kept after
                        ' its value, so "$name." gives the value and then a period. } and > close
                        ' a {...} or <...> name, and anything else, such as digits or -, extends
                        ' it, as in "$2-".
                        If bInVarName Then
                            Select Case Ch
                                Case "?", ",", ".", "/", "!", "@" 'These are OK chars! (Add when necessary!)
                                    stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                                    strVarName = ""
                                    bInVarName = False
                                    stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & Ch
                                Case "}", ">" 'These are end chars for multi-word variables!
                                    strVarName = strVarName & Ch
                                    stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
                                    strVarName = ""
                                    bInVarName = False
                                Case Else
                                    strVarName = strVarName & Ch
                            End Select
                            
                        Else
                            stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & Ch
                        End If

                End Select

            End If

skipProcessing:
			
			lastCh = Ch
			i = i + 1
			
		Loop
		
        ' A name still pending at line end is resolved here; a lone $ at the end adds nothing.
        If strVarName <> "" Then
            If bInVarName Then stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) = stack_calls(stack_callcount).Args(stack_calls(stack_callcount).ArgCount) & GetVar(strVarName)
            strVarName = ""
            bInVarName = False
        End If
		
evaluateLine:
		
		' The first word selects the handler; it is compared in lower case for every keyword
		' except end.
		If LCase(stack_calls(0).Args(0)) = "return" Then
            If UBound(stack_while) >= stack_whilecount Then
                If stack_while(stack_whilecount).bIsFalse Then GoTo skip
            End If
            If stack_ifcount > 0 Then
                If Not stack_if(stack_ifcount).bTrueYet Then GoTo skip
            End If
            ExecuteLine = argJoiner(stack_calls(0).Args, " ", 2)
            bGotoNextLine = False
		Else
			If LCase(stack_calls(0).Args(0)) = "set" Then 'Set Local Variable
                If UBound(stack_while) >= stack_whilecount Then
                    If stack_while(stack_whilecount).bIsFalse Then GoTo skip
                End If
                If stack_ifcount > 0 Then
                    If Not stack_if(stack_ifcount).bTrueYet Then GoTo skip
                End If
                If UBound(stack_calls(0).Args) < 2 Then GoTo skip
                ' "set msg hello world" stores "hello world" in msg, and "set a:2 x" stores x in
                ' element 2 of a, the text after the colon being taken as the element number.
                If CStr(stack_calls(0).Args(1)) Like "*:*" Then
                    SetLocalVar(Mid(CStr(stack_calls(0).Args(1)), 1, InStr(CStr(stack_calls(0).Args(1)), ":") - 1), argJoiner(stack_calls(0).Args, " ", 3), Mid(CStr(stack_calls(0).Args(1)), InStr(CStr(stack_calls(0).Args(1)), ":") + 1))
                Else
                    SetLocalVar(stack_calls(0).Args(1), argJoiner(stack_calls(0).Args, " ", 3))
                End If
            ElseIf LCase(stack_calls(0).Args(0)) = "while" Then
                ' In a false while or a false if branch the while is opened as false, so that its
                ' end while closes it and not an enclosing while.
                bSkipWhile = False
                If stack_whilecount <= UBound(stack_while) Then
                    If stack_while(stack_whilecount).bIsFalse Then bSkipWhile = True
                End If
                If stack_ifcount > 0 Then
                    If Not stack_if(stack_ifcount).bTrueYet Then bSkipWhile = True
                End If
                If UBound(stack_calls(0).Args) < 1 Then GoTo skip

                ' Each pass over the while line pushes a level, and end while pops it before
                ' jumping back, so a repeating loop does not grow the count.
                stack_whilecount = stack_whilecount + 1

                If stack_whilecount > UBound(stack_while) Then
                    ReDim Preserve stack_while(stack_whilecount)
                End If

                If Not stack_while(stack_whilecount).bInit Then
                    stack_while(stack_whilecount).iReturnLine = currentLine
                    ' False at its first test, it goes on to its body, passed over up to end while.
                    stack_while(stack_whilecount).iLastLine = -1
                    stack_while(stack_whilecount).bInit = True
                    stack_while(stack_whilecount).bIsFalse = False
                End If

                ' A forced 0 makes a skipped while false at once.
                If bSkipWhile Then whileValue = 0 Else whileValue = evaluator(argJoiner(stack_calls(0).Args, " ", 2))

                If whileValue <> 0 Then
                    stack_while(stack_whilecount).bIsFalse = False
                    stack_while(stack_whilecount).iReturnLine = currentLine
                Else
                    stack_while(stack_whilecount).bIsFalse = True
                    ' After a full pass, end while has left iLastLine at the line before the
                    ' while. A false test jumps there, and Execute's step lands on the while line
                    ' again; the check at the top of ExecuteLine now passes over that line and the
                    ' body, down to end while.
                    If stack_while(stack_whilecount).iLastLine <> -1 Then
                        currentLine = stack_while(stack_whilecount).iLastLine
                        GoTo skip
                    End If
                End If

            ElseIf LCase(stack_calls(0).Args(0)) = "loop" Then
                If UBound(stack_while) >= stack_whilecount Then
                    If stack_while(stack_whilecount).bIsFalse Then GoTo skip
                End If
                If stack_ifcount > 0 Then
                    If Not stack_if(stack_ifcount).bTrueYet Then GoTo skip
                End If
                If UBound(stack_calls(0).Args) < 2 Then GoTo skip

                ' "loop i 3" sets i to 1 and runs the body with i at 1, 2 and 3. The body always
                ' runs at least once, since the count is compared only at end loop, so "loop i 0"
                ' still runs it with i at 1.
                stack_loopcount = stack_loopcount + 1
                ReDim Preserve stack_loop(stack_loopcount)

                stack_loop(stack_loopcount).current = 1
                stack_loop(stack_loopcount).total = stack_calls(0).Args(2)
                stack_loop(stack_loopcount).linenum = currentLine
                stack_loop(stack_loopcount).varname = stack_calls(0).Args(1)

                SetLocalVar(stack_loop(stack_loopcount).varname, "1")


            ElseIf LCase(stack_calls(0).Args(0)) = "if" Then 'If
                If UBound(stack_while) >= stack_whilecount Then
                    If stack_while(stack_whilecount).bIsFalse Then GoTo skip
                End If
                If UBound(stack_calls(0).Args) < 1 Then GoTo skip

                ' No check of the enclosing if is made here. An if met in a non-running branch is
                ' still pushed, marked bNoEval, so each end if pops exactly its own if.
                stack_ifcount = stack_ifcount + 1
                ReDim Preserve stack_if(stack_ifcount)
                ' The entry may hold an earlier if's state. Inside a branch that does not run, none
                ' of this if's branches run either.
                stack_if(stack_ifcount).bNoEval = stack_ifcount > 1 AndAlso Not stack_if(stack_ifcount - 1).bTrueYet

                ifValue = evaluator(argJoiner(stack_calls(0).Args, " ", 2))

                If ifValue = 0 Or stack_if(stack_ifcount).bNoEval Then
                    stack_if(stack_ifcount).bTrueYet = False
                Else
                    stack_if(stack_ifcount).bTrueYet = True
                End If


			ElseIf LCase(stack_calls(0).Args(0)) = "elseif" Then
                If UBound(stack_while) >= stack_whilecount Then
                    If stack_while(stack_whilecount).bIsFalse Then GoTo skip
                End If
                If stack_if(stack_ifcount).bNoEval Then GoTo skip
                ' Once a branch has run, the first elseif or else after it sets bNoEval, so no
                ' later branch can run. With "if 0", "elseif 1", "else", the elseif branch runs
                ' and the else branch does not.
                If stack_if(stack_ifcount).bTrueYet Then
                    stack_if(stack_ifcount).bTrueYet = False
                    stack_if(stack_ifcount).bNoEval = True
                    GoTo skip
                Else
                    If UBound(stack_calls(0).Args) < 1 Then GoTo skip

                    elseifValue = evaluator(argJoiner(stack_calls(0).Args, " ", 2))

                    If elseifValue = 0 Then
                        stack_if(stack_ifcount).bTrueYet = False
                    Else
                        stack_if(stack_ifcount).bTrueYet = True
                    End If
                End If


			ElseIf LCase(stack_calls(0).Args(0)) = "else" Then
                If UBound(stack_while) >= stack_whilecount Then
                    If stack_while(stack_whilecount).bIsFalse Then GoTo skip
                End If
                ' An else branch runs only when no earlier branch ran and the enclosing branch is
                ' running.
                If stack_if(stack_ifcount).bNoEval Then GoTo skip
                If stack_if(stack_ifcount).bTrueYet Then
                    stack_if(stack_ifcount).bTrueYet = False
                    stack_if(stack_ifcount).bNoEval = True
                    GoTo skip
                Else
                    stack_if(stack_ifcount).bTrueYet = True
                End If


            ElseIf LCase(stack_calls(0).Args(0)) = "init" Then
                ' Names are appended without a duplicate check. Because lookups stop at the first
                ' match, running init on an existing name leaves its earlier value in effect. At
                ' level 0 ArgCount is the index of the last name.
                For argIndex = 1 To stack_calls(0).ArgCount
                    AddLocalVar(stack_calls(0).Args(argIndex), "0")
                Next 

			ElseIf stack_calls(0).Args(0) = "end" Then
                ' Unlike the other keywords, this one is matched case-sensitively; "end" with no
                ' second word is ignored.
                If stack_calls(0).ArgCount < 1 Then GoTo skip
                ' In the body of a false while only the end while counts.
                If UBound(stack_while) >= stack_whilecount AndAlso stack_while(stack_whilecount).bIsFalse AndAlso LCase(stack_calls(0).Args(1)) <> "while" Then GoTo skip
                Select Case LCase(stack_calls(0).Args(1))
                    Case "loop"
                        If stack_ifcount > 0 Then
                            If Not stack_if(stack_ifcount).bTrueYet Then GoTo skip
                        End If

                        ' Past total, the loop is popped; otherwise currentLine goes back to the
                        ' loop line, so Execute's step starts the body again.
                        stack_loop(stack_loopcount).current = stack_loop(stack_loopcount).current + 1

                        If stack_loop(stack_loopcount).current > stack_loop(stack_loopcount).total Then
                            stack_loopcount = stack_loopcount - 1
                        Else
                            currentLine = stack_loop(stack_loopcount).linenum
                        End If

                        SetLocalVar(stack_loop(stack_loopcount).varname, stack_loop(stack_loopcount).current)
                    Case "if"
                        ' Pops without further checks, matching the push that every if line
                        ' outside a false while makes.
                        stack_ifcount = stack_ifcount - 1
                    Case "while"
                        ' After a false test the while is done: its entry is cleared so a later
                        ' arrival at the while line starts afresh, and execution goes on after end
                        ' while.
                        If stack_while(stack_whilecount).bIsFalse Then
                            stack_while(stack_whilecount).bInit = False
                            stack_while(stack_whilecount).bIsFalse = False
                            stack_whilecount = stack_whilecount - 1
                            stack_while(stack_whilecount).iLastLine = -1
                        Else
                            ' After a true pass the level is popped and the pointer set one before
                            ' the while line, so the condition is tested again; that value also
                            ' becomes iLastLine for the false exit.
                            stack_whilecount = stack_whilecount - 1
                            currentLine = stack_while(stack_whilecount + 1).iReturnLine - 1
                            stack_while(stack_whilecount + 1).iLastLine = currentLine
                        End If

                End Select


            Else
                If stack_ifcount > 0 Then
                    If Not stack_if(stack_ifcount).bTrueYet Then GoTo skip
                End If
                If UBound(stack_while) >= stack_whilecount Then
                    If stack_while(stack_whilecount).bIsFalse Then GoTo skip
                End If
                ' Any other first word is a routine call through the engine with the line's full
                ' word list; its result is discarded.
                rootEngine.ExecuteAlias(stack_calls(0).Args(0), stack_calls(0).Args)
			End If
			
			ExecuteLine = ""
		End If

skip:

	End Function
	
	''' <summary>
	''' Maps the character after a backslash: n and t give a new line and a tab, s a double quote
	''' and p a percent sign. A few other letters and digits give fixed control characters, and
	''' anything else gives itself, so "\[" gives a literal [.
	''' </summary>
	Private Function GetEscapeChar(ByRef strChar As String) As String
		
		Select Case strChar
			Case "n"
				GetEscapeChar = vbNewLine
			Case "t"
				GetEscapeChar = vbTab
			Case "0"
				GetEscapeChar = vbNullChar
			Case "1"
				GetEscapeChar = ChrW(1)
			Case "c"
				GetEscapeChar = ChrW(3)
			Case "r"
				GetEscapeChar = ChrW(22)
			Case "b"
				GetEscapeChar = ChrW(2)
			Case "u"
				GetEscapeChar = ChrW(31)
			Case "s"
				GetEscapeChar = """"
			Case "p"
				GetEscapeChar = "%"
			Case Else
				GetEscapeChar = strChar
		End Select
		
	End Function
	
	''' <summary>
	''' Scans from entry 1 and stops at the first matching name, so with duplicates the earliest
	''' entry wins. An unknown name or an element past the end gives "", and an element below an
	''' assigned one that was never set comes back as Nothing.
	''' </summary>
	Public Function GetLocalVar(ByRef strVarName As String, Optional ByRef arrayElement As Short = 0) As String
		
		Dim i As Short
		
		For i = 1 To varCount
			If variables(i).name = strVarName Then
				If arrayElement > UBound(variables(i).Value) Then
					GetLocalVar = ""
				Else
					GetLocalVar = variables(i).Value(arrayElement)
				End If
				Exit Function
			End If
		Next 
		
		GetLocalVar = ""
		
	End Function
	
	''' <summary>
	''' The words from the 1-based position start to the last, joined by the delimiter; "" when start
	''' lies past the last word. "return a b" gives "a b" from 2, and "$2-" gives arguments 2 onward.
	''' </summary>
	Friend Shared Function argJoiner(ByVal words() As Object, ByVal delimiter As String, ByVal start As Short) As String
		Dim i As Short
		
		argJoiner = ""
		' words is 0-based and start is 1-based, so the scan starts at start - 1; a delimiter goes
		' before every word but the first.
		For i = start - 1 To UBound(words)
			If i > start - 1 Then argJoiner = argJoiner & delimiter
			argJoiner = argJoiner & words(i)
		Next i
		
	End Function
	
	''' <summary>
	''' The number a condition's text stands for; non-zero is true. The text is an expression of
	''' numbers, comparisons, AND/OR/NOT and parentheses (DataTable's expression syntax), so
	''' "while $i < 3" works as well as the -1/0 of "[cmp $a b]". Other text gives its Val.
	''' </summary>
	Friend Shared Function evaluator(ByVal expression As String) As Double
		
		Try
			' CDbl turns a Boolean result into -1 or 0, so "2 < 3" gives -1.
			Return CDbl(New DataTable().Compute(expression, ""))
		Catch
			' Text that Compute cannot evaluate falls back to Val, which reads the leading number:
			' "12abc" gives 12, and "abc" gives 0, which is false.
			Return Val(expression)
		End Try
		
	End Function
	
	Public Function GetName() As String
		
		GetName = strName
		
	End Function
	
	''' <summary>
	''' Braces or angle brackets around the name are stripped; since strVarName is ByRef, this also
	''' changes the caller's copy, which callers clear right after. "N-" with N numeric joins the
	''' arguments from N on, so with Args f, a, b, c, "2-" gives "b c". A plain number N gives
	''' Args(N) when N is below ArgCount, else "". Other names go to the local list or to the
	''' engine's globals according to variableType.
	''' </summary>
	Private Function GetVar(ByRef strVarName As String) As String
		
		If (Left(strVarName, 1) = "{" And Right(strVarName, 1) = "}") Or (Left(strVarName, 1) = "<" And Right(strVarName, 1) = ">") Then
			strVarName = Mid(strVarName, 2, Len(strVarName) - 2)
		End If
		
		Select Case Right(strVarName, 1)
			Case "-"
				If IsNumeric(Left(strVarName, Len(strVarName) - 1)) Then
					GetVar = argJoiner(Args, " ", Left(strVarName, Len(strVarName) - 1) + 1)
					Exit Function
				End If
		End Select
		
		If IsNumeric(strVarName) Then
			If Val(strVarName) >= ArgCount Then
				GetVar = ""
			Else
				GetVar = Args(strVarName)
			End If
		Else
			If variableType = 1 Then
				GetVar = GetLocalVar(strVarName)
			Else
				GetVar = rootEngine.GetGlobalVar(strVarName)
			End If
		End If
		
	End Function
	
	''' <summary>
	''' The kind is given as a number following enAliasType's order: 0 for an alias and 1 for an
	''' event.
	''' </summary>
	Public Sub SetInfo(ByRef strtheName As String, ByRef at As Short, ByRef strtheExtraParams As String)
		
		strName = strtheName
		AliasType = at
		strExtraParams = strtheExtraParams
		
	End Sub
	
	''' <summary>
	''' Updates the first entry with the name, growing its element array when needed, so "set a:2 x"
	''' on a variable holding only element 0 makes elements 0 to 2 and sets element 2. With no such
	''' name, it adds one through AddLocalVar.
	''' </summary>
	Public Sub SetLocalVar(ByRef strVarName As String, ByRef strValue As String, Optional ByRef arrayElement As Short = 0)
		
		Dim i As Short
		
		For i = 1 To varCount
			If variables(i).name = strVarName Then
				If arrayElement > UBound(variables(i).Value) Then
					ReDim Preserve variables(i).Value(arrayElement)
				End If
				
				variables(i).Value(arrayElement) = strValue
				Exit Sub
			End If
		Next 
		
		AddLocalVar(strVarName, strValue, arrayElement)
		
	End Sub
End Class
