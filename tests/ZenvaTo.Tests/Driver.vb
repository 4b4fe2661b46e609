' Drives the console as a person would: frmMain started as the program starts it, on a thread of
' its own, each step done on that thread; pages written for the chat server stand-in to serve.
Imports System.Reflection

Module Driver

    Public Window As frmMain
    Public Const Server As String = "http://chatserver.example/"
    Public ReadOnly SettingsFile As String = Path.Combine(Application.StartupPath, "Settings.xml")
    Private _thread As Thread
    Private _click As IAsyncResult

    Sub Start()
        _thread = New Thread(AddressOf frmMain.Main)
        _thread.SetApartmentState(ApartmentState.STA)
        _thread.Start()
        WaitFor(Function() Application.OpenForms.OfType(Of frmMain).Any())
        Window = Application.OpenForms.OfType(Of frmMain).First()
    End Sub

    ' True once the console's thread has ended, that is, once the program has exited.
    Function Exited() As Boolean
        Return _thread.Join(10000)
    End Function

    ' Waits up to 10 s for the condition, read on the console's thread once there is one.
    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do Until If(Window Is Nothing, condition(), CBool(Window.Invoke(condition)))
            If Date.Now > deadline Then Throw New TimeoutException("waited in vain for " & condition.Method.Name)
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
    End Sub

    Function OnConsole(Of T)(ByVal read As Func(Of T)) As T
        Return CType(Window.Invoke(read), T)
    End Function

    ' Clicks without waiting, since the click may show a message box.
    Sub Click(ByVal item As MenuItem)
        _click = Window.BeginInvoke(New Action(AddressOf item.PerformClick))
    End Sub

    ' Waits for the message box that the last click shows, closes it, waits for the click to end,
    ' and returns the box's text.
    Function WaitMessage() As String
        Dim box As Form = Nothing
        WaitFor(Function()
                    box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                    Return box IsNot Nothing
                End Function)
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        box.BeginInvoke(New Action(AddressOf box.Close))
        If _click IsNot Nothing Then _click.AsyncWaitHandle.WaitOne(10000)
        Return text
    End Function

    ' Writes a page for the chat server stand-in to serve and returns its address.
    Function Page(ByVal name As String, ByVal body As String) As String
        File.WriteAllText(Path.Combine(Environment.GetEnvironmentVariable("ZENVATO_PAGES"), name), "<html><head><title>" & name & "</title></head><body>" & body & "</body></html>")
        Return Server & name
    End Function

    Function Cmd(ByVal message As String) As String
        Return "<!--Popup:" & message & "Popup-->"
    End Function

    Function Browse(ByVal name As String, ByVal body As String) As String
        Dim address As String = Page(name, body)
        Window.Invoke(Sub() Window.wbBrowser.Navigate(address))
        Return address
    End Function

    ' The address of the page the browser holds.
    Function Url(ByVal browser As AxSHDocVw.AxWebBrowser) As String
        Return CType(browser.Document, mshtml.HTMLDocument).url
    End Function

    ' The colour of the tray icon, as RRGGBB.
    Function TrayColour() As String
        Return OnConsole(Function() (Window.niTrayIcon.Icon.ToBitmap().GetPixel(8, 8).ToArgb() And &HFFFFFF).ToString("X6"))
    End Function

    Function Popups() As frmPopup()
        Return Application.OpenForms.OfType(Of frmPopup).ToArray()
    End Function

    Sub Check(ByVal condition As Boolean, ByVal what As String)
        If Not condition Then Throw New Exception("not so: " & what)
    End Sub

    Sub Equal(ByVal expected As Object, ByVal actual As Object)
        If Not Equals(expected, actual) Then Throw New Exception(String.Format("expected <{0}>, got <{1}>", expected, actual))
    End Sub

End Module
