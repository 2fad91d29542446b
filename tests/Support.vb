Imports System.Runtime.CompilerServices

''' <summary>
''' What several tests share: the databases opened behind the engine's licence check (as LoadDataBase
''' would after its check), and the programs started as the suite starts them.
''' </summary>
Public Module Support

    ''' <summary>The suite's folder (bin/), where the tests run.</summary>
    Public ReadOnly App As String = My.Application.Info.DirectoryPath

    ''' <summary>
    ''' Opens the engine's dbConn and CuConn from its own connection strings, as LoadDataBase does once
    ''' its access key is accepted, after emptying the tables the tests write.
    ''' </summary>
    Public Sub OpenBehindCheck(ByVal engine As TEngine.cEngine32)
        engine.dbConn = New OleDb.OleDbConnection(engine.ca)
        engine.dbConn.Open()
        engine.CuConn = New OleDb.OleDbConnection(engine.cu)
        engine.CuConn.Open()
        For Each table As String In {"vdb_virus_collection_head", "vdb_virus_collection_detail", "url_tb", "firewall_virus", "virus_definitions_date"}
            Exec(engine.dbConn, "DELETE FROM " & table)
        Next
        For Each table As String In {"tblHistory", "tblUrlHistory", "tblLocate", "tblUSB"}
            Exec(engine.CuConn, "DELETE FROM " & table)
        Next
    End Sub

    ''' <summary>Runs one statement with its values bound to the "?" placeholders in order.</summary>
    Public Sub Exec(ByVal conn As OleDb.OleDbConnection, ByVal sql As String, ByVal ParamArray values() As Object)
        Dim cmd As New OleDb.OleDbCommand(sql, conn)
        For Each v As Object In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>The rows a query gives.</summary>
    Public Function Rows(ByVal conn As OleDb.OleDbConnection, ByVal sql As String) As DataRowCollection
        Dim adapter As New OleDb.OleDbDataAdapter With {.SelectCommand = New OleDb.OleDbCommand(sql, conn)}
        Dim ds As New DataSet
        adapter.Fill(ds)
        Return ds.Tables(0).Rows
    End Function

    ''' <summary>
    ''' Starts a program of the suite as run.sh does (bin/NAME, the Mono runtime under its name; MONO_IOMAP=all, TEMP), with the given extra
    ''' environment, e.g. TAV_WINDOWS.
    ''' </summary>
    Public Function StartProgram(ByVal name As String, ByVal arguments As String, ByVal ParamArray env() As String) As Process
        Dim info As New ProcessStartInfo(IO.Path.Combine(App, name), """" & IO.Path.Combine(App, name & ".exe") & """ " & arguments)
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("TEMP") = IO.Path.GetTempPath()
        For i As Integer = 0 To env.Length - 2 Step 2
            info.EnvironmentVariables(env(i)) = env(i + 1)
        Next
        Return Process.Start(info)
    End Function

    ''' <summary>Runs a program to its end (killing it after the timeout) and gives its exit code.</summary>
    Public Function RunProgram(ByVal name As String, ByVal arguments As String, ByVal timeoutMs As Integer, ByVal ParamArray env() As String) As Integer
        Using p As Process = StartProgram(name, arguments, env)
            If Not p.WaitForExit(timeoutMs) Then p.Kill() : p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>Runs the message loop for up to ms milliseconds, or until the condition holds.</summary>
    Public Function Pump(ByVal ms As Integer, Optional ByVal until As Func(Of Boolean) = Nothing) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            If until IsNot Nothing AndAlso until() Then Return True
            Threading.Thread.Sleep(10)
        End While
        Return until Is Nothing OrElse until()
    End Function

    ''' <summary>Raises a control's event as the user's mouse or drop would (its protected On... method).</summary>
    Public Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>The control's pixels as it draws itself now.</summary>
    Public Function Look(ByVal control As Control) As String
        Using picture As New Bitmap(control.Width, control.Height)
            control.DrawToBitmap(picture, control.ClientRectangle)
            Return String.Join(",", From x In Enumerable.Range(0, picture.Width), y In Enumerable.Range(0, picture.Height) Select picture.GetPixel(x, y).ToArgb())
        End Using
    End Function

End Module
