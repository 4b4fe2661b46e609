''' <summary>
''' Manages a stack of notification windows, with one slot for each popup height that fits in the
''' primary screen's working area. Each ShowPopup overload claims the first free slot and builds a
''' frmPopup that knows its slot number. It wires the form's click and DeleteCompleted handlers and
''' then shows it; when every slot is taken, the popup is silently dropped. Popup_Disposed frees a
''' slot when its form reports it is done. The text-only overload is for incoming calls: only one
''' can be open at a time, its slot is kept in _callPopup, and CloseCallPopup closes it on demand.
''' </summary>
Public Class Popup

    ''' <summary>
    ''' Holds the open forms, with Nothing marking a free slot.
    ''' </summary>
    Private _popupArray As Array
    ''' <summary>
    ''' Slot of the open call popup, or -1 when none is open.
    ''' </summary>
    Private _callPopup As Integer = -1

#Region " Object Provider "

#End Region

#Region " Event Handlers "

#End Region

#Region " Constructors "

    Public Sub New()
        ' Example: a 1000-pixel working area with PopupHeight 100 gives 1000 \ 100 + 1 = 11 slots.
        ' Array.CreateInstance given a length makes them zero-based.
        _popupArray = Array.CreateInstance(GetType(frmPopup), (Screen.PrimaryScreen.WorkingArea.Height \ frmPopup.PopupHeight) + 1)
    End Sub

#End Region

#Region " Destructor "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Scans upward from the lowest slot, so new popups reuse the lowest free position; returns -1
    ''' when no slot is Nothing.
    ''' </summary>
    Private Function FindEmpty() As Integer

        Dim I As Integer
        For I = _popupArray.GetLowerBound(0) To _popupArray.GetUpperBound(0)
            If _popupArray.GetValue(I) Is Nothing Then
                Return I
            End If
        Next
        Return -1
    End Function

    Public Sub ShowPopup(ByVal Text As String, _
                         ByVal Page As String, _
                         ByRef MainForm As frmMain)

        Dim index As Integer = FindEmpty()
        If index = -1 Then Exit Sub

        Dim PopupForm As frmPopup
        PopupForm = New frmPopup
        ' The form gets a zero-based index and hands it back through DeleteCompleted;
        ' Popup_Disposed adds the lower bound back to find the slot.
        PopupForm.Index = index - _popupArray.GetLowerBound(0)

        'add to the array
        _popupArray.SetValue(PopupForm, index)

        'set text & page & event
        PopupForm.lblText.Text = Text
        PopupForm.lblPage.Text = Page
        PopupForm.MainForm = MainForm

        ' The form and all three labels route clicks to lblPage_Click, so any part of this popup
        ' acts as one link.
        AddHandler PopupForm.lblPage.Click, AddressOf PopupForm.lblPage_Click
        PopupForm.lblPage.Cursor = Cursors.Hand

        AddHandler PopupForm.lblStatus.Click, AddressOf PopupForm.lblPage_Click
        PopupForm.lblStatus.Cursor = Cursors.Hand

        AddHandler PopupForm.lblText.Click, AddressOf PopupForm.lblPage_Click
        PopupForm.lblText.Cursor = Cursors.Hand

        AddHandler PopupForm.Click, AddressOf PopupForm.lblPage_Click
        PopupForm.Cursor = Cursors.Hand

        'dispose event
        AddHandler PopupForm.DeleteCompleted, New frmPopup.DeleteCompletedEventHandler(AddressOf Popup_Disposed)

        'call popup
        PopupForm.Popup()
    End Sub

    Public Sub ShowPopup(ByVal Text As String, _
                         ByRef MainForm As frmMain)


        ' A second call popup is refused while one is still open.
        If _callPopup <> -1 Then Exit Sub

        Dim index As Integer = FindEmpty()
        If index = -1 Then Exit Sub

        Dim PopupForm As frmPopup
        PopupForm = New frmPopup
        _callPopup = index
        PopupForm.Index = index - _popupArray.GetLowerBound(0)

        'add to the array
        _popupArray.SetValue(PopupForm, index)

        'set text & page & event
        PopupForm.lblText.Text = "Incoming Call"
        PopupForm.lblStatus.Text = Text
        PopupForm.lblPage.Text = "Click for details"

        PopupForm.lblPage.Font = New Font(PopupForm.lblPage.Font, FontStyle.Underline Or PopupForm.lblPage.Font.Style)
        PopupForm.lblPage.Cursor = Cursors.Hand

        AddHandler PopupForm.lblPage.Click, AddressOf PopupForm.lblPage_Click
        PopupForm.MainForm = MainForm

        'dispose event
        AddHandler PopupForm.DeleteCompleted, New frmPopup.DeleteCompletedEventHandler(AddressOf Popup_Disposed)
        PopupForm.DontClose = True

        'call popup
        PopupForm.Popup()
    End Sub

    Private Sub Popup_Disposed(ByVal Index As Integer)
        _popupArray.SetValue(Nothing, Index + _popupArray.GetLowerBound(0))
        ' Only resets _callPopup when the finished form was the call popup; ordinary popups leave
        ' it untouched.
        If _callPopup = Index + _popupArray.GetLowerBound(0) Then
            _callPopup = -1
        End If
    End Sub

    Public Sub CloseCallPopup()
        If _callPopup = -1 Then Exit Sub
        ' Nothing is cleared here; the slot and _callPopup are freed only by Popup_Disposed when
        ' the form raises DeleteCompleted.
        Dim Popup As frmPopup = CType(_popupArray.GetValue(_callPopup), frmPopup)
        Popup.ClosePopup()
    End Sub

#End Region

End Class
