Partial Class frmMain
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents wbBrowser As AxSHDocVw.AxWebBrowser
	Friend WithEvents niTrayIcon As System.Windows.Forms.NotifyIcon
	Friend WithEvents miOnline As System.Windows.Forms.MenuItem
	Friend WithEvents cmTrayMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents miOffline As System.Windows.Forms.MenuItem
	Friend WithEvents miAway As System.Windows.Forms.MenuItem
	Friend WithEvents miLaunchOnStartup As System.Windows.Forms.MenuItem
	Friend WithEvents miShowPopUps As System.Windows.Forms.MenuItem
	Friend WithEvents miExitSep As System.Windows.Forms.MenuItem
	Friend WithEvents miExit As System.Windows.Forms.MenuItem
	Friend WithEvents miStatusSep As System.Windows.Forms.MenuItem
	Friend WithEvents tmrClose As System.Windows.Forms.Timer
	Friend WithEvents wbBack As AxSHDocVw.AxWebBrowser
	Friend WithEvents miHelpSep As System.Windows.Forms.MenuItem
	Friend WithEvents miHelp As System.Windows.Forms.MenuItem
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
		Me.wbBrowser = New AxSHDocVw.AxWebBrowser
		Me.niTrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
		Me.cmTrayMenu = New System.Windows.Forms.ContextMenu
		Me.miOnline = New System.Windows.Forms.MenuItem
		Me.miAway = New System.Windows.Forms.MenuItem
		Me.miOffline = New System.Windows.Forms.MenuItem
		Me.miStatusSep = New System.Windows.Forms.MenuItem
		Me.miLaunchOnStartup = New System.Windows.Forms.MenuItem
		Me.miShowPopUps = New System.Windows.Forms.MenuItem
		Me.miExitSep = New System.Windows.Forms.MenuItem
		Me.miExit = New System.Windows.Forms.MenuItem
		Me.tmrClose = New System.Windows.Forms.Timer(Me.components)
		Me.wbBack = New AxSHDocVw.AxWebBrowser
		Me.miHelpSep = New System.Windows.Forms.MenuItem
		Me.miHelp = New System.Windows.Forms.MenuItem
		CType(Me.wbBrowser, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.wbBack, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'wbBrowser
		'
		Me.wbBrowser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.wbBrowser.Enabled = True
		Me.wbBrowser.Location = New System.Drawing.Point(0, 0)
		Me.wbBrowser.OcxState = CType(resources.GetObject("wbBrowser.OcxState"), System.Windows.Forms.AxHost.State)
		Me.wbBrowser.Size = New System.Drawing.Size(626, 369)
		Me.wbBrowser.TabIndex = 0
		'
		'niTrayIcon
		'
		Me.niTrayIcon.ContextMenu = Me.cmTrayMenu
		Me.niTrayIcon.Icon = CType(resources.GetObject("niTrayIcon.Icon"), System.Drawing.Icon)
		Me.niTrayIcon.Text = "ZenvaTo Operator Console - Offline"
		Me.niTrayIcon.Visible = True
		'
		'cmTrayMenu
		'
		Me.cmTrayMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miOnline, Me.miAway, Me.miOffline, Me.miStatusSep, Me.miLaunchOnStartup, Me.miShowPopUps, Me.miHelpSep, Me.miHelp, Me.miExitSep, Me.miExit})
		'
		'miOnline
		'
		Me.miOnline.Index = 0
		Me.miOnline.RadioCheck = True
		Me.miOnline.Text = "Online"
		'
		'miAway
		'
		Me.miAway.Index = 1
		Me.miAway.RadioCheck = True
		Me.miAway.Text = "Away"
		'
		'miOffline
		'
		Me.miOffline.Index = 2
		Me.miOffline.RadioCheck = True
		Me.miOffline.Text = "Offline"
		'
		'miStatusSep
		'
		Me.miStatusSep.Index = 3
		Me.miStatusSep.Text = "-"
		'
		'miLaunchOnStartup
		'
		Me.miLaunchOnStartup.Index = 4
		Me.miLaunchOnStartup.Text = "Launch on Startup"
		'
		'miShowPopUps
		'
		Me.miShowPopUps.Index = 5
		Me.miShowPopUps.Text = "Show PopUps"
		'
		'miExitSep
		'
		Me.miExitSep.Index = 8
		Me.miExitSep.Text = "-"
		'
		'miExit
		'
		Me.miExit.Index = 9
		Me.miExit.Text = "Exit ZenvaTo"
		'
		'wbBack
		'
		Me.wbBack.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.wbBack.Enabled = True
		Me.wbBack.Location = New System.Drawing.Point(0, 0)
		Me.wbBack.OcxState = CType(resources.GetObject("wbBack.OcxState"), System.Windows.Forms.AxHost.State)
		Me.wbBack.Size = New System.Drawing.Size(626, 369)
		Me.wbBack.TabIndex = 1
		Me.wbBack.Visible = False
		'
		'miHelpSep
		'
		Me.miHelpSep.Index = 6
		Me.miHelpSep.Text = "-"
		'
		'miHelp
		'
		Me.miHelp.Index = 7
		Me.miHelp.Text = "ZenvaTo Help"
		'
		'frmMain
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(626, 367)
		Me.Controls.Add(Me.wbBrowser)
		Me.Controls.Add(Me.wbBack)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.Name = "frmMain"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "ZenvaTo Operator Console - Offline"
		CType(Me.wbBrowser, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.wbBack, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
