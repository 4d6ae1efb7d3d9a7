' Stand-in for a browser engine: what Mono's WinForms WebBrowser calls, through mono-webkit.dll's
' Mono.WebKit.WebBrowser (written by Program.vb), when MONO_BROWSER_ENGINE=webkit. It renders nothing.
' Navigate loads the page over HTTP and raises the load events (Navigating, Navigated,
' DocumentCompleted) once, on the UI thread, after the call has returned; it follows
' <meta http-equiv="refresh">; Ctrl+A then Ctrl+C put the page on the clipboard as Html and Text.
' WEB_STANDIN_URL points every address at the web stand-in: https://host/path is loaded from
' WEB_STANDIN_URL & "host/path".
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Global.Mono.WebKit

    Public Class Engine

        Private Shared Focused As Engine
        Private Host As Control
        Private Address As String = "about:blank"
        Private Html As String = ""
        Private Selected As Boolean
        Private Loading As Integer
        Private WithEvents Refresh As New Timer()

        Shared Sub New()
            Application.AddMessageFilter(New KeyFilter())
        End Sub

        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            Host = Control.FromHandle(handle)
            Return True
        End Function

        Public Sub Go(url As String)
            Refresh.Stop()
            Loading += 1
            Dim ticket = Loading
            Host.BeginInvoke(New Action(Sub() Open(url, ticket)))
        End Sub

        ''' <summary>Loads the page unless a newer navigation came after it, and raises the load events.</summary>
        Private Sub Open(url As String, ticket As Integer)
            If ticket <> Loading Then Exit Sub
            Dim starting As New LoadStartedEventArgs(url, "")
            RaiseEvent LoadStarted(Me, starting)
            If starting.Cancel Then Exit Sub
            Address = url
            Selected = False
            Try
                Using client As New WebClient() With {.Encoding = Text.Encoding.UTF8}
                    Html = client.DownloadString(Regex.Replace(url, "^https?://", If(Environment.GetEnvironmentVariable("WEB_STANDIN_URL"), "http://")))
                End Using
            Catch ex As WebException
                Html = "<html><body>" & WebUtility.HtmlEncode(ex.Message) & "</body></html>"
            End Try
            RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(url))
            RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(url))
            Dim meta = Regex.Match(Html, "<meta\s+http-equiv=""?refresh""?\s+content=""(\d+)\s*;\s*url=([^""]+)""", RegexOptions.IgnoreCase)
            If meta.Success AndAlso ticket = Loading Then
                Refresh.Tag = New Uri(New Uri(url), WebUtility.HtmlDecode(meta.Groups(2).Value)).ToString()
                Refresh.Interval = Math.Max(1, CInt(meta.Groups(1).Value) * 1000)
                Refresh.Start()
            End If
        End Sub

        Private Sub Refresh_Tick(sender As Object, e As EventArgs) Handles Refresh.Tick
            Go(CStr(Refresh.Tag))
        End Sub

        ''' <summary>WebBrowser.Refresh. Mono's Control.OnEnabledChanged calls Refresh to repaint, and each
        ''' modal MsgBox disables and enables the form: that repaint loads nothing, as with IE.</summary>
        Public Sub Reload([option] As ReloadOption)
            If New StackTrace().GetFrames().Any(Function(f) f.GetMethod().Name = "OnEnabledChanged") Then Exit Sub
            Go(Address)
        End Sub

        Public Sub FocusIn(focus As FocusOption)
            Focused = Me
        End Sub

        ''' <summary>Sees the keys that reach the program: Ctrl+A selects the focused page, Ctrl+C copies it.</summary>
        Private Class KeyFilter
            Implements IMessageFilter

            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                If m.Msg <> &H100 OrElse Control.ModifierKeys <> Windows.Forms.Keys.Control OrElse Focused Is Nothing Then Return False
                Select Case CInt(m.WParam)
                    Case Windows.Forms.Keys.A
                        Focused.Selected = True
                    Case Windows.Forms.Keys.C
                        If Focused.Selected Then
                            Dim page As New DataObject()
                            page.SetData(DataFormats.Html, Focused.Html)
                            page.SetData(DataFormats.Text, WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(Focused.Html, "<(script|style)[^>]*>.*?</\1>|<[^>]+>", " ", RegexOptions.Singleline Or RegexOptions.IgnoreCase), "\s+", " ")).Trim())
                            Clipboard.SetDataObject(page)
                        End If
                End Select
                Return False
            End Function
        End Class

        Public ReadOnly Property Navigation As INavigation
            Get
                Return CType(Me, INavigation)
            End Get
        End Property

        Public Event LoadStarted As LoadStartedEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler
    End Class
End Namespace
