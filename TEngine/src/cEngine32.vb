Imports System.Security.Cryptography
Imports System.Threading
Imports System.Text
Imports SHDocVw
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Security
Imports System.Reflection
Imports System.Resources
''' <summary>
''' Runs the scanning side of the application: it keeps its settings in the registry, opens two Jet
''' databases, matches files against virus records by MD5 hash or by text patterns, and matches URLs
''' by host against a list. A file match plays a sound, applies the record's default action through
''' QuarantineFile or RunningOneSolution, and raises onVirusFound. A URL match raises onUrlBlock,
''' which this class also handles itself by logging the visit and sending the browser to a local
''' error page. Each scan call first passes pw to LoadDataBase, whose key check gates the quarantine
''' routines. Quarantine steps hand back the path they wrote through the shared NewQuarintFile
''' field.
''' </summary>
Public Class cEngine32
    ''' <summary>
    ''' Connection string for the definitions database; dbConn opens it, and the virus queries and
    ''' the url_tb lookup run on it.
    ''' </summary>
    Public ca As String
    ''' <summary>
    ''' Connection string for the database CuConn opens, which receives the history rows inserted by
    ''' cEngine32_onUrlBlock.
    ''' </summary>
    Public cu As String
    ''' <summary>
    ''' Raised once per detection by CekOneFile and CekOneLNK; the cFileInfo carries the action
    ''' taken and the paths involved.
    ''' </summary>
    Public Event onVirusFound(ByRef nFileName As String, ByVal nFileInfo As cFileInfo)
    ''' <summary>
    ''' Raised by CekOneURL for any url_tb match, whatever its access value; cEngine32_onUrlBlock in
    ''' this class handles it as well.
    ''' </summary>
    Public Event onUrlBlock(ByRef nUrl As String, ByRef nUrlInfo As cUrlInfo)
    ''' <summary>
    ''' Raised with a message when quarantine, restore or sound playback fails, in place of an
    ''' exception.
    ''' </summary>
    Public Event onEngineError(ByRef nstr As String)
    Private PFpage As cPaging
    ''' <summary>
    ''' Fixed in the constructor from PFpage.isMeAvailabe(); True makes the pattern search in
    ''' CekOneFile use NewisFileInfected through PFpage, False the built-in isFileInfected.
    ''' </summary>
    Private PFPageUse As Boolean
    Private StorPacking As String
    ''' <summary>
    ''' The key last given to LoadDataBase and whether it matched; dlllok False makes QuarantineShow
    ''' and ZipVirusVault return at once.
    ''' </summary>
    Private dlllpw As String
    Private dlllok As Boolean
    Private satellite_assembly As Assembly
    Private resource_manager As ResourceManager
#Region "Variables"
    ''Path
    Private spath As String
    ''' <summary>
    ''' Log files written by onScanLog and onURLBlockLog; onLog writes to the general log path
    ''' above.
    ''' </summary>
    Private sLpath As String
    Private sURLBlockpath As String
    Private sFileBlockpath As String
    ''System-------------------------------------------------------
    Public OSName As String
    ''' <summary>
    ''' Passed as the key name to Registry.GetValue and SetValue, which need the hive name at the
    ''' start of the path.
    ''' </summary>
    Public HKEYCU As String
    ''' <summary>The registry key of the settings, which HKEYCU names.</summary>
    Public Const SettingsKey As String = "HKEY_CURRENT_USER\Software\TAV"
    ''Behavior
    Public SBehChange As Boolean
    ''' <summary>
    ''' SBehChange through SBehvoerOK are only read, by ReadRegistrys with False as the default;
    ''' FirstSaveSetting does not write them.
    ''' </summary>
    Public SBehCreate As Boolean
    Public SBehDelete As Boolean
    Public SBehRename As Boolean
    Public SBehvoerOK As Boolean
    ' ''''URLScan
    Public URLScannerON As Boolean
    ''' <summary>
    ''' Together with URLScannerON, set by the GET...Service methods: True when the helper process
    ''' runs or its Enable setting is on.
    ''' </summary>
    Public USBScannerON As Boolean
    Public RNTScannerON As Boolean

    Public nProgreaaVal As Long
    Public nTotalFilesVal As Long

    ''---------------------------------------------------------------
    ''Local Maskine--------------------------------------------------
    Public AutomaticallyStart As Boolean
    ''' <summary>
    ''' These mirror registry values of the same names; FirstSaveSetting writes the defaults and
    ''' ReadRegistrys reloads them, so a value stored by another process shows up at the next
    ''' ReadRegistrys call.
    ''' </summary>
    Public EnableSound As Boolean
    Public EnableUnpack As Boolean
    Public EnableRNTScan As Boolean
    Public EnableUSBScan As Boolean
    Public AutoPlugScan As Boolean
    Public AutoINFRemove As Boolean
    Public AutoExplore As Boolean
    Public EnableURLScan As Boolean

    ''' <summary>
    ''' Quoted command lines that start the helper programs, built by StartCommand; myt is also the
    ''' command behind the shell menu entries.
    ''' </summary>
    Public myt As String
    Public myturl As String
    Public mytUSB As String
    Public mytRNT As String
    Public mytos As String
    ''' <summary>
    ''' The program registered under the Run key, so that it starts at each logon.
    ''' </summary>
    Public OSPath As String
    ''Local Database-------------------------------------------------
    Public dbConn As New OleDb.OleDbConnection
    ''' <summary>
    ''' dbConn serves the definition queries and is closed by CloseScanHandle; CuConn serves the
    ''' history inserts and is closed and reopened only by LoadDataBase.
    ''' </summary>
    Public CuConn As New OleDb.OleDbConnection
#End Region

#Region "Variables"
    ''' <summary>
    ''' Both are '|'-separated lists kept in the registry, e.g. "Explorer|Firefox" and ".zip|.rar".
    ''' </summary>
    Public URLBrowsers As String
    Public UnpackFormats As String
    Public DefinitionsDate As Date
    Public TotalDefinitions As Integer
    Public SystemVersion As String
    Public SearchEngine As String
    Public URLEngine As String
    Public RuntimeEngine As String
    ''' <summary>
    ''' Key passed to LoadDataBase by each scan method; unless it matches the key LoadDataBase
    ''' checks, no connection is reopened.
    ''' </summary>
    Public pw As String
#End Region

    ''' <summary>
    ''' Path of the last file written by ZipVirusVault, QuarantineFile or RunningOneSolution;
    ''' CekOneFile reads it straight after those calls to fill VirusPakin or BackUpZip.
    ''' </summary>
    Private NewQuarintFile As String
  
    ''' <summary>
    ''' Keys under HKEY_CLASSES_ROOT: "*" adds the entry to every file type, "Drive" and "Directory"
    ''' to drives and folders; the default value of the "command" subkey is the line Explorer runs.
    ''' </summary>
    Const MenuName = "*\shell\TAVG"
    Public Const Command = MenuName + "\command"

    Const MenuName2 = "Drive\shell\TAVG"
    Public Const Command2 = MenuName2 + "\command"

    Const MenuName3 = "Directory\shell\TAVG"
    Public Const Command3 = MenuName3 + "\command"
  
    ''Help-----------------
    Public SystemQuarantine As String
    Public SystemZipQuarantine As String
    Public HelpFile As String
    Public HelpWeb As String
    Public HelpDonate As String
    Public HelpUpdate As String
    Private ManufactutePath As String
    Private ManufactutePathx86 As String
    ''' <summary>
    ''' Sets the engine's paths and names from the application folder: the settings key, the commands
    ''' that start the other programs, the quarantine folders, logs, help pages and databases.
    ''' </summary>
    Public Sub New()
        Dim app As String = My.Application.Info.DirectoryPath
        HKEYCU = SettingsKey
        OSName = "TAV"
        OSPath = app & "\ELVILOR.exe"
        myt = StartCommand(app, "TAVST")
        myturl = StartCommand(app, "TAVUS")
        mytUSB = StartCommand(app, "TAVUT")
        mytRNT = StartCommand(app, "TAVRN")
        SystemQuarantine = app & "\Quarantine"
        SystemZipQuarantine = app & "\ZipQuarantine"
        spath = app & "\TAV.log"
        sLpath = app & "\Scan.log"
        sURLBlockpath = app & "\UrlBlock.log"
        HelpFile = app & "\Help\Help.html"
        HelpWeb = app & "\Help\Web.html"
        HelpDonate = app & "\Help\Donate.html"
        HelpUpdate = app & "\Help\Update.html"
        ' |DataDirectory| is resolved from the application domain's DataDirectory setting, which
        ' for a desktop program defaults to the application folder.
        ca = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\TAVM.tsf;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
        cu = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\TAVU.tsf;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
        PFpage = New cPaging
        ' Fixed here for the object's life; it selects the pattern search routine in CekOneFile.
        PFPageUse = PFpage.isMeAvailabe()
        ' Versions shown for the parts; FileVersion gives "" for a part that is not present.
        SystemVersion = GetType(cEngine32).Assembly.GetName().Version.ToString()
        SearchEngine = FileVersion(app & "\TScanner.dll")
        URLEngine = FileVersion(app & "\TAVUS.exe")
        RuntimeEngine = FileVersion(app & "\TAVRN.exe")
    End Sub

    ''' <summary>
    ''' The command that starts a program of the application folder. Under Mono it is run by the
    ''' copy of the runtime that the build puts beside it under its name, so that the process keeps it.
    ''' </summary>
    Private Shared Function StartCommand(ByVal app As String, ByVal name As String) As String
        ' Mono.Runtime is a type that only the Mono runtime defines, so its absence means .NET,
        ' where the quoted exe path is run directly, e.g. "C:\T\TAVST.exe" with its quotes.
        If Type.GetType("Mono.Runtime") Is Nothing Then Return """" & app & "\" & name & ".exe"""
        ' Under Mono, two quoted paths with forward slashes: the runtime copy named after the
        ' program, then the exe it runs.
        Return """" & app & "/" & name & """ """ & app & "/" & name & ".exe"""
    End Function

    ''' <summary>
    ''' Reads the version from the file's .NET assembly manifest; a missing file gives an empty
    ''' string.
    ''' </summary>
    Private Shared Function FileVersion(ByVal file As String) As String
        If Not IO.File.Exists(file) Then Return ""
        Return AssemblyName.GetAssemblyName(file).Version.ToString()
    End Function

    Sub VisiteNow()
        ' A failure to open the page, such as no handler for .html files, is ignored.
        On Error Resume Next
        System.Diagnostics.Process.Start(HelpWeb)
    End Sub
    Sub Donate()
        On Error Resume Next
        System.Diagnostics.Process.Start(HelpDonate)
    End Sub
    Sub UpdateNow()
        On Error Resume Next
        System.Diagnostics.Process.Start(HelpUpdate)
    End Sub
    Sub HelpSupp()
        On Error Resume Next
        System.Diagnostics.Process.Start(HelpFile)
    End Sub
    Sub ViewHelp()

        ' Unlike HelpSupp, which opens the same page and ignores errors, this checks the file
        ' first and lets a start failure reach the caller.
        If System.IO.File.Exists(HelpFile) Then System.Diagnostics.Process.Start(HelpFile)
    End Sub
    Public Sub AddShellMenu()
        ' holds the subkey
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        ' holds the subkey for the command
        Dim subkey As Microsoft.Win32.RegistryKey = Nothing
        ' All three menu keys get the same label and command; Explorer replaces %1 with the
        ' clicked path, so the scanner receives "/cussc|" followed by it. Any registry error, such
        ' as lacking write access to HKEY_CLASSES_ROOT, is swallowed and leaves the entries
        ' written so far.
        Try
            ' add extension to classes key
            ' creates a subkey or opens it if it already exists
            key = My.Computer.Registry.ClassesRoot.CreateSubKey(MenuName)
            If Not (key Is Nothing) Then
                ' set default value for extension
                key.SetValue("", "T – Antivirus Security")
            End If
            ' create command subkey
            subkey = My.Computer.Registry.ClassesRoot.CreateSubKey(Command)
            If Not (subkey Is Nothing) Then
                subkey.SetValue("", myt & " /cussc|%1")
            End If

            ' add extension to classes key
            ' creates a subkey or opens it if it already exists
            key = My.Computer.Registry.ClassesRoot.CreateSubKey(MenuName2)
            If Not (key Is Nothing) Then
                ' set default value for extension
                key.SetValue("", "T – Antivirus Security")
            End If
            ' create command subkey
            subkey = My.Computer.Registry.ClassesRoot.CreateSubKey(Command2)
            If Not (subkey Is Nothing) Then
                subkey.SetValue("", myt & " /cussc|%1")
            End If

            ' add extension to classes key
            ' creates a subkey or opens it if it already exists
            key = My.Computer.Registry.ClassesRoot.CreateSubKey(MenuName3)
            If Not (key Is Nothing) Then
                ' set default value for extension
                key.SetValue("", "T – Antivirus Security")
            End If
            ' create command subkey
            subkey = My.Computer.Registry.ClassesRoot.CreateSubKey(Command3)
            If Not (subkey Is Nothing) Then
                subkey.SetValue("", myt & " /cussc|%1")
            End If
        Catch ex As Exception
        Finally
            If Not (key Is Nothing) Then key.Close()
            If Not (subkey Is Nothing) Then subkey.Close()
        End Try

    End Sub
    Sub FirstSaveSetting()
        ' The value named OSName under the settings key marks that setup has run; GetValue returns
        ' Nothing when the key is missing, which VB compares equal to "", so a fresh profile takes
        ' this branch.
        If My.Computer.Registry.GetValue(HKEYCU, OSName, "") = "" Then
            ' Stops with a SecurityException, before any value is written, if registry write
            ' permission is refused.
            CheckSecurity()

            UnpackFormats = ""
            URLBrowsers = ""
            ''Local Maskine-----------------------------------------------------------------------
            My.Computer.Registry.SetValue(HKEYCU, "AutomaticallyStart", True)
            AutomaticallyStart = True
            My.Computer.Registry.SetValue(HKEYCU, "EnableSound", False)
            EnableSound = False
            My.Computer.Registry.SetValue(HKEYCU, "EnableUnpack", False)
            EnableUnpack = False
            My.Computer.Registry.SetValue(HKEYCU, "EnableRNTScan", True)
            EnableRNTScan = True
            My.Computer.Registry.SetValue(HKEYCU, "EnableUSBScan", True)
            EnableUSBScan = True
            My.Computer.Registry.SetValue(HKEYCU, "AutoPlugScan", False)
            AutoPlugScan = False
            My.Computer.Registry.SetValue(HKEYCU, "AutoINFRemove", True)
            AutoINFRemove = True
            My.Computer.Registry.SetValue(HKEYCU, "AutoExplore", True)
            AutoExplore = True
            My.Computer.Registry.SetValue(HKEYCU, "EnableURLScan", True)
            EnableURLScan = True

            ' Browsers are detected by their App Paths registration, whose default value is the
            ' path of the registered exe.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\IEXPLORE.exe", "", "") <> "" Then URLBrowsers = "Explorer" : My.Computer.Registry.SetValue(HKEYCU, "URLBrowsers", URLBrowsers)
            ' The Else binds to the inner If: with Firefox present, it is appended after "|" when
            ' Internet Explorer was found, giving "Explorer|Firefox", and stands alone otherwise.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\firefox.exe", "", "") <> "" Then If URLBrowsers <> "" Then URLBrowsers = URLBrowsers & "|" & "Firefox" : My.Computer.Registry.SetValue(HKEYCU, "URLBrowsers", URLBrowsers) Else URLBrowsers = "Firefox" : My.Computer.Registry.SetValue(HKEYCU, "URLBrowsers", URLBrowsers)
            ' Written again so that the value exists, empty, when neither browser is found.
            My.Computer.Registry.SetValue(HKEYCU, "URLBrowsers", URLBrowsers)
            My.Computer.Registry.SetValue(HKEYCU, "UnpackFormats", ".zip|.rar")
            UnpackFormats = ".zip|.rar"
            ' The marker is set only after all defaults are stored, so a run that fails midway
            ' repeats the setup next time.
            My.Computer.Registry.SetValue(HKEYCU, OSName, "OK")
            ''-----------------------------------------------------------------------
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", OSName, """" & OSPath & """")
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run", OSName, OSPath)
        End If
    End Sub
    Private Sub CheckSecurity()
        ' Code access demands for writing the settings key and the Run key; each throws
        ' SecurityException when the permission is not granted.
        Dim myRegistryPermission1 As New RegistryPermission(RegistryPermissionAccess.Write, HKEYCU)
        myRegistryPermission1.Demand()
        Dim myRegistryPermission2 As New RegistryPermission(RegistryPermissionAccess.Write, "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run")
        myRegistryPermission2.Demand()
    End Sub

    Function sURLDomain(ByVal sWork As String) As String
        Dim i As Integer
        Dim sResult As String = ""
        Dim s As String
        If sWork.StartsWith("""") = True Then sWork = Right(sWork, Len(sWork) - 1)
        If Left(sWork, 7) = "http://" Then
            sWork = Right(sWork, Len(sWork) - 7)
        ElseIf Left(sWork, 6) = "ftp://" Then
            sWork = Right(sWork, Len(sWork) - 6)
        End If

        If Len(sWork) > 0 Then
            For i = 1 To Len(sWork)
                s = Mid(sWork, i, 1)
                If s = "/" Then Exit For
                sResult = sResult & s
            Next
            sURLDomain = sResult
            TrimUrl = sResult
        End If

        Return (TrimUrl)

    End Function
#Region "Read Registrys"
    Public Sub ReadRegistrys()
        ' On a fresh profile this runs FirstSaveSetting and returns, so the behavior flags keep
        ' their current values on that call.
        If My.Computer.Registry.GetValue(HKEYCU, OSName, "") = "" Then FirstSaveSetting() : Exit Sub
        CheckSecurity()
        ' Each setting falls back to the same default FirstSaveSetting writes when its value is
        ' missing.
        SBehChange = My.Computer.Registry.GetValue(HKEYCU, "SBehChange", False)
        SBehCreate = My.Computer.Registry.GetValue(HKEYCU, "SBehCreate", False)
        SBehDelete = My.Computer.Registry.GetValue(HKEYCU, "SBehDelete", False)
        SBehRename = My.Computer.Registry.GetValue(HKEYCU, "SBehRename", False)
        SBehvoerOK = My.Computer.Registry.GetValue(HKEYCU, "SBehvoerOK", False)

        AutomaticallyStart = My.Computer.Registry.GetValue(HKEYCU, "AutomaticallyStart", True)
        EnableSound = My.Computer.Registry.GetValue(HKEYCU, "EnableSound", False)
        EnableUnpack = My.Computer.Registry.GetValue(HKEYCU, "EnableUnpack", False)
        EnableRNTScan = My.Computer.Registry.GetValue(HKEYCU, "EnableRNTScan", True)
        EnableUSBScan = My.Computer.Registry.GetValue(HKEYCU, "EnableUSBScan", True)
        AutoPlugScan = My.Computer.Registry.GetValue(HKEYCU, "AutoPlugScan", False)
        AutoINFRemove = My.Computer.Registry.GetValue(HKEYCU, "AutoINFRemove", True)
        AutoExplore = My.Computer.Registry.GetValue(HKEYCU, "AutoExplore", True)
        EnableURLScan = My.Computer.Registry.GetValue(HKEYCU, "EnableURLScan", True)
        URLBrowsers = My.Computer.Registry.GetValue(HKEYCU, "URLBrowsers", "")
        UnpackFormats = My.Computer.Registry.GetValue(HKEYCU, "UnpackFormats", "")
        ' Rewrites the marker and, while AutomaticallyStart is on, the Run entry, so each call
        ' restores them if they were removed.
        My.Computer.Registry.SetValue(HKEYCU, OSName, "OK")
        If AutomaticallyStart = True Then My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", OSName, """" & OSPath & """")
        If AutomaticallyStart = False Then

        End If
    End Sub
    ' ''''URLScan
    Function GetBrowser(ByVal appName) As System.Diagnostics.Process
        ' GetProcessesByName takes the name without ".exe"; the comparison then keeps only exact,
        ' case-sensitive matches, and the first one is returned.
        For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName(appName)
            If p.ProcessName = appName Then
                Return p
            End If
        Next
        Return Nothing
    End Function
    Public Sub GETTAVService()
        ' ReadRegistrys runs first, so this call can also trigger the first-run setup.
        ReadRegistrys()
        Dim Service As System.Diagnostics.Process = GetBrowser("TAVUS")
        If Not Service Is Nothing Then
            URLScannerON = True
            Exit Sub
        End If

        ' Without a running TAVUS process the flag follows the EnableURLScan setting, default
        ' True, so True here does not mean the process is running.
        If My.Computer.Registry.GetValue(HKEYCU, "EnableURLScan", True) = True Then
            URLScannerON = True
        Else
            URLScannerON = False
        End If
    End Sub
    Public Sub GETUSBService()
        ReadRegistrys()
        ' Same rule as GETTAVService, with the TAVUT process and the EnableUSBScan setting.
        Dim Service As System.Diagnostics.Process = GetBrowser("TAVUT")
        If Not Service Is Nothing Then
            USBScannerON = True
            Exit Sub
        End If

        If My.Computer.Registry.GetValue(HKEYCU, "EnableUSBScan", True) = True Then
            USBScannerON = True
        Else
            USBScannerON = False
        End If
    End Sub
    Public Sub GETRNTService()
        ReadRegistrys()
        ' Same rule as GETTAVService, with the TAVRN process and the EnableRNTScan setting.
        Dim Service As System.Diagnostics.Process = GetBrowser("TAVRN")
        If Not Service Is Nothing Then
            RNTScannerON = True
            Exit Sub
        End If

        If My.Computer.Registry.GetValue(HKEYCU, "EnableRNTScan", True) = True Then
            RNTScannerON = True
        Else
            RNTScannerON = False
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Returns the 32-character uppercase hex MD5 of the file, the form compared against
    ''' virus_crc_check; FileShare.ReadWrite lets files held open by other programs be read. Any
    ''' failure, such as a missing or locked file, gives "None".
    ''' </summary>
    Function MD5_Hash(ByVal FileName As String) As String
        'Begin of standart md5 algorithm
        On Error GoTo L0

        Dim stream As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 8192)
        Dim cryptoServiceProvider As New MD5CryptoServiceProvider
        Dim hash() As Byte

        cryptoServiceProvider.ComputeHash(stream)
        stream.Close()

        ' ComputeHash has consumed the stream, so the Hash property holds the result; each byte
        ' becomes two hex digits, e.g. 10 gives "0A".
        hash = cryptoServiceProvider.Hash
        Dim stringBuilder As New StringBuilder


        For Each b As Byte In hash
            stringBuilder.Append(String.Format("{0:X2}", b))
        Next

        Return stringBuilder.ToString
L0:
        Return "None" 'There was some error
        'End of standart md5 algorithm
    End Function

    Public Sub LoadDataBase(ByVal dll As String)
        On Error GoTo L0

        ' The gate is reset on every call: a key that does not match leaves dlllok False and keeps
        ' whatever connections were already open.
        dlllok = False
        dlllpw = dll
        If dlllpw = "YOUR_ENGINE_ACCESS_KEY" Then dlllok = True Else Exit Sub

        ' The connections of an earlier call are closed before new ones take their place.
        dbConn.Close()
        CuConn.Close()
        dbConn = New OleDb.OleDbConnection(ca)
        dbConn.Open()
        CuConn = New OleDb.OleDbConnection(cu)
        CuConn.Open()

L0:
        ' Any open failure, e.g. a missing .tsf file, is shown in a message box rather than
        ' raised.
        If Err.Number > 0 Then
            MsgBox(Err.Number & " " & Err.Description & " Load Data Base")
        End If

    End Sub
#Region "virus remove"
    Public Sub QuarantineShow()
        If dlllok = False Then Exit Sub
        ' Only makes sure the quarantine folder exists; QuarantineFile and RunningOneSolution
        ' write into it.
        Dim Qpath As String = SystemQuarantine & "\"
        If Not IO.Directory.Exists(Qpath) Then IO.Directory.CreateDirectory(Qpath)
    End Sub
    ''' <summary>
    ''' Moves a file into the ZipQuarantine folder by copy then delete, keeping its file name. If a
    ''' file of that name is already there, nothing is copied and the result is still True. Returns
    ''' False when dlllok is off or a step fails.
    ''' </summary>
    Public Function ZipVirusVault(ByVal file As String) As Boolean

        If dlllok = False Then Exit Function
        On Error GoTo L0
        NewQuarintFile = ""
        Dim Qpath As String = SystemZipQuarantine & "\"
        If Not IO.Directory.Exists(Qpath) Then IO.Directory.CreateDirectory(Qpath)


        NewQuarintFile = Qpath & "\" & System.IO.Path.GetFileName(file)
        If System.IO.File.Exists(Qpath & "\" & System.IO.Path.GetFileName(file)) = False Then
            System.IO.File.Copy(file, Qpath & "\" & System.IO.Path.GetFileName(file), True)
            ZipVirusVault = True
            ' The source is deleted only after the copy succeeded; a failed copy jumps to L0 and
            ' keeps it.
            Kill(file)
        Else
            ZipVirusVault = True

        End If


L0:
        If Err.Number <> 0 Then ZipVirusVault = False
    End Function

    ''' <summary>
    ''' Looks the file up by MD5 and, on a miss, sends script-like files to the pattern search;
    ''' returns True when a record matches. ShownPath goes into the report's FilePath, and when
    ''' isZip is set, zipBackupPath1 is the file moved to the zip vault.
    ''' </summary>
    Public Function CekOneFile(ByVal ScanPath As String, ByVal ShownPath As String, ByVal zipBackupPath1 As String, ByVal isZip As Boolean) As Boolean
        LoadDataBase(pw)
        Dim i As Integer
        ' A blank path skips straight to closing dbConn, and the result stays False.
        If Trim(ScanPath) = "" Then GoTo L2
        Dim vinfo As New cFileInfo

        Dim dtDaoDAOEngine As New OleDb.OleDbCommand
        Dim dtDaoDB As New OleDb.OleDbDataAdapter
        Dim dtDaoRS As New DataSet
        If dbConn.State = ConnectionState.Closed Then dbConn.Open()
        Dim strSql As String
        strSql = "SELECT vdb_virus_collection_head.id, vdb_virus_collection_head.virus_name, vdb_virus_collection_head.systems_affected, vdb_virus_collection_detail.virus_alias, vdb_virus_collection_detail.virus_type, vdb_virus_collection_detail.removal_script, vdb_virus_collection_detail.virus_crc_check, vdb_virus_collection_detail.default_action, vdb_virus_collection_detail.virus_date, vdb_virus_collection_detail.virus_like0, vdb_virus_collection_detail.virus_like1, vdb_virus_collection_detail.virus_like2, vdb_virus_collection_detail.virus_like3, vdb_virus_collection_detail.virus_like4, vdb_virus_collection_detail.virus_like5, vdb_virus_collection_detail.virus_like6, vdb_virus_collection_detail.virus_like7, vdb_virus_collection_detail.virus_like8, vdb_virus_collection_detail.virus_like9,vdb_virus_collection_detail.id_virus" & _
            " FROM vdb_virus_collection_head INNER JOIN vdb_virus_collection_detail ON vdb_virus_collection_head.id = vdb_virus_collection_detail.id " & _
            " Where (((vdb_virus_collection_detail.virus_crc_check) = ?)) ORDER BY vdb_virus_collection_head.id;"
        dtDaoDAOEngine.CommandText = strSql
        ' OleDb placeholders are positional, so the parameter name "?" does not matter, only the
        ' order.
        dtDaoDAOEngine.Parameters.AddWithValue("?", MD5_Hash(ScanPath))
        dtDaoDAOEngine.Connection = dbConn
        dtDaoDB.SelectCommand = dtDaoDAOEngine
        dtDaoRS.Clear()
        dtDaoDB.Fill(dtDaoRS)
        ' Only the first matching row is used; rows come ordered by head id.
        If dtDaoRS.Tables(0).Rows.Count > 0 Then


            onPlayEvent("VirusFound")
            With vinfo
                ' A file from an archive is only moved to the zip vault, and is reported as
                ' QUARANTINE, or QUARANTINE FAILD! when the move failed.
                If isZip = True Then

                    .FileName = System.IO.Path.GetFileName(ScanPath)
                    .FilePath = ShownPath
                    ' ZipVirusVault runs twice: after the first call has moved the file, the
                    ' second finds the copy in the vault and returns True without copying, and the
                    ' action below follows that second result.
                    .VirusClean = ZipVirusVault(zipBackupPath1)
                    If ZipVirusVault(zipBackupPath1) = True Then

                        .VirusAction = "QUARANTINE"
                        .BackUpZip = NewQuarintFile
                        onPlayEvent("Quarantine")
                    Else
                        .VirusAction = "QUARANTINE FAILD!"
                        .BackUpZip = ScanPath
                        onPlayEvent("QuarantineFaild")
                    End If
                    .VirusPakin = zipBackupPath1
                    .VirusName = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_name"))
                    .VirusAlias = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_alias"))
                    .VirusCRC = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_crc_check"))
                    .VirusID = NotNull(dtDaoRS.Tables(0).Rows(0)("id"))
                    .VirusIDDet = NotNull(dtDaoRS.Tables(0).Rows(0)("id_virus"))
                    .VirusType = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_type"))
                    .FileZipFile = True
                End If

                If isZip = False Then
                    .FileName = System.IO.Path.GetFileName(ScanPath)
                    .FilePath = ShownPath
                    .BackUpZip = ScanPath
                    Call QuarantineShow()
                    ' default_action picks the step: DELETE runs the removal script, QUARANTINE
                    ' moves the file into a .tq file, QUARANTINE-REMOVE does both, BUNDLE runs the
                    ' script and reports the file clean; any other value does nothing but is still
                    ' reported.
                    Select Case UCase(NotNull(dtDaoRS.Tables(0).Rows(0)("default_action")))
                        Case "DELETE"
                            ' This On Error Resume Next stays in force for the rest of the method,
                            ' so later errors are skipped rather than raised.
                            On Error Resume Next
                            RunningOneSolution(NotNull(dtDaoRS.Tables(0).Rows(0)("id_virus")), ScanPath)
                            System.IO.File.SetAttributes(ScanPath, IO.FileAttributes.Normal)
                            onPlayEvent("Delete")
                        Case "QUARANTINE"
                            .VirusClean = QuarantineFile(NotNull(dtDaoRS.Tables(0).Rows(0)("virus_alias")), ScanPath)
                            .VirusPakin = NewQuarintFile
                            onPlayEvent("Quarantine")
                        Case "QUARANTINE-REMOVE"
                            .VirusClean = QuarantineFile(NotNull(dtDaoRS.Tables(0).Rows(0)("virus_alias")), ScanPath)
                            .VirusPakin = NewQuarintFile
                            RunningOneSolution(NotNull(dtDaoRS.Tables(0).Rows(0)("id_virus")), ScanPath)
                            onPlayEvent("QuarantineRemove")
                        Case "BUNDLE"
                            RunningOneSolution(NotNull(dtDaoRS.Tables(0).Rows(0)("id_virus")), ScanPath)
                            .VirusClean = True
                            ' Here NewQuarintFile is the .stq script file that RunningOneSolution
                            ' wrote.
                            .VirusPakin = NewQuarintFile
                            onPlayEvent("Bundle")
                    End Select
                    ' default_action is uppercased in the report, in the same form the cases above
                    ' test.
                    .VirusAction = UCase(NotNull(dtDaoRS.Tables(0).Rows(0)("default_action").ToString))
                    .VirusName = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_name").ToString)
                    .VirusAlias = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_alias").ToString)
                    .VirusCRC = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_crc_check"))
                    .VirusID = NotNull(dtDaoRS.Tables(0).Rows(0)("id"))
                    .VirusIDDet = NotNull(dtDaoRS.Tables(0).Rows(0)("id_virus").ToString)
                    .VirusType = NotNull(dtDaoRS.Tables(0).Rows(0)("virus_type").ToString)
                End If
            End With

            RaiseEvent onVirusFound(ScanPath, vinfo)
            Return True
        Else 'Dan cek Heu1
            ' Reached only on a hash miss: only these extensions, compared in lower case, are
            ' searched, and only files under 10,000,000 bytes.
            Select Case LCase(System.IO.Path.GetExtension(ScanPath))
                Case ".cmd", ".bat", ".vbs", ".htt", ".inf", ".bas", ".html", ".htm", ".pif"
                    If FileLen(ScanPath) < 10000000 Then

                        If dbConn.State = ConnectionState.Closed Then dbConn.Open()

                        ' Fetches every record with at least one of virus_like1 to virus_like9
                        ' set; virus_like0 is not in the filter but is still loaded.
                        strSql = "SELECT vdb_virus_collection_head.id, vdb_virus_collection_head.virus_name, vdb_virus_collection_head.systems_affected, vdb_virus_collection_detail.virus_alias, vdb_virus_collection_detail.virus_type, vdb_virus_collection_detail.removal_script, vdb_virus_collection_detail.virus_crc_check, vdb_virus_collection_detail.default_action, vdb_virus_collection_detail.virus_date, vdb_virus_collection_detail.virus_like0, vdb_virus_collection_detail.virus_like1, vdb_virus_collection_detail.virus_like2, vdb_virus_collection_detail.virus_like3, vdb_virus_collection_detail.virus_like4, vdb_virus_collection_detail.virus_like5, vdb_virus_collection_detail.virus_like6, vdb_virus_collection_detail.virus_like7, vdb_virus_collection_detail.virus_like8, vdb_virus_collection_detail.virus_like9, vdb_virus_collection_detail.id_virus "
                        strSql = strSql & " FROM vdb_virus_collection_head INNER JOIN vdb_virus_collection_detail ON vdb_virus_collection_head.id = vdb_virus_collection_detail.id " & _
                                 " WHERE (((vdb_virus_collection_detail.virus_like1)<>'') OR ((vdb_virus_collection_detail.virus_like2)<>'') OR ((vdb_virus_collection_detail.virus_like3)<>'') OR ((vdb_virus_collection_detail.virus_like4)<>'') OR ((vdb_virus_collection_detail.virus_like5)<>'') OR ((vdb_virus_collection_detail.virus_like6)<>'') OR ((vdb_virus_collection_detail.virus_like7)<>'') OR ((vdb_virus_collection_detail.virus_like8)<>'') OR ((vdb_virus_collection_detail.virus_like9)<>''))  ORDER BY vdb_virus_collection_head.id; "

                        dtDaoDAOEngine.CommandText = strSql
                        ' Drops the hash parameter of the first query, which has no placeholder in
                        ' this statement.
                        dtDaoDAOEngine.Parameters.Clear()
                        dtDaoDAOEngine.Connection = dbConn
                        dtDaoDB.SelectCommand = dtDaoDAOEngine
                        dtDaoRS.Clear()
                        dtDaoDB.Fill(dtDaoRS)
                        If dtDaoRS.Tables(0).Rows.Count > 0 Then
                            Dim nfind(9) As String
                            Dim qAction As String = ""
                            Dim rAlias As String = ""
                            Dim rID As String = ""
                            Dim Baction As String = ""
                            Dim rName As String = ""
                            Dim rVID As Integer = 0
                            Dim rVType As String = ""
                            Dim j As Integer
                            ' Rows are tried in order and the first that matches wins; nfind takes
                            ' virus_like0 to virus_like9 of the row, as NotNull gives them.
                            For i = 0 To dtDaoRS.Tables(0).Rows.Count - 1
                                For j = 0 To 9
                                    nfind(j) = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_like" & j).ToString)
                                Next
                                If PFPageUse = True Then
                                    If NewisFileInfected(ScanPath, nfind) Then

                                        qAction = NotNull(dtDaoRS.Tables(0).Rows(i)("default_action"))
                                        rAlias = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_alias"))
                                        rID = NotNull(dtDaoRS.Tables(0).Rows(i)("id_virus"))
                                        Baction = UCase(NotNull(dtDaoRS.Tables(0).Rows(i)("default_action")))
                                        rName = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_name"))
                                        rVID = NotNull(dtDaoRS.Tables(0).Rows(i)("id"))
                                        rVType = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_type"))
                                        ' GoTo leaves the loop before Next, so i still indexes the
                                        ' matching row at L0.
                                        GoTo L0
                                    End If
                                Else
                                    If isFileInfected(ScanPath, nfind) Then

                                        qAction = NotNull(dtDaoRS.Tables(0).Rows(i)("default_action"))
                                        rAlias = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_alias"))
                                        rID = NotNull(dtDaoRS.Tables(0).Rows(i)("id_virus"))
                                        Baction = UCase(NotNull(dtDaoRS.Tables(0).Rows(i)("default_action")))
                                        rName = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_name"))
                                        rVID = NotNull(dtDaoRS.Tables(0).Rows(i)("id"))
                                        rVType = NotNull(dtDaoRS.Tables(0).Rows(i)("virus_type"))
                                        GoTo L0
                                    End If
                                End If
                                For j = 0 To 9
                                    nfind(j) = ""
                                Next

                            Next
                            ' No row matched: skip the report and go to closing dbConn; the result
                            ' stays False.
                            GoTo L2
L0:
                            onPlayEvent("VirusFound")
                            With vinfo
                                .FileName = System.IO.Path.GetFileName(ScanPath)
                                .FilePath = ShownPath
                                .BackUpZip = ScanPath
                                QuarantineShow()
                                ' Same actions as in the hash branch, driven by the values copied
                                ' from the matched row.
                                Select Case UCase(qAction)
                                    Case "DELETE"
                                        On Error Resume Next
                                        RunningOneSolution(NotNull(dtDaoRS.Tables(0).Rows(i)("id_virus")), ScanPath)
                                        System.IO.File.SetAttributes(ScanPath, IO.FileAttributes.Normal)
                                        onPlayEvent("Delete")
                                    Case "QUARANTINE"
                                        .VirusClean = QuarantineFile(rAlias, ScanPath)
                                        .VirusPakin = NewQuarintFile
                                        onPlayEvent("Quarantine")
                                    Case "QUARANTINE-REMOVE"
                                        .VirusClean = QuarantineFile(rAlias, ScanPath)
                                        .VirusPakin = NewQuarintFile
                                        RunningOneSolution(rID, ScanPath)
                                        onPlayEvent("QuarantineRemove")
                                    Case "BUNDLE"
                                        RunningOneSolution(rID, ScanPath)
                                        .VirusClean = True
                                        .VirusPakin = NewQuarintFile
                                        onPlayEvent("Bundle")
                                End Select
                                .VirusAction = Baction
                                .VirusName = rName
                                .VirusAlias = rAlias
                                .VirusID = rVID
                                .VirusIDDet = rID
                                .VirusType = rVType
                            End With

                            RaiseEvent onVirusFound(ScanPath, vinfo)
                            CekOneFile = True
                        End If
                        dtDaoDAOEngine.Dispose()
                        dtDaoDB.Dispose()
                        dtDaoRS.Dispose()
                    End If
                Case Else
                    CekOneFile = False
            End Select
        End If
        dtDaoDAOEngine.Dispose()
        dtDaoDB.Dispose()
        dtDaoRS.Dispose()
L2:
        ' Closes dbConn; CuConn stays open.
        CloseScanHandle()
    End Function
    Public Sub RunningOneSolution(ByRef ID As String, ByRef FileName As String)
        ' Builds a script from the record's removal_script, writes it into the quarantine folder
        ' and runs its "main" alias through a new cMain. Errors at any step are skipped, so a
        ' missing record or a failed run returns silently, with NewQuarintFile naming the script
        ' file if one was written.
        LoadDataBase(pw)
        NewQuarintFile = ""

        On Error Resume Next
        Dim dtDaoDAOEngine As New OleDb.OleDbCommand
        Dim dtDaoDB As New OleDb.OleDbDataAdapter
        Dim strSql As String
        Dim dtDaoRS As New DataSet
        Dim Rscript As String
        Dim Rname As String
        Dim sc As New cMain
        Dim aliasArgs(0) As Object
        strSql = "SELECT *  FROM vdb_virus_collection_detail WHERE (id_virus=" & ID & ");"
        dtDaoDAOEngine.CommandText = strSql
        dtDaoDAOEngine.Connection = dbConn
        dtDaoDB.SelectCommand = dtDaoDAOEngine
        dtDaoRS.Clear()
        dtDaoDB.Fill(dtDaoRS)
        Call QuarantineShow()
        Dim Qpath As String = SystemQuarantine & "\"

        If dtDaoRS.Tables(0).Rows.Count > 0 Then
            'script

            Rname = FileName
            ' Backslashes are escaped first, so the backslashes added for the other characters are
            ' not doubled: "C:\a#b" becomes "C:\\a\#b".
            Rname = Replace(Rname, "\", "\\", , , CompareMethod.Text)
            Rname = Replace(Rname, "$", "\$", , , CompareMethod.Text)
            Rname = Replace(Rname, "#", "\#", , , CompareMethod.Text)
            Rname = Replace(Rname, "%", "\%", , , CompareMethod.Text)
            Rname = Replace(Rname, "`", "\`", , , CompareMethod.Text)
            Rname = Replace(Rname, "~", "\~", , , CompareMethod.Text)
            Rname = Replace(Rname, "[", "\[", , , CompareMethod.Text)
            Rname = Replace(Rname, "]", "\]", , , CompareMethod.Text)


            Rscript = NotNull(dtDaoRS.Tables(0).Rows(0)("removal_script"))
            ' Every %filename% in the script, in any letter case, becomes the escaped path of the
            ' infected file.
            Rscript = Replace(Rscript, "%filename%", Rname, , , CompareMethod.Text)

            ' The name is the current year, month, day, hour, minute and second, separated by
            ' spaces, then Int(Rnd() * 255), a number from 0 to 254.
            Dim NewrDfile As String = Date.Now.Year & " " & Date.Now.Month & " " & Date.Now.Day & " " & Date.Now.Hour & " " & Date.Now.Minute & " " & Date.Now.Second & " " & Int(Rnd() * 255) & ".stq"

            Dim nQfile As String = Qpath & NewrDfile
            NewQuarintFile = nQfile
            FileOpen(1, nQfile, OpenMode.Output)

            ' PrintLine writes the script text followed by a line break.
            PrintLine(1, Rscript)
            FileClose(1)

            ' The script is added to sc, loaded at index ScriptCount, and its "main" alias is run
            ' with a single argument slot left as Nothing.
            sc.NewScript()

            sc.LoadScript(sc.ScriptCount, nQfile)

            sc.ExecuteAlias("main", aliasArgs)


            sc = Nothing
        End If
        dtDaoDAOEngine.Dispose()
        dtDaoDB.Dispose()
        dtDaoRS.Dispose()
        ' Closes dbConn, which the calling CekOneFile had opened; that caller's rows are already
        ' in its DataSet, so its report is unaffected.
        CloseScanHandle()

    End Sub
    Public Function QuarantineFile(ByRef virus As String, ByRef FileName As String) As Boolean
        On Error GoTo L0
        ' Turns the file into a .tq file in the quarantine folder and deletes the original. The
        ' layout is the alias, NUL, the original path, NUL, NUL, then the file's second part, then
        ' its first part; RestoreFiles reads it back in that order. Files of 10 bytes or less are
        ' left alone and give False.
        Threading.Thread.Sleep(100)
        Dim bytes() As Byte
        Dim bytesmaindata() As Byte
        Dim size As Decimal = FileLen(FileName)
        NewQuarintFile = ""
        Dim dpl As Decimal
        Dim npath As String
        Dim header As String
        If size > 10 Then
            System.IO.File.SetAttributes(FileName, IO.FileAttributes.Normal)
            ' ReDim takes an upper bound, so the first part holds Int(size/2)+1 bytes and the
            ' second the other size-Int(size/2)-1: a 100-byte file splits into 51 and 49.
            dpl = Int(size / 2)
            Dim rsd As Decimal = size - dpl - 2
            ReDim bytes(dpl)
            ReDim bytesmaindata(rsd)
            FileOpen(1, FileName, OpenMode.Binary)
            ' Binary-mode FileGet fills each array from the current position, so the two reads
            ' take consecutive bytes.
            FileGet(1, bytes)
            FileGet(1, bytesmaindata)
            FileClose(1)
            header = New String(Chr(0), Len(FileName) + Len(virus) + 2)
            header = virus & Chr(0) & FileName & Chr(0) & Chr(0)
            dpl = Len(header)

            rsd = size - dpl + Len(header)

            npath = SystemQuarantine & "\" & Date.Now.Year & " " & Date.Now.Month & " " & Date.Now.Day & " " & Date.Now.Hour & " " & Date.Now.Minute & " " & Date.Now.Second & " " & Int(Rnd() * 255) & ".tq"
            NewQuarintFile = npath

            FileOpen(1, npath, OpenMode.Binary, OpenAccess.Write)
            ' Binary-mode FilePut writes a string's characters without a length prefix, which is
            ' why RestoreFiles has to find the end of the header by its double NUL.
            FilePut(1, header)
            FilePut(1, bytesmaindata)
            FilePut(1, bytes)
            FileClose(1)
            StorPacking = npath
            ' If the .tq file is not found after writing, FileMissing plays and the write is done
            ' once more.
            If IO.File.Exists(npath) = False Then
                QuarantineFile = False
                onPlayEvent("FileMissing")
                FileOpen(1, npath, OpenMode.Binary, OpenAccess.Write)
                FilePut(1, header)
                FilePut(1, bytesmaindata)
                FilePut(1, bytes)
                FileClose(1)
            End If
            ' The file is deleted only once its copy is written, so a failed write keeps it.
            Kill(FileName)

            ReDim bytes(0)
            ReDim bytesmaindata(0)
            Return True
        End If
        ' Reached only for files of 10 bytes or less, returning False.
        Return QuarantineFile
L0:
        ' Any error lands here, the delete included; file number 1 is closed in case the failure
        ' left it open.
        QuarantineFile = False
        RaiseEvent onEngineError("Virus file can't move to Threat Box - " & FileName)

        FileClose(1)

    End Function
    Public Function RestoreFiles(ByRef FileName As String) As Boolean
        ' Undoes QuarantineFile: reads the header, writes the two parts back in their original
        ' order to the path stored there, then deletes the .tq file. Returns True only after a
        ' completed restore; Cancel, an empty header or an error give False.
        On Error GoTo L1
        Dim bytes() As Byte
        Dim bytesmaindata() As Byte
        Dim LFile As IO.FileInfo = New IO.FileInfo(FileName)
        Dim FileSize As Integer = LFile.Length
        Dim dpl As Decimal
        Dim Rname As String
        Dim freeName As String
        Dim n As Integer
        If FileSize > 1 Then
            ' The header is looked for in the first 1024 characters; without a double NUL there,
            ' Left gets a negative length and the error branch reports failure.
            Rname = New String(Chr(0), 1024)
            FileOpen(1, FileName, OpenMode.Binary, OpenAccess.Read)
            FileGet(1, Rname)
            FileClose(1)
            Rname = Left(Rname, InStr(1, Rname, Chr(0) & Chr(0), CompareMethod.Binary) - 1)
            ' headerParts(0) is the alias and headerParts(1) the original full path.
            Dim headerParts As String() = Split(Rname, Chr(0))
            If Trim(Rname) = "" Then Exit Function
            ' Leaves the size of the file's data: the header plus its two closing NULs are taken
            ' off.
            FileSize = FileSize - (Len(Rname) + 2)
L2:
            If IO.File.Exists(headerParts(1)) = False Then
                Dim dfi As String = IO.Path.GetFullPath(headerParts(1))
                If IO.Directory.Exists(dfi) = False Then
                End If

                ' Recomputes QuarantineFile's split from the original size. With 100 data bytes
                ' and a 12-character header, the second part (49 bytes) starts at byte 15 and the
                ' first part (51 bytes) at byte 64, positions counting from 1.
                dpl = Fix(FileSize / 2)
                Dim rsd As Decimal = FileSize - dpl - 2
                ReDim bytes(dpl)
                ReDim bytesmaindata(rsd)

                FileOpen(1, FileName, OpenMode.Binary, OpenAccess.Read)
                FileGet(1, bytesmaindata, Len(Rname) + 3)
                FileGet(1, bytes, rsd + Len(Rname) + 4)

                FileClose(1)
                If freeName <> "" Then Rname = freeName
                ' Writes the first part, then the second, which restores the original order; the
                ' target folder must already exist, or the error branch runs.
                FileOpen(2, headerParts(1), OpenMode.Binary, OpenAccess.Write)
                FilePut(2, bytes)
                FilePut(2, bytesmaindata)
                FileClose(2)

                RestoreFiles = True
                ' The attributes are reset before deleting, because deleting a read-only file
                ' fails.
                IO.File.SetAttributes(FileName, IO.FileAttributes.Normal)
                Kill(FileName)
                ReDim bytes(0)
                ReDim bytesmaindata(0)
                Rname = ""
            Else
                Dim replaceThreatsmsg As MsgBoxResult = MsgBox(Replace(Rname, Chr(0), "") & vbNewLine & vbNewLine & "File aready exist, YES button to replace, " & vbNewLine & "NO button to create new filename, CANCEL to abort", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "Confirm•" & Chr(0))
                ' YES writes the file over the one at its path; NO writes it beside that one under the first
                ' free name "name (n).ext".
                If replaceThreatsmsg = MsgBoxResult.Yes Then Kill(headerParts(1)) : GoTo L2
                If replaceThreatsmsg = MsgBoxResult.No Then
                    Do
                        n = n + 1
                        ' ChangeExtension with Nothing drops the extension, so "C:\d\a.exe" tries
                        ' "C:\d\a (1).exe", then "(2)", until a name is free.
                        freeName = IO.Path.ChangeExtension(headerParts(1), Nothing) & " (" & n & ")" & IO.Path.GetExtension(headerParts(1))
                    Loop While IO.File.Exists(freeName)
                    ' The retry at L2 writes to the free name; after Yes it writes to the original
                    ' path once the existing file is gone.
                    headerParts(1) = freeName : GoTo L2
                End If
                If replaceThreatsmsg = MsgBoxResult.Cancel Then
                    Exit Function

                End If
            End If
        End If
        Exit Function
L1:
        ' Any error, including a failed delete or a missing folder, is reported through
        ' onEngineError; both file numbers are closed in case either was left open.
        RaiseEvent onEngineError("Restore virus file to original directory failed! - " & FileName)
        FileClose(1)
        FileClose(2)
    End Function
#End Region
#Region "URL Checks"
    ''for the url ckecking
#Region "BackupURL"

    Public Function CekOneURL(ByVal iURL As String, ByVal Browser As String) As Boolean
        ' Looks up the host of a URL in url_tb and, when found, raises onUrlBlock with the
        ' record's data and returns True; a miss or an error returns False.
        LoadDataBase(pw)
        ' A blank URL closes dbConn and returns False.
        If Trim(iURL) = "" Then CloseScanHandle() : Exit Function
        On Error GoTo L0

        Dim uinfo As New cUrlInfo
        Dim dtDaoDAOEngine As New OleDb.OleDbCommand
        Dim dtDaoDB As New OleDb.OleDbDataAdapter
        Dim dtDaoRS As New DataSet
        Dim strsql As String
        ' about: pages are never looked up.
        If iURL.Contains("about:") Then Exit Function
        strsql = "SELECT * FROM url_tb where Url_String=?;"

        dtDaoDAOEngine.CommandText = strsql
        ' Only the host is compared, so every page on a listed host matches; If() turns a Nothing
        ' host into "".
        dtDaoDAOEngine.Parameters.AddWithValue("?", If(sURLDomain(iURL), ""))
        dtDaoDAOEngine.Connection = dbConn
        dtDaoDB.SelectCommand = dtDaoDAOEngine
        dtDaoRS.Clear()
        dtDaoDB.Fill(dtDaoRS)
        If dtDaoRS.Tables(0).Rows.Count > 0 Then
            With uinfo
                .BorwserName = Browser
                .UrlError = NotNull(dtDaoRS.Tables(0).Rows(0)("Url_Error"))
                .UrlID = NotNull(dtDaoRS.Tables(0).Rows(0)("url_ID"))
                .UrlNavigate = NotNull(dtDaoRS.Tables(0).Rows(0)("Url_Navigate"))
                .UrlString = NotNull(dtDaoRS.Tables(0).Rows(0)("Url_String"))
                Dim da As String = NotNull(dtDaoRS.Tables(0).Rows(0)("Url_Access"))
                ' The stored NotAllow becomes "Not Allow", the spelling cEngine32_onUrlBlock tests
                ' for; any other value leaves UrlAccess unset.
                If da = "NotAllow" Then .UrlAccess = "Not Allow"
                If da = "Allow" Then .UrlAccess = "Allow"
                If da = "Block" Then .UrlAccess = "Block"
            End With
            ' The event also runs this class's own handler, which logs the visit and may redirect
            ' the browser before this call returns.
            RaiseEvent onUrlBlock(sURLDomain(iURL), uinfo)
            Threading.Thread.Sleep(20)
            Return True
        End If
        dtDaoDAOEngine.Dispose()
        dtDaoDB.Dispose()
        dtDaoRS.Dispose()
L0:
        Exit Function

    End Function

    Public Function CekOneLNK(ByVal iPath As String, ByVal iLNK As String, ByVal argument As String) As Boolean
        ' Reports a shortcut as found whenever its argument string is non-blank, without any
        ' database lookup; the report carries iPath as FileName and iLNK as FilePath.
        If Not Trim(argument) = "" Then


            Dim info As New cFileInfo
            With info
                .FileName = iPath
                .FilePath = iLNK

                .FileZipFile = False

            End With
            ''raise the event
            RaiseEvent onVirusFound(iPath, info)
            Threading.Thread.Sleep(20)
        Else
        End If

    End Function


#End Region

#Region "File Infector"

    Function NewisFileInfected(ByRef FileName As String, ByRef nFind() As String) As Boolean
        ' Each non-blank pattern is passed to PFpage.SearchInOneFile, and a return of 1 counts as
        ' found. Pattern 0 is searched first, and a miss on it stops the search.
        On Error GoTo L0
        Dim i As Short, j As Short
        Dim n As Int32
        Dim FileLength As Long = FileLen(FileName)
        Dim done As Boolean
        ' An empty file, or a row whose ten patterns are all blank, is never reported.
        If FileLength = 0 Then Exit Function
        Dim bitmask() As Boolean
        Dim bytesArryFind() As String

        For i = 0 To UBound(nFind)
            ' Cant search for only NULL-data
            If Trim(nFind(i)) <> "" Then j = j + 1
        Next

        If j = 0 Then Exit Function
        ReDim bitmask(UBound(nFind))
        ReDim bytesArryFind(UBound(nFind))
        For i = 0 To UBound(nFind)
            ' Cant search for only NULL-data
            If Trim(nFind(i)) <> "" Then
                bytesArryFind(i) = nFind(i)
            End If
        Next


        For i = 0 To UBound(bitmask)
            If Not bitmask(i) Then
                If Trim(bytesArryFind(i)) = "" Then
                    bitmask(i) = False
                Else
                    n = PFpage.SearchInOneFile(FileName, bytesArryFind(i))
                    If n = 1 Then
                        bitmask(i) = True
                    Else
                        bitmask(i) = False
                    End If
                End If
            End If
            If Not bitmask(0) Then
                Exit For
            End If
        Next
        ' A blank slot keeps its flag False, so the result is True only when all ten slots hold a
        ' pattern and each one is found.
        done = bitmask(0)
        For i = 1 To UBound(bitmask)
            done = (done And bitmask(i))
            If bitmask(i) = False Then
                done = False
                Exit For
            End If
        Next
        Return done


' Errors, e.g. an unreadable file, end here with False.
L0:
        FileClose(1)
    End Function
    ' CheckFileType

    ' SearchFile

    Function isFileInfected(ByRef FileName As String, ByRef nFind() As String) As Boolean
        ' Reads the file in chunks and looks for each pattern in each chunk, ignoring letter case;
        ' a pattern once found stays found across later chunks.
        On Error GoTo L0
        Dim i As Short, j As Short
        Dim finds As String
        Dim FileLength As Long = FileLen(FileName)
        Dim done As Boolean
        If FileLength = 0 Then Exit Function
        Dim bitmask() As Boolean
        Dim nFoundM As Boolean


        ' The chunk is the whole file when it is 100,000 bytes or less; a 250,000-byte file takes
        ' three reads.
        If FileLen(FileName) > 100000 Then
            finds = New String(Chr(0), 100000)
        Else
            finds = New String(Chr(0), FileLen(FileName))
        End If

        For i = 0 To UBound(nFind)
            ' Cant search for only NULL-data
            If Trim(nFind(i)) <> "" Then j = j + 1
        Next

        If j = 0 Then Exit Function
        ReDim bitmask(UBound(nFind))
        Dim bytesArryFind(UBound(nFind)) As String
        For i = 0 To UBound(nFind)
            ' Cant search for only NULL-data
            If Trim(nFind(i)) <> "" Then
                bytesArryFind(i) = nFind(i)

            End If
        Next


        nFoundM = False
        FileOpen(1, FileName, OpenMode.Binary, OpenAccess.Read)
        ' Reading stops at the end of the file, or as soon as a chunk leaves pattern 0 unfound, so
        ' pattern 0 has to occur in the first chunk.
        While Not EOF(1) And Not nFoundM


            FileGet(1, finds)
            For i = 0 To UBound(bitmask)

                If Not bitmask(i) Then
                    ' CompareMethod.Text makes the match ignore letter case.
                    If InStr(1, finds, bytesArryFind(i), CompareMethod.Text) > 0 Then bitmask(i) = True
                End If

                If Not bitmask(0) Then
                    nFoundM = True
                    Exit For
                End If
            Next

        End While

        FileClose(1)
        finds = ""
        ' Same rule as NewisFileInfected: all ten slots must hold a pattern, and each must have
        ' been found.
        done = bitmask(0)
        For i = 1 To UBound(bitmask)
            done = (done And bitmask(i))
            If bitmask(i) = False Then
                done = False
                Exit For
            End If
        Next

        Return done

L0:
        FileClose(1)

    End Function
    Public Function ContainsText(ByRef sFileName As Object, ByRef sText As Object) As Boolean

        ' Reads the file line by line and returns True at the first line containing sText,
        ' ignoring case; FreeFile picks an unused file number, so this works while other files are
        ' open.
        Dim nFileNum As Short = FreeFile()
        Dim sCurrLine As String
        On Error Resume Next
        ContainsText = False
        FileOpen(nFileNum, sFileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        ' A file that cannot be opened holds no text; the loop would fail at EOF on every pass.
        If Err.Number <> 0 Then Exit Function
        While Not EOF(nFileNum)
            sCurrLine = LineInput(nFileNum)

            ' InStr returns the 1-based position, or 0, which converts to False.
            If InStr(1, sCurrLine, sText, CompareMethod.Text) Then
                ContainsText = True
                Exit While
            End If
        End While

        FileClose(nFileNum)

    End Function
#End Region


    ''Events and Sounds
    Sub onPlayEvent(ByRef nEvent As String)
        ' Each call loads the resources of TAview.dll and rereads all settings, so a sound setting
        ' changed elsewhere takes effect at once; with EnableSound off it returns before any
        ' stream is read. Only VirusFound, NotAllow, StartScan, AbortScan, UpdateComplete and
        ' FoundUSB play a sound; other names are accepted silently, and names are matched
        ' case-sensitively.
        On Error GoTo L1
        satellite_assembly = System.Reflection.Assembly.LoadFrom(My.Application.Info.DirectoryPath & "\TAview.dll")
        resource_manager = New System.Resources.ResourceManager("TAview.Resources", satellite_assembly)
        ReadRegistrys()
        If EnableSound = False Then Exit Sub
        Select Case nEvent
            ''Start Up
            Case "StatUp"


            Case "TurnOff"


                ''VirusFound
            Case "VirusFound"

                My.Computer.Audio.Play(resource_manager.GetStream("scan_omplere"), AudioPlayMode.Background)


                ''Delete
            Case "Delete"


                ''Quarantine
            Case "Quarantine"


                ''Quarantine-Remove
            Case "QuarantineRemove"


                ''Bundle
            Case "Bundle"


                ''RestoreFile
            Case "Restorefile"


                ''UrlNavigateError
                ''Not Allow
            Case "NotAllow"
                My.Computer.Audio.Play(resource_manager.GetStream("sitenot"), AudioPlayMode.Background)

                ''Allowed
            Case "Allow"


                ''Block
            Case "Block"


                ''File Missing
            Case "FileMissing"


                ''Stop Scan
            Case "StopScan"


                ''PauseScan
            Case "PauseScan"


                ''StartScanning
            Case "StartScan"
                My.Computer.Audio.Play(resource_manager.GetStream("scanstart"), AudioPlayMode.Background)
                ''AbortScan
            Case "AbortScan"
                My.Computer.Audio.Play(resource_manager.GetStream("scanabord"), AudioPlayMode.Background)


                ''DefinitionUpdate
            Case "UpdateDefinition"


                ''DefinitionComoleteUpdate
            Case "UpdateComplete"

                ' WaitToComplete blocks the caller until this sound ends; the others play in the
                ' background.
                My.Computer.Audio.Play(resource_manager.GetStream("UpdateComplete"), AudioPlayMode.WaitToComplete)

                ''QuarantineFaild
            Case "QuarantineFaild"


            Case "FoundUSB"
                My.Computer.Audio.Play(resource_manager.GetStream("usbAudio_0002"), AudioPlayMode.Background)

        End Select
L1:

        ' Any failure, e.g. a missing TAview.dll or resource, raises onEngineError rather than
        ' throwing.
        If Err.Number > 0 Then
            RaiseEvent onEngineError("Can't read Audio!")
        End If
    End Sub
    Sub onLog(ByVal nAppName As String, ByVal nStr As String)
        ' Appends "time | app | text" to TAV.log, creating it first when missing; any error, such
        ' as the file being locked, is ignored and the line is lost.
        On Error Resume Next
        If Not System.IO.File.Exists(spath) = True Then

            System.IO.File.CreateText(spath).Close()
            Threading.Thread.Sleep(50)
        End If

        Dim sw As IO.StreamWriter
        sw = New IO.StreamWriter(spath, True)
        sw.WriteLine(Date.Now.ToString & " " & "|" & " " & nAppName & " " & "|" & " " & nStr)
        sw.Flush()
        sw.Close()
    End Sub
    Sub onScanLog(ByVal nAppName As String, ByVal nStr As String)
        ' Same format and error handling as onLog, for Scan.log.
        On Error Resume Next
        If Not System.IO.File.Exists(sLpath) = True Then
            System.IO.File.CreateText(sLpath).Close()
            Threading.Thread.Sleep(50)
        End If

        Dim sw As IO.StreamWriter
        sw = New IO.StreamWriter(sLpath, True)
        sw.WriteLine(Date.Now.ToString & " " & "|" & " " & nAppName & " " & "|" & " " & nStr)
        sw.Flush()
        sw.Close()
    End Sub
    Sub onURLBlockLog(ByVal nAppName As String, ByVal nStr As String)
        ' Same format for UrlBlock.log, but without On Error, so a write failure reaches the
        ' caller.
        If Not System.IO.File.Exists(sURLBlockpath) = True Then

            System.IO.File.CreateText(sURLBlockpath).Close()
            Threading.Thread.Sleep(50)
        End If

        Dim sw As IO.StreamWriter
        sw = New IO.StreamWriter(sURLBlockpath, True)
        sw.WriteLine(Date.Now.ToString & " " & "|" & " " & nAppName & " " & "|" & " " & nStr)
        sw.Flush()
        sw.Close()
    End Sub
    Sub CloseScanHandle()
        On Error Resume Next
        ' Closes only dbConn; CuConn stays open between calls.
        If dbConn.State = ConnectionState.Open Then dbConn.Close()
    End Sub

#Region "Pass"

    ''pass
    Sub GetOSArchitecture()
        ' Reads OSArchitecture from WMI's Win32_OperatingSystem and stores two per-user
        ' environment values: TSS and TSSx86 both get ManufactutePath, except on a "64-bit"
        ' system, where TSSx86 gets ManufactutePathx86. If the property is absent the "32-Bit"
        ' default stays, and a WMI failure writes the same pair as the 32-bit case.
        Try
            Dim OSArch As String = "32-Bit"
            Dim mos As New System.Management.ManagementClass("Win32_OperatingSystem")
            For Each mosObj As System.Management.ManagementObject In mos.GetInstances()
                For Each objprop As System.Management.PropertyData In mosObj.Properties
                    If objprop.Name = "OSArchitecture" Then
                        OSArch = objprop.Value.ToString
                        Exit For
                    End If
                Next
            Next
            If OSArch = "" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSS", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSSx86", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
            ElseIf LCase(OSArch) = "64-bit" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSS", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSSx86", ManufactutePathx86, Microsoft.Win32.RegistryValueKind.String)
            ElseIf OSArch = "32-Bit" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSS", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSSx86", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
            Else
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSS", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSSx86", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
            End If

        Catch ex As Exception
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSS", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Environment", "TSSx86", ManufactutePath, Microsoft.Win32.RegistryValueKind.String)
            Exit Sub
        End Try
    End Sub

#End Region

#Region "com is depricaded id will do the execute internal by using the last free solutins"
    Public Function ValidateFileURL(ByVal nstr As String) As String
        Dim vurl As String = "file:///" & nstr
        vurl = Replace(vurl, " ", "%20")
        vurl = Replace(vurl, "\", "/")
        Dim m As Integer = 32
        For m = 32 To 255
            vurl = Replace(vurl, " " & Hex(m), Chr(m), , , CompareMethod.Text)
        Next
        Return vurl
    End Function
    Public Function ValidateFileURL2(ByVal nstr As String) As String
        ' Gives the same result as ValidateFileURL; the prefix is added after the replacements
        ' instead of before.
        Dim vurl As String = nstr
        vurl = Replace(vurl, " ", "%20")
        vurl = Replace(vurl, "\", "/")
        Dim m As Integer = 32
        For m = 32 To 255
            vurl = Replace(vurl, " " & Hex(m), Chr(m), , , CompareMethod.Text)
        Next
        Return "file:///" & vurl
    End Function
    ''' <summary>
    ''' Runs for every onUrlBlock this class raises. With administrator rights it first records the
    ''' visit in tblUrlHistory; then, for Not Allow and Block, it sends the named browser to
    ''' Help\Error.html. Allow, or a browser name other than the three tested, changes nothing.
    ''' </summary>
    Private Sub cEngine32_onUrlBlock(ByRef nUrl As String, ByRef nUrlInfo As cUrlInfo) Handles Me.onUrlBlock
        If AdminRight.IsRunningAsAdmin() = True Then
            LoadDataBase(pw)
            ''check if alreadz blocked
            Dim dtDaoDAOEngine As New OleDb.OleDbCommand
            Dim tsql As String = ""
            ' The parameters are positional, so their order must follow the column list; date and
            ' time are stored as text in the current culture's short and long formats.
            tsql = "Insert Into tblUrlHistory(Url_String,Url_Access,Url_Error,Url_Navigate,Borwser,tDate,tTime) Values(?,?,?,?,?,?,?);"

            dtDaoDAOEngine = New OleDb.OleDbCommand(tsql, CuConn)
            dtDaoDAOEngine.Parameters.AddWithValue("?", If(nUrlInfo.UrlString, ""))
            dtDaoDAOEngine.Parameters.AddWithValue("?", If(nUrlInfo.UrlAccess, ""))
            dtDaoDAOEngine.Parameters.AddWithValue("?", If(nUrlInfo.UrlError, ""))
            dtDaoDAOEngine.Parameters.AddWithValue("?", If(nUrlInfo.UrlNavigate, ""))
            dtDaoDAOEngine.Parameters.AddWithValue("?", If(nUrlInfo.BorwserName, ""))
            dtDaoDAOEngine.Parameters.AddWithValue("?", Date.Now.ToShortDateString)
            dtDaoDAOEngine.Parameters.AddWithValue("?", Date.Now.ToLongTimeString)
            dtDaoDAOEngine.ExecuteNonQuery()
            Threading.Thread.Sleep(500)
            ' Closes dbConn, which LoadDataBase reopened; the insert ran on CuConn, which stays
            ' open.
            CloseScanHandle()
        End If

        With nUrlInfo
            Select Case .UrlAccess
                Case "Not Allow"
                    Select Case .BorwserName
                        Case "Internet Explorer"
                            Dim ShellWindows As New SHDocVw.ShellWindows
                            Dim ie As SHDocVw.InternetExplorer
                            Dim fileName As String
                            ' ShellWindows also lists file explorer windows, so only windows whose
                            ' host exe is iexplore are navigated, and every such window is.
                            For Each ie In ShellWindows
                                fileName = System.IO.Path.GetFileNameWithoutExtension(ie.FullName).ToLower()
                                If fileName.Equals("iexplore") Then

                                    Dim npath As String = My.Application.Info.DirectoryPath & "\Help\Error.html"
                                    ' validate our URL
                                    Dim targetURL As String = ValidateFileURL(npath)


                                    ' linked to an existing browser window, hence it opens it is the existing browser window
                                    ie.Navigate(targetURL)
                                End If
                            Next

                        Case "Mozilla Firefox"
                            Dim AppName As String = "Firefox"
                            Dim Browser As System.Diagnostics.Process = GetBrowser("firefox")
                            If Not Browser Is Nothing Then
                                ' Talks to the browser's DDE server under service Firefox and
                                ' topic WWW_GetWindowInfo; Integer.MaxValue as the timeout in
                                ' milliseconds leaves the waits practically unbounded.
                                Dim dde As New NDde.Client.DdeClient(AppName, "WWW_GetWindowInfo")
                                ' Estabilish the connection
                                dde.Connect()
                                dde.Request("URL", Integer.MaxValue) '' USUALLY more thatn 25000 ms
                                Dim npath As String = My.Application.Info.DirectoryPath & "\Help\Error.html"
                                ' validate our URL
                                Dim targetURL As String = ValidateFileURL2(npath)

                                dde.TryExecute(targetURL, Integer.MaxValue)
                                dde.Disconnect()
                            End If

                        Case "Google Chrome"
                            Dim Browser As System.Diagnostics.Process = GetBrowser("chrome")
                            If Not Browser Is Nothing Then
                                Dim npath As String = My.Application.Info.DirectoryPath & "\Help\Error.html"
                                ' Starts chrome with the error page's URL as its argument.
                                System.Diagnostics.Process.Start("chrome", ValidateFileURL(npath))
                            End If
                    End Select

                Case "Allow"

                ' Block takes the same steps as Not Allow above.
                Case "Block"
                    Select Case .BorwserName
                        Case "Internet Explorer"
                            Dim ShellWindows As New SHDocVw.ShellWindows
                            Dim ie As SHDocVw.InternetExplorer
                            Dim fileName As String
                            For Each ie In ShellWindows
                                fileName = System.IO.Path.GetFileNameWithoutExtension(ie.FullName).ToLower()
                                If fileName.Equals("iexplore") Then

                                    Dim npath As String = My.Application.Info.DirectoryPath & "\Help\Error.html"
                                    ' validate our URL
                                    Dim targetURL As String = ValidateFileURL(npath)


                                    ' linked to an existing browser window, hence it opens it is the existing browser window
                                    ie.Navigate(targetURL)
                                End If
                            Next

                        Case "Mozilla Firefox"
                            Dim AppName As String = "Firefox"
                            Dim Browser As System.Diagnostics.Process = GetBrowser("firefox")
                            If Not Browser Is Nothing Then


                                Dim dde As New NDde.Client.DdeClient(AppName, "WWW_GetWindowInfo")
                                ' Estabilish the connection
                                dde.Connect()
                                dde.Request("URL", Integer.MaxValue) '' USUALLY more thatn 25000 ms


                                Dim npath As String = My.Application.Info.DirectoryPath & "\Help\Error.html"

                                ' validate our URL
                                Dim targetURL As String = ValidateFileURL2(npath)


                                dde.TryExecute(targetURL, Integer.MaxValue)
                                dde.Disconnect()
                            End If
                        Case "Google Chrome"
                            Dim Browser As System.Diagnostics.Process = GetBrowser("chrome")
                            If Not Browser Is Nothing Then
                                Dim npath As String = My.Application.Info.DirectoryPath & "\Help\Error.html"
                                System.Diagnostics.Process.Start("chrome", ValidateFileURL(npath))
                            End If
                    End Select

            End Select

        End With
    End Sub

#End Region
#End Region


End Class
