Imports System.IO

''' <summary>
''' The removal-script engine as cEngine32.RunningOneSolution drives it: the script written to a file with
''' PrintLine, a new cMain with one script that loads the file, and its routine "main" run with no
''' arguments.
''' </summary>
Public Class ScriptTests

    Private Shared Function RunMain(ByVal script As String) As Object
        Dim file As String = Path.GetTempFileName()
        Dim sc As New TEngine.cMain
        Dim aliasArgs(0) As Object
        Dim fileNumber As Integer = FreeFile()
        Try
            FileOpen(fileNumber, file, OpenMode.Output)
            PrintLine(fileNumber, script)
            FileClose(fileNumber)
            sc.NewScript()
            sc.LoadScript(1, file)
            Return sc.ExecuteAlias("main", aliasArgs)
        Finally
            IO.File.Delete(file)
        End Try
    End Function

    <Fact>
    Public Sub SetFormsAndReturn()
        Assert.Equal("hello world/two/5/00", RunMain("
alias main
  set x hello world
  set list:2 two
  [set y 5]
  init a b

  ` a comment line; the result joins the words after return
  return $x/[$list 2]/$y/$a$b
  set x never"))
    End Sub

    ''' <summary>Blocks one after another, an if inside a false branch, and a return from a branch.</summary>
    <Fact>
    Public Sub IfElseifElse()
        Assert.Equal("bd!", RunMain("
alias main
set n 2
if [cmp $n 1]
  set r a
elseif [cmp $n 2]
  set r b
else
  set r c
end if
if [cmp $n 1]
  set r ${r}x
else
  set r ${r}d
end if
if 0
  if 1
    set r ${r}wrong
  end if
elseif $n > 1
  return $r!
end if
return never"))
    End Sub

    ''' <summary>
    ''' A while with an if in its body, a while false at its first test (with a while in its body), an if
    ''' after them (with a while in its false branch), and a loop.
    ''' </summary>
    <Fact>
    Public Sub WhileAndLoop()
        Assert.Equal("3 two,123", RunMain("
alias main
set i 0
set s """"
while $i < 3
  set i [inc $i]
  if [cmp $i 2]
    set s ${s}two,
  end if
end while
while $i < 0
  while 1
  end while
  set s never
end while
if 0
  while 1
  end while
  set s ${s}wrong
end if
loop k 3
  set s ${s}$k
end loop
return $i $s"))
    End Sub

    ''' <summary>
    ''' A routine of the script called with arguments ($n, $n-, a missing one), nested built-in calls, the
    ''' eval built-in, and an unknown name, which gives "".
    ''' </summary>
    <Fact>
    Public Sub CallsAndArguments()
        Assert.Equal("cba b c/7//9", RunMain("
alias main
return [join a b c]/[inc [inc 1] 5]/[nothing here]/[eval (1 + 2) * 3]
event join extra words
return $3$2$1$4 $2-"))
    End Sub

    ''' <summary>
    ''' A removal script deletes the infected file through the remove built-in, from a path that the
    ''' engine has escaped and put in place of %filename% (here with the characters it escapes, and a
    ''' backslash as in the engine's paths).
    ''' </summary>
    <Fact>
    Public Sub RemovalScriptDeletesItsFile()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "tav script $1 #2 [3] %4% `5 ~6")
        Dim infected As String = folder & "\infected.exe"
        Dim other As String = Path.Combine(folder, "other.exe")
        Dim escaped As String = infected
        Directory.CreateDirectory(folder)
        Try
            File.WriteAllText(infected, "x")
            File.WriteAllText(other, "x")
            For Each c As Char In "\$#%`~[]"
                escaped = escaped.Replace(c, "\" & c)
            Next
            RunMain(Replace("
alias main
remove ""%filename%""
return done", "%filename%", escaped))
            Assert.False(File.Exists(infected))
            Assert.True(File.Exists(other))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
