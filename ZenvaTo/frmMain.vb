Imports System.IO
Imports System.Web
Imports mshtml

Partial Public Class frmMain

	Public Sub New()
		MyBase.New()

		If _instance.AlreadyExists Then
			MessageBox.Show("One instance of ZenvaTo can be run at a time. Please close any open ZenvaTo sessions and try again.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			_instance.Dispose()
			' Need to dispose and kill the current process before continuing because GC won't be able to run before the InitializeComponet and it will run into problems when the application is exit
			Process.GetCurrentProcess.Kill()
		End If

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Private _menuClosing As Boolean = False
	Private _inCommand As Boolean = False
	Private _popup As New Popup
	Private _user As New User
	Private _settings As New Settings
	Private _instance As New InstanceController
	Private _browsers As New Browser
	Private _loginInfo As LoginInfo
	Private _response As String = String.Empty

#Region " Inner class "
	Private Class LoginInfo
		Private _operatorID As String = String.Empty
		Private _groupID As String = String.Empty
		Private _groupStr As String = String.Empty
		Private _server As String = String.Empty

		Public ReadOnly Property OperatorID() As String
			Get
				Return _operatorID
			End Get
		End Property
		Public ReadOnly Property GroupID() As String
			Get
				Return _groupID
			End Get
		End Property
		Public ReadOnly Property GroupStr() As String
			Get
				Return _groupStr
			End Get
		End Property
		Public ReadOnly Property Server() As String
			Get
				Return _server
			End Get
		End Property

		Public Sub New(ByVal groupID As String, ByVal operatorID As String, ByVal server As String)
			_server = server
			_operatorID = operatorID
			_groupID = groupID
			If groupID = "9" Then
				_groupStr = "9-beta"
			Else
				_groupStr = _groupID
			End If
		End Sub
	End Class
#End Region

	<STAThread()> Public Shared Sub Main()
		Application.Run(New frmMain)
	End Sub

	Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Load up the settings (location, page, etc)
		_settings.Load()

		' Synchronize state and settings
		_user.State = UserState.Offline
		SyncSettings()
		SyncUserState()

		' Set the form size
		Me.ClientSize = _settings.Window.Size
		Me.Location = New Point(_settings.Window.Left, _settings.Window.Top)
		' Makes sure the new size and location are ok (window totally viewable)
		Me.IsSmall()

		' If no connection is active, display a special page
		If Not Internet.IsConnected Then
			wbBrowser.Navigate2(Defaults.URL.NoConnectionPage())
		Else
			' Load the settings pages
			wbBrowser.Navigate(_settings.Login)
		End If
	End Sub

	Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		If Not _menuClosing Then
			'Dont close, minimise to tray only
			Me.Hide()
			e.Cancel = True
			Exit Sub
		Else
			'Save a couple of settings that the user may have changed
			_settings.Save()
			'Get rid of the resource leaking instance object
			_instance.Dispose()
			'Take the icon out of the tray while the display is still there
			niTrayIcon.Visible = False
		End If
	End Sub

#Region "Window functions"
	Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		If Me.WindowState = FormWindowState.Normal And Me.Visible Then
			Me.IsSmall()
			_settings.Window = New WindowSettings(_settings.Window.Left, _settings.Window.Top, Me.ClientSize)
		End If
	End Sub

	'This is for the settings for the save window position and size.
	Private Sub frmMain_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Move
		If Me.WindowState = FormWindowState.Normal And Me.Visible Then
			Me.IsSmall()
			_settings.Window = New WindowSettings(Me.Left, Me.Top, _settings.Window.Size)
		End If
	End Sub
#End Region

#Region "Menu Handlers"
	Private Sub niTrayIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles niTrayIcon.DoubleClick
		ActivateForm()
	End Sub

	Private Sub miShowPopUps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miShowPopUps.Click
		_settings.ShowPopUps = Not _settings.ShowPopUps
		SyncSettings()
	End Sub

	Private Sub miLaunchOnStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miLaunchOnStartup.Click
		_settings.LaunchOnStartup = Not _settings.LaunchOnStartup
		SyncSettings()
	End Sub

	Private Sub miExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExit.Click
		If Me._loginInfo Is Nothing Then
			_menuClosing = True
			Me.Close()
		Else
			SendResponse("wServer.asp", "action=closewinapp", True)
		End If
	End Sub

	Private Sub miOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOnline.Click
		ChangeState(UserState.Online)
	End Sub

	Private Sub miOffline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOffline.Click
		ChangeState(UserState.Offline)
	End Sub

	Private Sub miAway_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAway.Click
		ChangeState(UserState.Away)
	End Sub
#End Region

	'A timer used to stop the browser from stopping a send operation when closing.
	Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
		'Only send the request when the browser isn't busy.
		If Not wbBrowser.Busy Then
			'Stop the timer, and send the last request.
			tmrClose.Stop()
			'Send the very last HTTP request.
			Send(_response)
		End If
	End Sub

	Public Sub ActivateForm()
		Me.Show()
		'Activate the form
		If Me.WindowState = FormWindowState.Minimized Then
			Me.WindowState = FormWindowState.Normal
		End If
		Me.Activate()
	End Sub

	Private Sub Logoff()
		SendResponse("wLogoff.asp", "action=logoff")
	End Sub

	'Moves a form if it is off the screen. Returns true if the window was moved.
	Private Function IsSmall() As Boolean
		Dim moved As Boolean = False

		'Left edge is not 100 pixels onto the screen
		If Me.Left + Me.Width < Defaults.Window.MinWidth Then
			If Me.Width < Defaults.Window.MinWidth Then
				Me.Width = Defaults.Window.MinWidth
			End If
			Me.Left = Defaults.Window.MinWidth - Me.Width
			moved = True
		End If
		'Top edge is higher than the screens acceptable area
		If Me.Top < Screen.PrimaryScreen.WorkingArea.Top Then
			Me.Top = Screen.PrimaryScreen.WorkingArea.Top
			moved = True
		End If
		If Me.Left > Screen.PrimaryScreen.WorkingArea.Right - Defaults.Window.MinWidth Then
			Me.Left = Screen.PrimaryScreen.WorkingArea.Right - Defaults.Window.MinWidth
			moved = True
		End If
		If Me.Top > Screen.PrimaryScreen.WorkingArea.Bottom - Defaults.Window.MinHeight Then
			Me.Top = Screen.PrimaryScreen.WorkingArea.Bottom - Defaults.Window.MinHeight
			moved = True
		End If

		Return moved
	End Function

	Private Sub SyncSettings()
		Me.miLaunchOnStartup.Checked = _settings.LaunchOnStartup
		Me.miShowPopUps.Checked = _settings.ShowPopUps
	End Sub

	Private Sub SyncUserState()
		Me.miAway.Checked = False
		Me.miOffline.Checked = False
		Me.miOnline.Checked = False
		Me.Text = "ZenvaTo Operator Console - " & _user.State.ToString()
		Me.niTrayIcon.Text = Me.Text
		Select Case _user.State
			Case UserState.Away
				Me.miAway.Checked = True
				LoadIcon(Application.StartupPath & "\" & "AwayIcon.ico")
			Case UserState.Offline
				Me.miOffline.Checked = True
				LoadIcon(Application.StartupPath & "\" & "OfflineIcon.ico")
			Case UserState.Online
				Me.miOnline.Checked = True
				LoadIcon(Application.StartupPath & "\" & "Alive.ico")
		End Select
	End Sub

	Private Sub LoadIcon(ByVal FileName As String)
		Try
			If File.Exists(FileName) Then
				Me.niTrayIcon.Icon = New Icon(FileName)
			Else
				MessageBox.Show(String.Format("Icon file {0} does not exists.", FileName), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format("Could not load icon: '{0}'.", ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub ChangeState(ByVal State As UserState)
		' If we are changing from online to offline / away then the user is not logged in anymore
		' to avoid infinit loop, we only send that request if we are NOT 'in command'. Meaning
		' the change did not come from a user sent popup
		If Not _inCommand Then
			' A user can only change status if logged in. So the LoginInfo has to be valid.
			If _loginInfo Is Nothing Then
				MessageBox.Show("To go back into online or away mode, you must log back in to ZenvaTo." & vbCrLf & " No actions were performed.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			Else
				SendResponse("wServer.asp", "status=" & CInt(State).ToString & "&action=status", True)
			End If
		ElseIf State = UserState.Offline Then
			' If the user is loggged off then
			' LogginInfo is not valid anymore
			_loginInfo = Nothing
		End If

		' Set new state
		_user.State = State
		SyncUserState()
	End Sub

	Private Sub FindPopups(ByRef doc As HTMLDocument)
		FindPopup(doc.documentElement.outerHTML, 0)
	End Sub

	Private Sub FindPopup(ByVal docHTML As String, ByVal pos As Integer)
		' Look for the name of popups
		Dim startPopupEnd As Integer
		Dim start As Integer = docHTML.IndexOf("<!--Popup:", pos)
		Dim outputPopup As String = String.Empty

		If start > -1 Then
			start += "<!--Popup:".Length
			startPopupEnd = docHTML.IndexOf("Popup-->", start)
			If startPopupEnd > -1 Then
				outputPopup = docHTML.Substring(start, startPopupEnd - start)
			End If
		End If
		outputPopup = outputPopup.Trim
		If outputPopup <> String.Empty Then
			DoCommand(outputPopup)
			FindPopup(docHTML, startPopupEnd + "Popup-->".Length)
		End If
	End Sub

#Region "document functions"
	Private Function FindFrame(ByVal URL As String, ByRef doc As HTMLDocument) As HTMLDocument
		Dim frameWindow As HTMLWindow2Class
		Dim i As Integer
		Dim sdoc As HTMLDocument

		For i = 0 To CType(doc.frames, IHTMLFramesCollection2).length - 1
			Try
				frameWindow = CType(CType(doc.frames, IHTMLFramesCollection2).item(CObj(i)), HTMLWindow2Class)
				sdoc = CType(frameWindow.document, HTMLDocument)
				If sdoc.url = URL Then
					Return sdoc
				End If
			Catch ex As Exception
				ex = ex
			End Try
		Next i
		Return Nothing
	End Function

	Private Sub DoCommand(ByVal URL As String)

		_inCommand = True

		Dim message As New ServerMessages
		message.Parse(URL)

		Select Case message.Type
			Case PopupType.NewVisitor
				If _settings.ShowPopUps = True Then
					_popup.ShowPopup(message.Value1String, message.Value2String, Me)
				End If

			Case PopupType.Incoming
				If _settings.ShowPopUps = True Then
					_popup.ShowPopup(message.Value1String, Me)
				End If

			Case PopupType.Status
				ChangeState(message.Value1State)

			Case PopupType.Logoff
				Logoff()

			Case PopupType.ServerURL
				If Not message.Value2String = String.Empty And Not message.Value3String = String.Empty Then
					_loginInfo = New LoginInfo(message.Value2String, message.Value3String, message.Value1String)
					_user.State = UserState.Online
					SyncUserState()
				End If

			Case PopupType.Close
				_menuClosing = True
				'form closing is the same as exiting the program.
				Me.Close()

			Case PopupType.Resize
				Me.Size = New Size(message.Value1Integer, message.Value2Integer)

			Case PopupType.ClosePopup
				_popup.CloseCallPopup()

			Case PopupType.NewWindow
				_browsers.Browse(message.Value1String, message.Value2String, message.Value3Integer, message.Value4Integer)

			Case PopupType.Version
				If New Version(message.Value1String) > New Version(Application.ProductVersion) Then
					_response = message.Value2String
					If wbBrowser.Busy Then
						tmrClose.Start()
					Else
						Send(_response)
					End If
				End If

		End Select

		_inCommand = False
	End Sub

	Private Function GetURLPage(ByVal URL As String) As String
		Dim ps As Integer = URL.IndexOf("?")
		If ps <> -1 Then
			Return URL.Substring(0, ps)
		Else
			Return URL
		End If
	End Function
#End Region

#Region "Send HTTP requests"
	Private Sub SendResponse(ByVal Page As String, ByVal Action As String)
		SendResponse(Page, Action, False)
	End Sub

	' Send a response to the server
	Private Sub SendResponse(ByVal Page As String, ByVal Action As String, ByVal Back As Boolean)
		' If we are not logged in, we cant send anything
		If _loginInfo Is Nothing Then Exit Sub

		Dim opid As String = _loginInfo.OperatorID
		Dim grp As String = _loginInfo.GroupID

		' Save the response so that the tmrClose_Tick can read it
		_response = _loginInfo.Server & "/" & _loginInfo.GroupStr & "/Winapp/1.0/" & Page & "?groupid=" & grp & "&operatorid=" & opid & "&" & Action

		If Back Then
			Try
				wbBack.Navigate2(_response)
			Catch ex As Exception
				ex = ex
			End Try
		Else
			If wbBrowser.Busy Then
				tmrClose.Start()
			Else
				Send(_response)
			End If
		End If
	End Sub
	'Handles the actual requests
	Private Sub Send(ByVal Response As String)
		wbBrowser.Navigate2(Response)
	End Sub
#End Region

	Private Sub wbBrowser_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles wbBrowser.BeforeNavigate2
		Dim url As String = HttpUtility.UrlDecode(CStr(e.uRL))
		FindPopup(url, 0)
	End Sub

	Private Sub wbBrowser_NavigateComplete2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateComplete2Event) Handles wbBrowser.NavigateComplete2

		Dim axbrowser As AxSHDocVw.AxWebBrowser = CType(sender, AxSHDocVw.AxWebBrowser)
		Dim doc As HTMLDocument = CType(axbrowser.Document, HTMLDocument)

		Dim url As String = CStr(e.uRL)
		If GetURLPage(doc.url) <> GetURLPage(url) Then
			Dim d As HTMLDocument = FindFrame(url, doc)
			If d Is Nothing Then
				Exit Sub
			End If
			doc = d
		Else

			'disable the scrollbar
			Try
				CType(doc.body, IHTMLBodyElement).scroll = "no"
			Catch ex As Exception
				ex = ex
			End Try
		End If

		If Not doc.documentElement Is Nothing Then
			FindPopups(doc)
		End If
	End Sub

	'look for popups in the in the fake browser
	Private Sub wbBack_NavigateComplete2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateComplete2Event) Handles wbBack.NavigateComplete2
		Dim axbrowser As AxSHDocVw.AxWebBrowser = CType(sender, AxSHDocVw.AxWebBrowser)
		Dim doc As HTMLDocument = CType(axbrowser.Document, HTMLDocument)
		FindPopups(doc)
	End Sub

	Private Sub wbBrowser_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbBrowser.Resize
		If Me.ClientSize.Height <> wbBrowser.Size.Height Or Me.ClientSize.Width <> wbBrowser.Size.Width Then
			wbBrowser.Size = Me.ClientSize
		End If
	End Sub

	Private Sub miHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelp.Click
		_browsers.Browse("http://www.chathelp.example/source/winapp/1.0.0/default_help.asp", "ZenvaTo Help", 500, 500)
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		' WM_ENDSESSION or WM_QUERYENDSESSION
		If m.Msg = 22 Or m.Msg = 17 Then
			SendResponse("wServer.asp", "action=closewinapp", True)
			_menuClosing = True
			Me.Close()
		End If
		MyBase.WndProc(m)
	End Sub
End Class
