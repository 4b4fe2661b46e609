' The console started with no connection and saved settings: the window, the
' tray and Exit when not logged in.
Imports System.Net

Public Class NoConnection

    ' The saved window is loaded and kept on screen by IsSmall, and with no
    ' connection the NoConnection.html page is shown.
    Public Sub StartsOnTheNoConnectionPage()
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", 9)
        File.WriteAllText(SettingsFile, "<Preference LaunchOnStartUp="""" ShowPopUps=""True""><Window X=""-1000"" Y=""60"" Width=""300"" Height=""200"" /><URL Login="""" /></Preference>")
        Start()
        WaitFor(Function() Window.wbBrowser.Document IsNot Nothing)
        Equal(Application.StartupPath & "\NoConnection.html", OnConsole(Function() Url(Window.wbBrowser)))
        Check(OnConsole(Function() Window.wbBrowser.Text).Contains("There is no connection"), "the page's text is shown")
        Equal(New Size(300, 200), OnConsole(Function() Window.ClientSize))
        Equal(New Point(100 - Window.Width, 60), OnConsole(Function() Window.Location))
        Check(OnConsole(Function() Window.miShowPopUps.Checked AndAlso Window.miOffline.Checked), "Show PopUps loaded, Offline")
    End Sub

    ' Not logged in, the tray's state items only say so.
    Public Sub TrayStateNeedsALogin()
        Click(Window.miAway)
        Check(WaitMessage().StartsWith("To go back into online or away mode, you must log back in"), "the message")
        Check(OnConsole(Function() Window.miOffline.Checked AndAlso Not Window.miAway.Checked), "still Offline")
    End Sub

    ' A move is recorded, and Exit, not logged in, exits and saves it.
    Public Sub ExitSavesTheMovedWindow()
        Window.Invoke(Sub() Window.Location = New Point(150, 120))
        Click(Window.miExit)
        Check(Exited(), "the program exits")
        Check(File.ReadAllText(SettingsFile).Contains("<Window X=""150"" Y=""120"" Width=""300"" Height=""200"" />"), "the window is saved")
    End Sub

End Class
