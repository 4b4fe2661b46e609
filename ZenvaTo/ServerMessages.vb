' Turns a query string sent by the server into a table of decoded name/value pairs and a popup
' kind. Parse fills the table and then calls SetType, which maps the popuptype value to a
' PopupType. The typed accessors read the popupval1 to popupval4 entries and turn missing or
' unconvertible values into an empty string, 0 or Offline instead of failing. Each Parse replaces
' the previous contents, so values must be read before the next message is parsed.
Imports System.Web

Public Class ServerMessages

#Region " Declarations "

    ''' <summary>
    ''' Keys match case-sensitively, since Hashtable compares strings ordinally by default.
    ''' </summary>
    Private _paramTable As New Hashtable()
    Private _type As PopupType = PopupType.Unknown

#End Region

#Region " Properties "

    Public ReadOnly Property [Type]() As PopupType
        Get
            Return _type
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' A missing key raises an exception with an empty message; the Try only replaces it with
    ''' another one, and the wrappers below catch it.
    ''' </summary>
    Public Function GetObject(ByVal ParamName As String) As Object
        Try
            If _paramTable.ContainsKey(ParamName) Then
                Return _paramTable.Item(ParamName)
            Else
                Throw New Exception("")
            End If

        Catch ex As Exception
            Throw New Exception("")
        End Try
    End Function
    Public Function GetString(ByVal ParamName As String) As String
        Try
            Return GetObject(ParamName)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Function GetInteger(ByVal ParamName As String) As Integer
        Try
            ' The stored value is a String that VB converts: "42" gives 42, while "abc" or an
            ' empty value throws and yields 0.
            Return GetObject(ParamName)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public ReadOnly Property Value1State() As UserState
        Get
            Try
                ' The string converts to the enum through its number, so "1" gives the member
                ' valued 1; a missing or non-numeric value falls back to Offline.
                Return CType(GetObject("popupval1"), UserState)
            Catch ex As Exception
                Return UserState.Offline
            End Try
        End Get
    End Property
    Public ReadOnly Property Value1String() As String
        Get
            Return GetString("popupval1")
        End Get
    End Property
    Public ReadOnly Property Value2String() As String
        Get
            Return GetString("popupval2")
        End Get
    End Property
    Public ReadOnly Property Value3String() As String
        Get
            Return GetString("popupval3")
        End Get
    End Property
    Public ReadOnly Property Value4String() As String
        Get
            Return GetString("popupval4")
        End Get
    End Property
    Public ReadOnly Property Value1Integer() As Integer
        Get
            Return GetInteger("popupval1")
        End Get
    End Property
    Public ReadOnly Property Value2Integer() As Integer
        Get
            Return GetInteger("popupval2")
        End Get
    End Property
    Public ReadOnly Property Value3Integer() As Integer
        Get
            Return GetInteger("popupval3")
        End Get
    End Property
    Public ReadOnly Property Value4Integer() As Integer
        Get
            Return GetInteger("popupval4")
        End Get
    End Property

    'Function : parse the url parameters
    Public Sub Parse(ByVal URL As String)
        Try
            ' Clearing first keeps pairs from two messages from mixing, though pairs read before a
            ' failure stay in the table.
            _paramTable.Clear()
            Dim Index As Integer
            Dim Rest As String = String.Empty
            Dim Pair As String

            'first get everything after ?
            Index = URL.IndexOf("?")
            ' Without a "?", the whole string is treated as the query.
            If Index > -1 Then
                Rest = URL.Substring(Index + 1)
            Else
                Rest = URL
            End If

            ' Example: "app?popuptype=status&popupval1=Bob" leaves Rest as
            ' "popuptype=status&popupval1=Bob". The first pass takes "popuptype=status", and the
            ' second takes "popupval1=Bob" and empties Rest.
            Do While Not Rest = String.Empty
                'get name=value&
                Index = Rest.IndexOf("&")
                If Index > -1 Then
                    Pair = Rest.Substring(0, Index)
                    Rest = Rest.Substring(Index + 1)
                Else
                    Pair = Rest
                    Rest = String.Empty
                End If

                'get Name
                Index = Pair.IndexOf("=")
                ' A pair with no "=" is stored as a name with an empty value.
                If Index = -1 Then
                    _paramTable.Add(HttpUtility.UrlDecode(Pair.Substring(0)).Trim, String.Empty)
                Else
                    ' Names and values are URL-decoded and trimmed. Add throws on a repeated name,
                    ' and the Catch then sets the type to Unknown.
                    _paramTable.Add(HttpUtility.UrlDecode(Pair.Substring(0, Index)).Trim, HttpUtility.UrlDecode(Pair.Substring(Index + 1)).Trim)
                End If

            Loop

            SetType()
        Catch ex As Exception
            _type = PopupType.Unknown
        End Try
    End Sub

    Private Sub SetType()
        ' Matching is exact and case-sensitive, and a missing or unrecognised popuptype gives
        ' Unknown. The wire names differ from some members: logininfo maps to ServerURL and
        ' incomingdone to ClosePopup.
        If _paramTable.ContainsKey("popuptype") Then
            Dim typeValue As String
            typeValue = CType(_paramTable.Item("popuptype"), String)

            Select Case typeValue
                Case "newvisitor"
                    _type = PopupType.NewVisitor
                Case "status"
                    _type = PopupType.Status
                Case "incoming"
                    _type = PopupType.Incoming
                Case "logoff"
                    _type = PopupType.Logoff
                Case "logininfo"
                    _type = PopupType.ServerURL
                Case "closewinapp"
                    _type = PopupType.Close
                Case "resizewindow"
                    _type = PopupType.Resize
                Case "incomingdone"
                    _type = PopupType.ClosePopup
                Case "newwindow"
                    _type = PopupType.NewWindow
                Case "versionwinapp"
                    _type = PopupType.Version
                Case Else
                    _type = PopupType.Unknown
            End Select

        Else
            _type = PopupType.Unknown
        End If
    End Sub

#End Region

End Class
