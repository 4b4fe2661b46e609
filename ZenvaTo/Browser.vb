''' <summary>
''' Keeps at most one browser form open for each target window name, tracking the open names in one
''' semicolon-separated string. Browse first asks FindWindow whether the name is already listed and
''' returns if so; otherwise it creates an frmBrowser, navigates it (which also shows it), tags it
''' with the name, and appends the name. When that form is disposed, Form_Disposed rebuilds the
''' string without the form's tag, so the same name can be opened again.
''' </summary>
Public Class Browser
    Private _browsers As String = String.Empty

    Public Sub Browse(ByVal URL As String, ByVal TargetWindow As String, ByVal Width As Integer, ByVal Height As Integer)
        ' Look to see if window already exists, if it does leave
        If FindWindow(TargetWindow) = True Then Exit Sub
        Dim _browser As New frmBrowser()
        _browser.Size = New Size(Width, Height)
        _browser.Navigate(URL)
        ' The tag is how Form_Disposed later knows which entry to drop.
        _browser.Tag = TargetWindow
        AddHandler _browser.Disposed, AddressOf Form_Disposed
        ' The separator goes only between entries, e.g. "a" then "b" gives "a;b".
        If _browsers <> String.Empty Then _browsers += ";"
        _browsers += TargetWindow
    End Sub

    Private Function FindWindow(ByVal TargetWindow As String) As Boolean
        If _browsers Is Nothing = True Or _browsers = String.Empty Then Return False
        ' A single listed name needs no split.
        If _browsers = TargetWindow Then Return True
        Dim _str As String
        For Each _str In _browsers.Split(CChar(";"))
            If _str = TargetWindow Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        Dim _form As frmBrowser = CType(sender, frmBrowser)
        Dim _tag As String = CType(_form.Tag, String)
        Dim _str As String
        Dim _browsers_new As String = String.Empty
        ' Keeps every entry except the closed form's tag, e.g. "a;b;c" with tag "b" becomes "a;c".
        For Each _str In _browsers.Split(CChar(";"))
            If _str <> _tag Then
                If _browsers_new <> String.Empty Then _browsers_new += ";"
                _browsers_new += _str
            End If
        Next
        _browsers = _browsers_new
    End Sub
End Class
