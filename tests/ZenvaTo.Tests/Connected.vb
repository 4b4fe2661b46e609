' The console started with the chat server stand-in, as the README starts it: the tests run in
' turn on one frmMain.
Imports System.Reflection
Imports Microsoft.Win32

Public Class Connected

    Private ReadOnly _sentBack As New List(Of String)

    ' A first start shows the window and tray icon, writes Settings.xml, loads the
    ' login URL, and the operator page's logininfo puts the console Online.
    Public Sub StartsAndLogsIn()
        File.Delete(SettingsFile)
        Start()
        WaitFor(Function() Window.Text = "ZenvaTo Operator Console - Online")
        Check(File.Exists(SettingsFile), "Settings.xml is written on first run")
        Check(OnConsole(Function() Window.Visible AndAlso Window.niTrayIcon.Visible AndAlso Window.miOnline.Checked), "window, tray icon and Online checked")
        Equal(Window.Text, OnConsole(Function() Window.niTrayIcon.Text))
        Equal("2E9E4F", TrayColour())
        Equal(Server & "source/winapp/1.0.0/", OnConsole(Function() Url(Window.wbBrowser)))
        AddHandler Window.wbBack.BeforeNavigate2, Sub(sender, e) _sentBack.Add(CStr(e.uRL))
    End Sub

    ' No popup while Show PopUps is off; once it is on, visitor popups stack at
    ' the bottom right and close after 5 s, while the call popup stays until incomingdone.
    Public Sub PopupsFollowTheServer()
        Browse("off.html", Cmd("popuptype=newvisitor&popupval1=Ann&popupval2=/shop.html") & Cmd("popuptype=resizewindow&popupval1=600&popupval2=400"))
        WaitFor(Function() Window.Size = New Size(600, 400))
        Equal(0, Popups().Length)
        Click(Window.miShowPopUps)
        WaitFor(Function() Window.miShowPopUps.Checked)
        Browse("on.html", Cmd("popuptype=newvisitor&popupval1=Ann&popupval2=/shop.html") & Cmd("popuptype=newvisitor&popupval1=Bob&popupval2=/cart.html") & Cmd("popuptype=incoming&popupval1=Carl"))
        WaitFor(Function() Popups().Length = 3 AndAlso Popups().All(Function(p) p.Height = frmPopup.PopupHeight))
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim shown As String = OnConsole(Function() String.Join(";", Popups().OrderBy(Function(p) p.Index).Select(Function(p) String.Join(" ", p.Visible, p.TopMost, p.Right - area.Width, area.Height - p.Bottom, p.lblText.Text, p.lblStatus.Text, p.lblPage.Text))))
        Equal("True True 0 0 Ann is on your site /shop.html;True True 0 74 Bob is on your site /cart.html;True True 0 148 Incoming Call Carl Click for details", shown)
        WaitFor(Function() Popups().Length = 1)
        Equal("Incoming Call", OnConsole(Function() Popups()(0).lblText.Text))
        Browse("done.html", Cmd("popuptype=incomingdone"))
        WaitFor(Function() Popups().Length = 0)
    End Sub

    ' Status from the server sets the state; logoff sends wLogoff.asp, whose reply puts
    ' the console Offline.
    Public Sub ServerSetsTheState()
        Browse("away.html", Cmd("popuptype=status&popupval1=2"))
        WaitFor(Function() Window.miAway.Checked AndAlso Window.Text.EndsWith("Away"))
        Equal("E0A020", TrayColour())
        Browse("logoff.html", Cmd("popuptype=logoff"))
        WaitFor(Function() Window.miOffline.Checked)
        Equal(Server & "7/Winapp/1.0/wLogoff.asp?groupid=7&operatorid=42&action=logoff", OnConsole(Function() Url(Window.wbBrowser)))
        Equal("808080", TrayColour())
        LogIn()
    End Sub

    ' resizewindow sizes the window; newwindow opens one window per name, captioned with
    ' its page's title.
    Public Sub ServerOpensWindows()
        Dim open As String = Cmd("popuptype=newwindow&popupval1=" & Page("chat.html", "Chat with Ann") & "&popupval2=chat&popupval3=300&popupval4=200")
        Browse("windows.html", Cmd("popuptype=resizewindow&popupval1=500&popupval2=380") & open & open)
        WaitFor(Function() Window.Size = New Size(500, 380) AndAlso Application.OpenForms.OfType(Of frmBrowser).Any(Function(b) b.Text = "chat.html"))
        Dim chat As frmBrowser = Application.OpenForms.OfType(Of frmBrowser).Single()
        Window.Invoke(Sub() chat.Close())
    End Sub

    ' A newer version than the console's sends the browser to the given address; an older
    ' one does nothing.
    Public Sub NewerVersionNavigates()
        Dim navigated As New List(Of String)
        AddHandler Window.wbBrowser.BeforeNavigate2, Sub(sender, e) navigated.Add(CStr(e.uRL))
        Dim old As String = Browse("old.html", Cmd("popuptype=versionwinapp&popupval1=0.9&popupval2=" & Server & "stale.html"))
        WaitFor(Function() Not Window.wbBrowser.Busy AndAlso Url(Window.wbBrowser) = old)
        ' A send would follow within tmrClose's 100 ms.
        Thread.Sleep(500)
        Browse("new.html", Cmd("popuptype=versionwinapp&popupval1=9.0&popupval2=" & Server & "download.html"))
        WaitFor(Function() navigated.Contains(Server & "download.html"))
        Check(Not navigated.Contains(Server & "stale.html"), "an older version does nothing")
    End Sub

    ' A command reaches DoCommand from a frame, from a navigated URL and from the hidden
    ' back browser.
    Public Sub CommandsAreFoundAnywhere()
        Page("frame.html", Cmd("popuptype=resizewindow&popupval1=510&popupval2=390"))
        Browse("frames.html", "<iframe src=""frame.html""></iframe>")
        WaitFor(Function() Window.Size = New Size(510, 390))
        Window.Invoke(Sub() Window.wbBrowser.Navigate(Server & "none.html?" & Cmd("popuptype=resizewindow&popupval1=520&popupval2=400")))
        WaitFor(Function() Window.Size = New Size(520, 400))
        Dim back As String = Page("back.html", Cmd("popuptype=resizewindow&popupval1=530&popupval2=410"))
        Window.Invoke(Sub() Window.wbBack.Navigate2(back))
        WaitFor(Function() Window.Size = New Size(530, 410))
    End Sub

    ' Logged in, the tray's Away and Offline send status=N and the state follows; the
    ' server's reply to Offline forgets the login, so Online then asks to log back in.
    Public Sub TrayChangesTheState()
        Click(Window.miAway)
        WaitFor(Function() Window.miAway.Checked)
        Equal("E0A020", TrayColour())
        Equal(Server & "7/Winapp/1.0/wServer.asp?groupid=7&operatorid=42&status=2&action=status", _sentBack.Last())
        Click(Window.miOffline)
        WaitFor(Function() Not Window.wbBack.Busy AndAlso Url(Window.wbBack).Contains("status=0"))
        Check(OnConsole(Function() Window.miOffline.Checked), "Offline")
        Click(Window.miOnline)
        Check(WaitMessage().StartsWith("To go back into online or away mode, you must log back in"), "the login is forgotten")
        Check(OnConsole(Function() Window.miOffline.Checked), "still Offline")
        LogIn()
    End Sub

    ' Launch on Startup writes, then deletes, the ZenvaTo value of the Run key.
    Public Sub LaunchOnStartupSetsTheRunKey()
        Const run As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
        Click(Window.miLaunchOnStartup)
        WaitFor(Function() Window.miLaunchOnStartup.Checked)
        Equal(Application.ExecutablePath, Registry.GetValue(run, "ZenvaTo", Nothing))
        Click(Window.miLaunchOnStartup)
        WaitFor(Function() Not Window.miLaunchOnStartup.Checked)
        Equal(Nothing, Registry.GetValue(run, "ZenvaTo", Nothing))
    End Sub

    ' ZenvaTo Help opens a window captioned with the help page's title.
    Public Sub HelpOpensTheHelpPage()
        Click(Window.miHelp)
        WaitFor(Function() Application.OpenForms.OfType(Of frmBrowser).Any(Function(b) b.Text = "ZenvaTo Help"))
    End Sub

    ' The close button only hides the window and a tray double-click shows it again;
    ' Exit, logged in, sends closewinapp and exits on the server's reply, saving the settings.
    Public Sub ExitWaitsForTheServer()
        Window.Invoke(Sub() Window.Close())
        Check(OnConsole(Function() Not Window.Visible), "hidden")
        Window.Invoke(Sub() GetType(NotifyIcon).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window.niTrayIcon, {EventArgs.Empty}))
        Check(OnConsole(Function() Window.Visible), "shown again")
        Click(Window.miExit)
        Check(Exited(), "the program exits")
        Equal(Server & "7/Winapp/1.0/wServer.asp?groupid=7&operatorid=42&action=closewinapp", _sentBack.Last())
        Check(File.ReadAllText(SettingsFile).Contains("ShowPopUps=""True"""), "the settings are saved")
    End Sub

    Private Sub LogIn()
        Window.Invoke(Sub() Window.wbBrowser.Navigate(Server & "source/winapp/1.0.0/"))
        WaitFor(Function() Window.miOnline.Checked)
    End Sub

End Class
