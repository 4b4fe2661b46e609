' Fixed settings for the application, grouped by concern into nested classes: default preferences
' and window geometry, web addresses, the startup registry location, element names for the
' settings XML file, popup keywords and markers, icon file names, the single-instance mutex name,
' and user messages. Everything here is a constant except NoConnectionPage, which builds a file
' path at run time. Messages with {0} are composite format strings that need one argument.
Namespace Defaults

#Region " Preferences "
    Public Class Preference
        Public Const LaunchOnStartup As Boolean = True
        Public Const ShowPopUps As Boolean = True
        ''' <summary>
        ''' The default state is the same as UserState's zero value.
        ''' </summary>
        Public Const State As UserState = UserState.Offline
    End Class
#End Region

#Region " Window "
    Public Class Window
        Public Const Height As Integer = 340
        Public Const Width As Integer = 450
        Public Const Left As Integer = 0
        Public Const Top As Integer = 0
        ''' <summary>
        ''' These are the smallest width and height allowed, below the 450 by 340 default size.
        ''' </summary>
        Public Const MinWidth As Integer = 100
        Public Const MinHeight As Integer = 100
    End Class
#End Region

#Region " URL "
    Public Class URL
        Public Const NoConnection As String = "NoConnection.html"
        Public Const Download As String = "http://fenmerex.com/downloads.asp"
        Public Const Login As String = "http://www.fenmerex3.com/source/winapp/1.0.0/"
        Public Const Help As String = "http://www.fenmerex3.com/source/winapp/1.0.0/default_help.asp"
        Public Const WinApp As String = "winapp"

        Public Shared Function NoConnectionPage() As String
            ' The local fallback page is resolved beside the executable. For example, a startup
            ' path of C:\App gives C:\App\NoConnection.html.
            Return System.Windows.Forms.Application.StartupPath & "\" & NoConnection
        End Function
    End Class
#End Region

#Region " Registry "
    Public Class Registry
        Public Const SturtupValue As String = "ZenvaTo"
        ''' <summary>
        ''' This is the standard Windows Run key. A value under it named by SturtupValue starts the
        ''' program at logon.
        ''' </summary>
        Public Const StartupKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
    End Class
#End Region

#Region " XML "
    Public Class XML
        Public Const FileName As String = "Settings.xml"
        ''' <summary>
        ''' Root names the document element, and the constants below name the elements and
        ''' attributes beneath it.
        ''' </summary>
        Public Const Root As String = "Preference"

        Public Const LaunchOnStartUp As String = "LaunchOnStartUp"
        Public Const ShowPopUps As String = "ShowPopUps"
        Public Const Window As String = "Window"
        Public Const X As String = "X"
        Public Const Y As String = "Y"
        Public Const Width As String = "Width"
        Public Const Height As String = "Height"
        Public Const URL As String = "URL"
        Public Const Login As String = "Login"
    End Class
#End Region

    ''' <summary>
    ''' These are keyword strings for popup messages; most of them correspond to members of
    ''' PopupType.
    ''' </summary>
    Public Class Popup
        Public Const Type As String = "popuptype"
        Public Const Value1 As String = "popupval1"
        Public Const Value2 As String = "popupval2"
        Public Const Value3 As String = "popupval3"
        Public Const Value4 As String = "popupval4"
        Public Const NewVisitor As String = "newvisitor"
        Public Const Incoming As String = "incoming"
        Public Const Status As String = "status"
        Public Const Logoff As String = "logoff"
        Public Const ServerURL As String = "logininfo"
        Public Const Close As String = "closewinapp"
        Public Const Resize As String = "resizewindow"
        Public Const ClosePopup As String = "incomingdone"
        Public Const NewWindow As String = "newwindow"
        Public Const Version As String = "versionwinapp"
        Public Const Group As String = "groupid"
        Public Const [Operator] As String = "operatorid"
        ''' <summary>
        ''' The start and end markers together form an HTML comment, so the text between them is
        ''' carried in a page without being displayed.
        ''' </summary>
        Public Const StartPopup As String = "<!--Popup:"
        Public Const EndPopup As String = "Popup-->"
    End Class

    Public Class Icon
        Public Const Offline As String = "OfflineIcon.ico"
        Public Const Online As String = "Alive.ico"
        Public Const Away As String = "AwayIcon.ico"
    End Class

#Region " Instance Defaults "
    Public Class Instance
        ''' <summary>
        ''' Because the name is fixed, every process that opens a mutex by this name gets the same
        ''' one.
        ''' </summary>
        Public Const MutexName As String = "ZENVATO_INSTANCE"
    End Class
#End Region
    Public Class Messages
        Public Const OneInstance As String = "One instance of ZenvaTo can be run at a time. Please close any open ZenvaTo sessions and try again."
        Public Const IconNotExists As String = "Icon file {0} does not exists."
        Public Const CouldNotLoadIcon As String = "Could not load icon: '{0}'."
        Public Const CouldNotCreateRegKey As String = "Could not create registry key : {0}"
        Public Const CoulNotCreateFile As String = "Could not create settings file : {0}"
        Public Const CouldNotSaveFile As String = "Could not save settings: {0}"
        ''' <summary>
        ''' vbCrLf splits the message into two lines.
        ''' </summary>
        Public Const CouldNotChangeState As String = "To go back into online or away mode, you must log back in to ZenvaTo." & vbCrLf _
            & " No actions were performed."
    End Class

End Namespace
