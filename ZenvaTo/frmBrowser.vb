' Form hosting an ActiveX web browser control. Navigate loads a URL and shows the form. The title
' bar takes the loaded document's title. The control is kept sized to the form's client area.
Imports mshtml

Public Class frmBrowser
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private Sub wbBrowser_NavigateComplete2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateComplete2Event) Handles wbBrowser.NavigateComplete2
        ' The mshtml import is needed here to cast the document and read its title.
        Me.Text = CType(Me.wbBrowser.Document, HTMLDocument).title
    End Sub

    Private Sub wbBrowser_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbBrowser.Resize
        ' The size is assigned only when it differs, so a Resize raised by this assignment does
        ' not repeat it.
        If Me.ClientSize.Height <> Me.wbBrowser.Size.Height Or Me.ClientSize.Width <> Me.wbBrowser.Size.Width Then Me.wbBrowser.Size = Me.ClientSize
    End Sub

    Public Sub Navigate(ByVal URL As String)
        wbBrowser.Navigate(URL)
        Me.Show()
    End Sub

End Class
