' Helpers around the shared TEngine.cEngine32 instance. DBLOAD creates it, loads its database and
' settings, queries its services, and then SystemDetails reads the definition date and count from
' that database. The module also shows alert windows, ends processes by name and deletes files.
' One OleDb command, adapter and DataSet, held in module fields, serve both queries in
' SystemDetails.
Option Explicit On
Imports System.Runtime.InteropServices
Imports TEngine.cEngine32

Module mTAV
  Friend WithEvents Engine32 As TEngine.cEngine32
  Private ucmd As New OleDb.OleDbCommand
  Private uadp As New OleDb.OleDbDataAdapter
  Private udts As New DataSet
  Private uSQL As String
  Private selNobe As Integer
  Private selNobe2 As Integer
  Private TabON As String
  Public m_iActiveAlertWindows As Integer
  Private AlertWindow As frmAlertWindow
  ''' <summary>
  ''' Each call makes a new alert window, and the 50 ms sleep then blocks the calling thread.
  ''' </summary>
  Public Sub Masseges(ByVal massege As String, ByVal title As String, ByVal action As String)
    AlertWindow = New frmAlertWindow
    AlertWindow.Display(massege, title, action)
    System.Threading.Thread.Sleep(50)
  End Sub

  Public Sub SystemDetails()
    Dim nd_Indx As Integer
    ' The definitions are read only from a database the engine has opened; its access key keeps it
    ' shut otherwise.
    If Engine32.dbConn.State <> ConnectionState.Open Then Exit Sub
    uSQL = "SELECT * From virus_definitions_date;"
    ucmd.CommandText = uSQL
    ucmd.Connection = Engine32.dbConn
    uadp.SelectCommand = ucmd
    udts.Clear()
    uadp.Fill(udts)
    If udts.Tables(0).Rows.Count > 0 Then
      ' The last row gives the date; with 3 rows, index 2 is read.
      nd_Indx = udts.Tables(0).Rows.Count - 1
      With udts.Tables(0)
        ' A date that cannot be read is skipped; later errors are raised again.
        On Error Resume Next
        Engine32.DefinitionsDate = .Rows(nd_Indx).Item("vdf_date")
        On Error GoTo 0
      End With
    Else
    End If
    ' The same command, adapter and DataSet objects are reused for the second query after Dispose.
    udts.Dispose()
    uadp.Dispose()
    ucmd.Dispose()
    uSQL = "SELECT * From vdb_virus_collection_detail;"
    ucmd.CommandText = uSQL
    ucmd.Connection = Engine32.dbConn
    uadp.SelectCommand = ucmd
    udts.Clear()
    uadp.Fill(udts)
    If udts.Tables(0).Rows.Count > 0 Then
      ' The total is the number of detail rows; with none, TotalDefinitions keeps its earlier
      ' value.
      nd_Indx = udts.Tables(0).Rows.Count
      Engine32.TotalDefinitions = nd_Indx
    Else
    End If
    udts.Dispose()
    uadp.Dispose()
    ucmd.Dispose()
  End Sub
  Public Sub StopAllApps()
    Dim pr As Process() = Process.GetProcessesByName("TAVUS")
    Dim p As Process
    For Each p In pr
      p.Kill()
    Next
    pr = Process.GetProcessesByName("TAVUT")
    Dim p21 As Process
    For Each p21 In pr
      p21.Kill()
    Next
    pr = Process.GetProcessesByName("TAVRN")
    Dim p22 As Process
    For Each p22 In pr
      p22.Kill()
    Next
  End Sub
  Public Sub DBLOAD()
    Engine32 = New TEngine.cEngine32
    Engine32.LoadDataBase(Engine32.pw)
    ' An empty registry value under the OS name means no settings exist yet, so defaults are
    ' saved; otherwise the stored settings are read.
    If My.Computer.Registry.GetValue(Engine32.HKEYCU, Engine32.OSName, "") = "" Then
      Engine32.FirstSaveSetting()
    Else
      Engine32.ReadRegistrys()
    End If
    Engine32.GETUSBService()
    Engine32.GETTAVService()
    Engine32.GETRNTService()
    SystemDetails()
  End Sub

  Public Function NotNull(ByVal objStr As String) As String
    If objStr = vbNullString Then
      NotNull = ""
    Else
      NotNull = objStr
    End If
  End Function
  Public Sub IcoAssotion()
  End Sub
  ''' <summary>
  ''' Deletes without the recycle bin; an error jumps to 100 and is then ignored, as is a cancel by
  ''' the user.
  ''' </summary>
  Public Sub DeletePermantly(ByVal FilePath As String)
    On Error GoTo 100
    My.Computer.FileSystem.DeleteFile(FilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
100:
    If Err.Number Then
    End If
  End Sub
End Module
