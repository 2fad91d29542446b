' Polls the enabled browsers for their current URL and passes each one to the engine for a block
' check, and shows an alert window when the engine raises onUrlBlock. Load builds the engine,
' reads its registry settings, clears the OffURLBrowsers flag and hides the form. Timer2 runs
' Find, which reads the enabled-browser list, looks up each browser through CurrentUrl and starts
' or stops the polling timers (Timer1 for Explorer, Timer3 for Firefox, Timer5 for Chrome), whose
' ticks call CekOneURL. The LastString keys are shared between the block handler, which skips
' alerts for keys already stored, and Find, which clears them. Timer4 sets CurrentUrl.UserOff,
' which both Find and the block handler read.
Imports TScanner
Imports TEngine
Imports OleDb
Imports Microsoft.Win32
Imports NDde
Public Class frmUrl
    Private browser As String
    Private className As String
    Friend WithEvents SearchFile As TScanner.cFileSearch
    Friend WithEvents Engine32 As TEngine.cEngine32
    Private AlertWindow As frmAlertWindow
    Dim uSQL As String
    Dim ucmd As New OleDbCommand
    Dim uadp As New OleDbDataAdapter
    Dim udts As New DataSet
    ''' <summary>
    ''' Indices 0 to 20 give 21 slots, each either empty or a "url|browser name" key; Find splits a
    ''' key on "|" and reads part 1 as the browser name.
    ''' </summary>
    Dim LastString(20) As String
    Dim freeSlot As Integer

    ''' <summary>
    ''' GetValue yields the "" default when the value named by Engine32.OSName is missing or empty,
    ''' and in that case the engine settings are not read at all.
    ''' </summary>
    Sub DBLOAD()
        If My.Computer.Registry.GetValue(Engine32.HKEYCU, Engine32.OSName, "") = "" Then
            Exit Sub
        End If
        Engine32.ReadRegistrys()
    End Sub
    Private Sub frmUrl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SearchFile = New cFileSearch
        Engine32 = New TEngine.cEngine32()
        DBLOAD()
        ' Writing "0" clears the pause flag that Timer2_Tick checks, so polling runs after each
        ' start until something sets it to "1".
        My.Computer.Registry.SetValue(Engine32.HKEYCU, "OffURLBrowsers", "0", Microsoft.Win32.RegistryValueKind.String)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Raised by the engine for a blocked URL; duplicate url-and-browser pairs are dropped so that
    ''' the same page does not pop a second alert.
    ''' </summary>
    Private Sub Engine32_onUrlBlock(ByRef nUrl As String, ByRef nUrlInfo As TEngine.cUrlInfo) Handles Engine32.onUrlBlock
        Try
            AlertWindow = New frmAlertWindow
            freeSlot = 0
            For Xa As Integer = 0 To 20
                If Trim(LastString(Xa)) <> "" Then
                    If nUrlInfo.UrlString & "|" & nUrlInfo.BorwserName = LastString(Xa) Then
                        Exit Sub
                    ElseIf freeSlot = Xa Then
                        freeSlot = freeSlot + 1
                    End If
                End If
            Next
            ' freeSlot passes only the occupied slots at the front, so the new key goes into the
            ' first free slot; with all 21 taken it replaces slot 0.
            LastString(freeSlot Mod 21) = nUrlInfo.UrlString & "|" & nUrlInfo.BorwserName
            AlertWindow.Display(nUrlInfo)
            ' After the alert is shown, Timer2 is set from UserOff; within this file this is the
            ' only place that turns Timer2 back on once it is off.
            Threading.Thread.Sleep(100)
            If CurrentUrl.UserOff = True Then
                Timer2.Enabled = False
            Else
                Timer2.Enabled = True
            End If
        Catch ex As Exception
            ' Any error in the handler is reported in a message box, with the handler's name
            ' appended so the source can be told apart.
            MsgBox(ex.Message & " : Engine32_onUrlBlock")
        End Try
    End Sub

    Private Sub tsMnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMnuExit.Click
        Me.Close()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' A registry value of "1" pauses Find without stopping Timer2 itself.
        If My.Computer.Registry.GetValue(Engine32.HKEYCU, "OffURLBrowsers", "0") = "1" Then
            Exit Sub
        End If
        Find()
    End Sub
    Sub Find()
        Dim explorerOn, firefoxOn, chromeOn As Boolean
        Dim urls, urls2, urls3 As String

        ' Any exception ends the current pass silently, and the next Timer2 tick starts over.
        Try
            explorerOn = False
            firefoxOn = False
            chromeOn = False

            Engine32.ReadRegistrys()
            If Engine32.URLBrowsers <> "" Then
                ' For example, "Explorer|Chrome" sets explorerOn and chromeOn; names other than
                ' the three listed are ignored.
                Dim browserNames() As String = Split(Engine32.URLBrowsers, "|", -1, CompareMethod.Text)
                For a As Int16 = 0 To UBound(browserNames)
                    If browserNames(a) = "Explorer" Then
                        explorerOn = True
                    Else
                        If browserNames(a) = "Firefox" Then
                            firefoxOn = True
                        Else
                            If browserNames(a) = "Chrome" Then
                                chromeOn = True
                            End If
                        End If
                    End If
                Next
                CurrentUrl.proc = CurrentUrl.GetBrowser("IEXPLORE")
                CurrentUrl.proc2 = CurrentUrl.GetBrowser("Firefox")
                CurrentUrl.proc3 = CurrentUrl.GetBrowser("Chrome")
                ' The block below runs when OffWebScann is true or UserOff is not true; otherwise
                ' the pass ends with no timer or key changes.
                If CurrentUrl.OffWebScann = True Or Not CurrentUrl.UserOff = True Then
                    If explorerOn = True Then
                        ' When the lookup returns a process, Explorer polling stops and UserOff is
                        ' reset; the URL is read and Timer1 started only when the lookup returns
                        ' Nothing.
                        If Not CurrentUrl.proc Is Nothing Then
                            Timer1.Stop()
                            Timer1.Enabled = False
                            CurrentUrl.UserOff = False
                        Else
                            urls = CurrentUrl.GetIEUrl
                            If urls <> "" Then

                                ' The label shows the last URL read, and Timer1 then hands it to
                                ' the engine on each tick.
                                Label1.Text = urls
                                Label1.Refresh()
                                Timer1.Enabled = True
                                Timer1.Start()
                            Else
                                Timer1.Stop()
                                Timer1.Enabled = False
                            End If
                        End If
                    End If

                    If chromeOn = True Then
                        ' Same pattern as Explorer, using proc3, Label3 and Timer5.
                        If Not CurrentUrl.proc3 Is Nothing Then
                            Timer5.Stop()
                            Timer5.Enabled = False
                            CurrentUrl.UserOff = False
                        Else
                            urls3 = CurrentUrl.GetChromeUrl
                            If urls3 <> "" Then
                                If urls3 <> "" Then
                                    Label3.Text = urls3
                                    Label3.Refresh()
                                    Timer5.Enabled = True
                                    Timer5.Start()
                                Else
                                    Timer5.Stop()
                                    Timer5.Enabled = False
                                End If
                            End If
                        End If
                    End If

                    If firefoxOn = True Then
                        ' Same pattern as Explorer, using proc2, Label2 and Timer3.
                        If Not CurrentUrl.proc2 Is Nothing Then
                            Timer3.Stop()
                            Timer3.Enabled = False
                            CurrentUrl.UserOff = False
                        Else
                            urls2 = CurrentUrl.GetFirefoxUrl
                            If urls2 <> "" Then
                                If urls2 <> "" Then
                                    Label2.Text = urls2
                                    Label2.Refresh()
                                    Timer3.Enabled = True
                                    Timer3.Start()
                                Else
                                    Timer3.Stop()
                                    Timer3.Enabled = False
                                End If
                            End If
                        End If

                        ' Clears stored keys for browsers whose lookup returned Nothing, so that a
                        ' later block of the same URL in that browser alerts again; for example
                        ' "x|Google Chrome" is cleared when proc3 is Nothing.
                        For bx As Integer = 0 To 20
                            If Trim(LastString(bx)) <> "" Then
                                Dim keyParts() As String = Split(LastString(bx), "|", -1, CompareMethod.Text)
                                ' The browser names compared here must match the labels URLFIND,
                                ' URLFIND2 and URLFIND3 pass to CekOneURL.
                                If keyParts(1) = "Internet Explorer" And CurrentUrl.proc Is Nothing Then
                                    LastString(bx) = ""
                                Else
                                    If keyParts(1) = "Mozilla Firefox" And CurrentUrl.proc2 Is Nothing Then
                                        LastString(bx) = ""
                                    Else
                                        If keyParts(1) = "Google Chrome" And CurrentUrl.proc3 Is Nothing Then
                                            LastString(bx) = ""
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' When Firefox is not enabled, the same key cleanup runs and the pass then
                        ' ends.
                        For bx As Integer = 0 To 20
                            If Trim(LastString(bx)) <> "" Then
                                Dim keyParts() As String = Split(LastString(bx), "|", -1, CompareMethod.Text)
                                If keyParts(1) = "Internet Explorer" And CurrentUrl.proc Is Nothing Then
                                    LastString(bx) = ""
                                Else
                                    If keyParts(1) = "Mozilla Firefox" And CurrentUrl.proc2 Is Nothing Then
                                        LastString(bx) = ""
                                    Else
                                        If keyParts(1) = "Google Chrome" And CurrentUrl.proc3 Is Nothing Then
                                            LastString(bx) = ""
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        Exit Sub
                    End If

                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        URLFIND()
    End Sub
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        URLFIND2()
    End Sub
    ''' <summary>
    ''' An Explorer URL is checked only when it is non-empty, and it is labelled "Internet Explorer"
    ''' for the engine.
    ''' </summary>
    Private Sub URLFIND()
        Dim URLS As String
        URLS = CurrentUrl.GetIEUrl

        If URLS <> "" Then
            Engine32.CekOneURL(URLS, "Internet Explorer")
        Else

        End If
    End Sub
    Private Sub URLFIND2()
        Dim URLS As String
        URLS = CurrentUrl.GetFirefoxUrl

        If URLS <> "" Then
            ' A Firefox URL that begins with a quoted "about:" prefix, quote marks included, is
            ' never sent to the engine.
            If URLS.StartsWith(ControlChars.Quote & "about:" & ControlChars.Quote) = True Then
                Exit Sub
            End If
            Engine32.CekOneURL(URLS, "Mozilla Firefox")
        Else

        End If
    End Sub
    Private Sub URLFIND3()
        Dim URLS As String
        URLS = CurrentUrl.GetChromeUrl

        If URLS <> "" Then
            ' An empty Chrome read skips the check; otherwise the engine receives the URL under
            ' the "Google Chrome" label.
            Engine32.CekOneURL(CurrentUrl.GetChromeUrl, "Google Chrome")
        Else

        End If
    End Sub
    ''' <summary>
    ''' UserOff is recomputed from the process lookups; the browsers are checked in the order
    ''' Explorer, Firefox, Chrome, so the last enabled one decides. For example, with Explorer and
    ''' Chrome enabled, a found Explorer process and no Chrome process leave UserOff False.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Engine32.ReadRegistrys()
        If Engine32.URLBrowsers <> "" Then
            Dim explorerOn, firefoxOn, chromeOn As Boolean
            explorerOn = False
            firefoxOn = False
            chromeOn = False
            Dim browserNames() As String = Split(Engine32.URLBrowsers, "|", -1, CompareMethod.Text)
            For a As Int16 = 0 To UBound(browserNames)
                If browserNames(a) = "Explorer" Then
                    explorerOn = True
                Else
                    If browserNames(a) = "Firefox" Then
                        firefoxOn = True
                    Else
                        If browserNames(a) = "Chrome" Then
                            chromeOn = True
                        End If
                    End If
                End If
            Next
            CurrentUrl.proc = CurrentUrl.GetBrowser("IEXPLORE")
            CurrentUrl.proc2 = CurrentUrl.GetBrowser("Firefox")

            CurrentUrl.proc3 = CurrentUrl.GetBrowser("chrome")


            ' An enabled browser whose lookup returns a process sets UserOff True, and one
            ' returning Nothing sets it False.
            If explorerOn = True Then
                If CurrentUrl.proc Is Nothing Then
                    CurrentUrl.UserOff = False
                Else
                    CurrentUrl.UserOff = True
                End If
            End If
            If firefoxOn = True Then
                If CurrentUrl.proc2 Is Nothing Then
                    CurrentUrl.UserOff = False
                Else
                    CurrentUrl.UserOff = True
                End If
            End If
            If chromeOn = True Then
                If CurrentUrl.proc3 Is Nothing Then
                    CurrentUrl.UserOff = False
                Else
                    CurrentUrl.UserOff = True
                End If
            End If

        End If
    End Sub

    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        URLFIND3()
    End Sub

End Class
