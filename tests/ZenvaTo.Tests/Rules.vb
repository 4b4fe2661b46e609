' The rules the console rests on: server messages, Settings.xml, one browser window per name, and
' the popups' slots with one call popup at a time.
Public Class Rules

    ' Names and values are decoded and trimmed; a missing name or a value of the wrong kind reads
    ' as a default; each Parse forgets the pairs before it.
    Public Sub ParseReadsTypedValues()
        Dim message As New ServerMessages()
        message.Parse("http://chatserver.example/x.asp?popuptype=resizewindow&popupval1=%20640%20&popupval2=wide")
        Equal(PopupType.Resize, message.Type)
        Equal(640, message.Value1Integer)
        Equal(0, message.Value2Integer)
        Equal("", message.Value3String)
        message.Parse("popuptype=status&popupval1=2")
        Equal(UserState.Away, message.Value1State)
        Equal("", message.Value2String)
        message.Parse("popuptype=status")
        Equal(UserState.Offline, message.Value1State)
    End Sub

    ' A trailing & ends the last value; a repeated name, a type of another case or no type make
    ' the message Unknown.
    Public Sub ParseMarksBadMessagesUnknown()
        Dim message As New ServerMessages()
        message.Parse("popuptype=newvisitor&popupval1=Ann&")
        Equal(PopupType.NewVisitor, message.Type)
        Equal("Ann", message.Value1String)
        For Each bad As String In {"popuptype=status&popuptype=logoff", "popuptype=Status", "popupval1=2"}
            message.Parse(bad)
            Equal(PopupType.Unknown, message.Type)
        Next
    End Sub

    ' First run: Load writes Settings.xml with the default window size, and an empty login falls
    ' back to the default URL.
    Public Sub SettingsFirstRunWritesTheFile()
        File.Delete(SettingsFile)
        Dim settings As New Settings()
        settings.Load()
        Check(File.ReadAllText(SettingsFile).StartsWith("<Preference LaunchOnStartUp=""False"" ShowPopUps=""False"">"), "the file is written")
        Equal("http://chatserver.example/source/winapp/1.0.0/", settings.Login)
        Equal(New Size(450, 340), settings.Window.Size)
    End Sub

    ' Empty attributes load the defaults; what is changed is saved and loads again.
    Public Sub SettingsLoadDefaultsAndSave()
        File.WriteAllText(SettingsFile, "<Preference LaunchOnStartUp="""" ShowPopUps=""""><Window X="""" Y="""" Width="""" Height="""" /><URL Login="""" /></Preference>")
        Dim settings As New Settings()
        settings.Load()
        Equal(New Size(450, 340), settings.Window.Size)
        Check(Not settings.ShowPopUps AndAlso Not settings.IsModified, "loaded unchanged")
        settings.ShowPopUps = True
        settings.Window = New WindowSettings(10, 20, 300, 200)
        settings.Save()
        Dim again As New Settings()
        again.Load()
        Equal("True 10 20 {Width=300, Height=200} http://chatserver.example/source/winapp/1.0.0/", String.Join(" ", again.ShowPopUps, again.Window.Left, again.Window.Top, again.Window.Size, again.Login))
    End Sub

    ' A broken file loads nothing, and Save, with nothing changed, leaves it as it is.
    Public Sub SettingsLeaveABrokenFile()
        File.WriteAllText(SettingsFile, "<Preference")
        Dim settings As New Settings()
        settings.Load()
        Equal(Nothing, settings.Login)
        settings.Save()
        Equal("<Preference", File.ReadAllText(SettingsFile))
    End Sub

    ' One window per name, and the name is free again once its window closes.
    Public Sub BrowserOpensOneWindowPerName()
        Dim browsers As New Browser()
        Dim page As String = Application.StartupPath & "\NoConnection.html"
        For Each name As String In {"a", "a", "b"}
            browsers.Browse(page, name, 300, 200)
        Next
        Equal("a b", Windows())
        Application.OpenForms.OfType(Of frmBrowser).First(Function(w) CStr(w.Tag) = "a").Close()
        WaitFor(Function() Windows() = "b")
        browsers.Browse(page, "a", 300, 200)
        Equal("a b", Windows())
    End Sub

    ' A popup takes the lowest free slot; a second call popup is dropped while one is shown, and
    ' once it closes its slot and the call are free again.
    Public Sub PopupsTakeFreeSlots()
        Dim notifier As New Popup()
        Dim none As frmMain = Nothing
        notifier.ShowPopup("Ann", "/a", none)
        notifier.ShowPopup("Carl", none)
        notifier.ShowPopup("Dora", none)
        notifier.ShowPopup("Bob", "/b", none)
        Equal("0 Ann;1 Incoming Call Carl;2 Bob", Slots())
        Popups().First(Function(p) p.lblText.Text = "Ann").Close()
        notifier.ShowPopup("Eve", "/e", none)
        Equal("0 Eve;1 Incoming Call Carl;2 Bob", Slots())
        notifier.CloseCallPopup()
        WaitFor(Function() Slots() = "0 Eve;2 Bob")
        notifier.ShowPopup("Finn", none)
        Equal("0 Eve;1 Incoming Call Finn;2 Bob", Slots())
    End Sub

    Private Function Windows() As String
        Return String.Join(" ", Application.OpenForms.OfType(Of frmBrowser).Select(Function(w) CStr(w.Tag)).OrderBy(Function(tag) tag))
    End Function

    Private Function Slots() As String
        Return String.Join(";", Popups().OrderBy(Function(p) p.Index).Select(Function(p) p.Index & " " & p.lblText.Text & If(p.DontClose, " " & p.lblStatus.Text, "")))
    End Function

End Class
