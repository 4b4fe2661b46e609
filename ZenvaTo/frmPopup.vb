' Shows a notification window that slides up at the bottom-right of the primary screen's working
' area. Popup places it in a slot chosen by Index, and tmShow grows it by 20 pixels per tick while
' keeping its bottom edge fixed. Once it reaches full height, tmStay starts unless DontClose is
' set, and its tick calls ClosePopup. ClosePopup makes the step negative, so tmShow then shrinks
' the window and closes it. Disposal raises DeleteCompleted with the index.
Option Strict On

Imports System.Runtime.InteropServices

Partial Public Class frmPopup
    Public Event DeleteCompleted(ByVal Index As Integer)


    <DllImport("user32.dll")> _
    Public Shared Function ShowWindow(ByVal hwnd As IntPtr, ByVal cmd As Int32) As Boolean
    End Function
    <DllImport("user32.dll")> _
    Public Shared Sub SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Int32, ByVal X As Int32, ByVal Y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal uFlags As Int32)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Const PopupHeight As Integer = 74
    ''' <summary>
    ''' Y coordinate of the popup's bottom edge, fixed by Popup for the window's whole life.
    ''' </summary>
    Private _myTop As Integer
    Private _increment As Integer = 20
    Private _index As Integer
    Private _mainForm As frmMain
    Private _dontClose As Boolean

    Public Property DontClose() As Boolean
        Get
            Return _dontClose
        End Get
        Set(ByVal Value As Boolean)
            _dontClose = Value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal Value As Integer)
            _index = Value
        End Set
    End Property
    Public Property MainForm() As frmMain
        Get
            Return _mainForm
        End Get
        Set(ByVal Value As frmMain)
            _mainForm = Value
        End Set
    End Property

    Private Sub tmShow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmShow.Tick
        Dim NewHeight As Integer = Me.Height + _increment
        ' Growing gives 20, 40, 60, then 80 > 74, which is clamped to 74 and stops. Shrinking from
        ' 74 reaches -6, which closes the form before any negative height is applied.
        If (NewHeight > PopupHeight And _increment > 0) Or (NewHeight < 0 And _increment < 0) Or _increment = 0 Then
            'One way or another, our job is done here
            NewHeight = PopupHeight
            tmShow.Stop()
            If _increment > 0 Then
                ' With DontClose set, the popup stays open until ClosePopup is called, for example
                ' from lblPage_Click.
                If Not _dontClose Then
                    tmStay.Start()
                End If
            Else
                'We were closing the form
                Me.Close()

                Exit Sub
            End If
        End If
        ' Both branches keep the bottom edge at _myTop. Only the order of the Top and Height
        ' assignments changes with direction.
        If _increment > 0 Then
            Me.Top = _myTop - NewHeight
            Me.Height = NewHeight
        Else
            Me.Height = NewHeight
            Me.Top = _myTop - NewHeight
        End If
    End Sub

    Private Sub tmStay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmStay.Tick
        tmStay.Stop()
        ClosePopup()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Public Sub Popup()
        Me.Height = _increment
        Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        ' Index 1 puts the bottom edge 74 pixels above the working-area bottom, and Index 2 puts
        ' it 148 pixels above, so popups stack upward without overlapping.
        _myTop = Screen.PrimaryScreen.WorkingArea.Height - (PopupHeight * _index)
        Me.Top = _myTop - Me.Height
        ShowWindow(Me.Handle, 4)
        SetWindowPos(Me.Handle, -1, Me.Left, Me.Top, Me.Width, Me.Height, 16)
        tmShow.Start()
    End Sub

    Public Sub ClosePopup()
        ' Always shrinks, so a second call while closing keeps it closing.
        _increment = -Math.Abs(_increment)
        tmShow.Start()
    End Sub

    Public Sub lblPage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _dontClose Then
            ClosePopup()
        End If
        ' MainForm must be assigned before this runs.
        _mainForm.ActivateForm()
    End Sub
    Private Sub frmPopup_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RaiseEvent DeleteCompleted(_index)
    End Sub
End Class
