' A second console in the same process, the console's own process ending on
' closewinapp, and the end of the Windows session.
Imports System.Reflection

Public Class EndOfSession

    ' A second frmMain, in a process whose first one holds the instance mutex, says so and
    ' ends the process.
    Public Sub SecondInstanceEnds()
        Dim second As New ProcessStartInfo("mono", """" & Application.ExecutablePath & """ second")
        second.UseShellExecute = False
        second.RedirectStandardOutput = True
        Dim run As Process = Process.Start(second)
        Dim output As String = run.StandardOutput.ReadToEnd()
        Check(run.WaitForExit(20000), "the process ends")
        Check(output.Contains("One instance of ZenvaTo can be run at a time."), "the message")
        Check(Not output.Contains("still running"), "it ends at once")
    End Sub

    ' WM_ENDSESSION sends closewinapp and exits.
    Public Sub EndOfSessionSendsCloseAndExits()
        Start()
        WaitFor(Function() Window.miOnline.Checked)
        Dim sent As New List(Of String)
        AddHandler Window.wbBack.BeforeNavigate2, Sub(sender, e) sent.Add(CStr(e.uRL))
        Window.Invoke(Sub() GetType(frmMain).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Message.Create(Window.Handle, 22, IntPtr.Zero, IntPtr.Zero)}))
        Check(Exited(), "the program exits")
        Equal(Server & "7/Winapp/1.0/wServer.asp?groupid=7&operatorid=42&action=closewinapp", sent.Single())
    End Sub

    ' Exit as a user runs it: ZenvaTo.exe in a process of its own, with a window open besides
    ' its own, ends by itself on the server's closewinapp.
    Public Sub ClosewinappEndsTheProcess()
        Dim login As String = Page("exit.html", Cmd("popuptype=newwindow&popupval1=" & Page("chat.html", "Chat") & "&popupval2=chat&popupval3=300&popupval4=200") & Cmd("popuptype=closewinapp"))
        File.WriteAllText(SettingsFile, "<Preference LaunchOnStartUp=""False"" ShowPopUps=""False""><Window X=""10"" Y=""10"" Width=""400"" Height=""300"" /><URL Login=""" & login & """ /></Preference>")
        Dim console As Process = Process.Start("mono", """" & Path.Combine(Application.StartupPath, "ZenvaTo.exe") & """")
        Dim ended As Boolean = console.WaitForExit(20000)
        If Not ended Then console.Kill()
        Check(ended, "the process ends by itself")
        Equal(0, console.ExitCode)
    End Sub

End Class
