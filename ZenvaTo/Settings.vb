' Keeps the application's preferences in memory and persists them to Settings.xml in the
' executable's folder. Load creates the file on first run, then reads the Preference root and its
' Window and URL children through LoadSettings. Save rewrites the whole file from the current
' fields through CreateStructure and SaveSetting, but only after a setter has marked the settings
' modified. Setting LaunchOnStartup also adds or removes the program under the machine-wide Run
' registry key, so loading the file touches the registry too. WindowSettings carries a window's
' position and size as one value.
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml

''' <summary>
''' As a value type, Settings.Window hands back a copy; change the copy and assign it back through
''' the setter so the change is kept and marked modified.
''' </summary>
Public Structure WindowSettings

    Public Size As Size
    Public Left As Integer
    Public Top As Integer

    Public Sub New(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
        Size = New Size(Width, Height)
        Me.Left = Left
        Me.Top = Top
    End Sub
    Public Sub New(ByVal Left As Integer, ByVal Top As Integer, ByVal Size As Size)
        Me.Size = Size
        Me.Left = Left
        Me.Top = Top
    End Sub

End Structure


Public Class Settings

#Region " Declarations "

    Private _launchOnStartup As Boolean
    Private _showPopUps As Boolean
    ''' <summary>
    ''' Starts from Defaults.Window so a usable value exists before Load runs; LoadSettings replaces
    ''' it.
    ''' </summary>
    Private _window As New WindowSettings(Defaults.Window.Left, Defaults.Window.Top, Defaults.Window.Width, Defaults.Window.Height)
    Private _login As String
    ''' <summary>
    ''' Each setter sets this flag and only LoadSettings clears it; Save writes nothing while it is
    ''' False.
    ''' </summary>
    Private _modified As Boolean
#End Region

#Region " Constructors "

#End Region

#Region " Destructor "

#End Region

#Region " Properties "

    Public Property LaunchOnStartup() As Boolean
        Get
            Return _launchOnStartup
        End Get
        Set(ByVal Value As Boolean)
            ' Starts as Nothing because CreateSubKey may throw before assignment, and the Finally
            ' checks it before closing.
            Dim LauchOnStartupKey As RegistryKey = Nothing
            Try

                ' CreateSubKey opens the Run key for writing or creates it. Writing under
                ' LocalMachine normally needs administrator rights, and a failure lands in the
                ' Catch below.
                LauchOnStartupKey = Registry.LocalMachine. _
                                     CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")

                If Value Then
                    LauchOnStartupKey.SetValue("ZenvaTo", Application.ExecutablePath)
                Else
                    ' DeleteValue throws when the value is absent, so turning the option off when
                    ' it was never on ends in the Catch, which still records False.
                    LauchOnStartupKey.DeleteValue("ZenvaTo")
                End If
                _modified = True
                _launchOnStartup = Value

            Catch ex As Exception
                ' A failed enable keeps the old value and shows a message. A failed disable still
                ' stores False, so memory and the file show the option off even if the registry
                ' was not changed.
                If Value Then
                    MessageBox.Show(String.Format("Could not create registry key : {0}", ex.Message), _
                       Application.ProductName, _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Error)
                Else
                    _modified = True
                    _launchOnStartup = Value
                End If
            Finally
                If Not LauchOnStartupKey Is Nothing Then LauchOnStartupKey.Close()
            End Try
        End Set
    End Property

    Public Property ShowPopUps() As Boolean
        Get
            Return _showPopUps
        End Get
        Set(ByVal Value As Boolean)
            _modified = True
            _showPopUps = Value
        End Set
    End Property

    Public Property Window() As WindowSettings
        Get
            Return _window
        End Get
        Set(ByVal Value As WindowSettings)
            _modified = True
            _window = Value
        End Set
    End Property
    Public Property Login() As String
        Get
            Return _login
        End Get
        Set(ByVal Value As String)
            _modified = True
            _login = Value
        End Set
    End Property

    Public ReadOnly Property IsModified() As Boolean
        Get
            Return _modified
        End Get
    End Property

#End Region

#Region " Methods "


    ''' <summary>
    ''' A missing file is created and filled by CreateStructure before the read below, so a
    ''' successful first run reads back what it just wrote. An IOException, such as an unwritable
    ''' folder, shows a message and keeps the in-memory defaults.
    ''' </summary>
    Public Sub Load()

        Dim path As String = GetFileName()

        If Not File.Exists(path) Then

            'The file does not exist
            'create the file and the base structure

            'try to create the file
            Try
                Dim fs As FileStream
                fs = File.Open(path, FileMode.CreateNew)
                fs.Close()

                ' On first run the fields still hold their defaults, so the file is written
                ' with "False", the default size at position 0,0, and an empty login.
                CreateStructure()

            Catch ex As IOException
                MessageBox.Show(String.Format("Could not create settings file : {0}", ex.Message), _
                    Application.ProductName, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                Exit Sub
            Catch ex As Exception
                ' For other failures, such as an XML write error, the partly made file is deleted,
                ' so the next Load finds no file and tries again.
                File.Delete(path)
                MessageBox.Show(String.Format("Could not create settings file : {0}", ex.Message), _
                    Application.ProductName, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        'open the file
        Try
            Dim xmlDoc As XmlDocument
            xmlDoc = New XmlDocument
            ' Any read or parse error is swallowed, including a missing element or attribute or a
            ' bad Boolean or Integer. Values applied before the failure stay, the rest keep their
            ' prior values, and _modified is left as the setters made it.
            xmlDoc.Load(path)

            LoadSettings(xmlDoc.SelectSingleNode("//Preference"))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes only when something changed and the file exists; a missing file is not recreated
    ''' here, only by Load.
    ''' </summary>
    Public Sub Save()

        'save settings if modified
        If Not _modified Then Exit Sub

        'verify file exists
        Dim path As String = GetFileName()

        If Not File.Exists(path) Then
            Exit Sub
        End If

        'write settings
        Try
            CreateStructure()
        Catch ex As Exception
            MessageBox.Show(String.Format("Could not save settings: {0}", ex.Message), _
                                    Application.ProductName, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Builds a fresh document with empty attributes, fills them through SaveSetting from the
    ''' current properties, and overwrites the file. Any other content in the file is lost, and
    ''' these element and attribute names must match those LoadSettings reads.
    ''' </summary>
    Private Sub CreateStructure()
        Dim xmlDoc As New XmlDocument
        Dim xmlElement As XmlNode
        Dim xmlAttribute As XmlNode
        Dim xmlRoot As XmlNode

        xmlRoot = xmlDoc.CreateNode(XmlNodeType.Element, "Preference", "")
        xmlRoot = xmlDoc.AppendChild(xmlRoot)

        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "LaunchOnStartUp", "")
        xmlRoot.Attributes.Append(xmlAttribute)
        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "ShowPopUps", "")
        xmlRoot.Attributes.Append(xmlAttribute)


        xmlElement = xmlDoc.CreateNode(XmlNodeType.Element, "Window", "")
        xmlElement = xmlRoot.AppendChild(xmlElement)
        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "X", "")
        xmlElement.Attributes.Append(xmlAttribute)
        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Y", "")
        xmlElement.Attributes.Append(xmlAttribute)
        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Width", "")
        xmlElement.Attributes.Append(xmlAttribute)
        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Height", "")
        xmlElement.Attributes.Append(xmlAttribute)
        xmlElement = xmlDoc.CreateNode(XmlNodeType.Element, "URL", "")
        xmlElement = xmlRoot.AppendChild(xmlElement)
        xmlAttribute = xmlDoc.CreateNode(XmlNodeType.Attribute, "Login", "")
        xmlElement.Attributes.Append(xmlAttribute)

        SaveSetting(xmlRoot)
        xmlDoc.Save(GetFileName)
    End Sub

    ''' <summary>
    ''' An empty attribute means use the default: False for the flags, Defaults.Window for each
    ''' window field, and a built-in URL for the login. GetNamedItem returns Nothing for an absent
    ''' attribute, so .Value then throws and Load's Catch ends the read.
    ''' </summary>
    Private Sub LoadSettings(ByRef xmlRoot As XmlNode)
        Dim tmp As String

        tmp = xmlRoot.Attributes.GetNamedItem("LaunchOnStartUp").Value
        If tmp = "" Then
            ' Assigning through the property runs its setter, so every load also writes or deletes
            ' the Run registry value to match the file.
            LaunchOnStartup = False
        Else
            ' Boolean.Parse reads back the "True"/"False" text that SaveSetting writes, ignoring
            ' case; any other text throws.
            LaunchOnStartup = Boolean.Parse(tmp)
        End If

        tmp = xmlRoot.Attributes.GetNamedItem("ShowPopUps").Value
        If tmp = "" Then
            ShowPopUps = False
        Else
            ShowPopUps = Boolean.Parse(tmp)
        End If

        Dim xmlAttributes As XmlAttributeCollection
        xmlAttributes = xmlRoot.SelectSingleNode("Window").Attributes

        Dim WindowX As Integer = Defaults.Window.Left
        Dim WindowY As Integer = Defaults.Window.Top
        Dim WindowW As Integer = Defaults.Window.Width
        Dim WindowH As Integer = Defaults.Window.Height

        ' Example: X="120" gives WindowX 120, while X="" keeps Defaults.Window.Left.
        If xmlAttributes.GetNamedItem("X").Value <> "" Then _
            WindowX = Integer.Parse(xmlAttributes.GetNamedItem("X").Value)

        If xmlAttributes.GetNamedItem("Y").Value <> "" Then _
            WindowY = Integer.Parse(xmlAttributes.GetNamedItem("Y").Value)

        If xmlAttributes.GetNamedItem("Width").Value <> "" Then _
            WindowW = Integer.Parse(xmlAttributes.GetNamedItem("Width").Value)

        If xmlAttributes.GetNamedItem("Height").Value <> "" Then _
            WindowH = Integer.Parse(xmlAttributes.GetNamedItem("Height").Value)

        Window = New WindowSettings(WindowX, WindowY, WindowW, WindowH)

        xmlAttributes = xmlRoot.SelectSingleNode("URL").Attributes
        Dim loginUrl As String = "http://chatserver.example/source/winapp/1.0.0/"
        If xmlAttributes.GetNamedItem("Login").Value <> "" Then _
            loginUrl = xmlAttributes.GetNamedItem("Login").Value
        ' Assigned to the field directly rather than through Login, unlike the values above.
        _login = loginUrl

        ' Cleared last because the property assignments above each set it, while memory now
        ' matches the file.
        _modified = False
    End Sub

    ''' <summary>
    ''' Expects the node built by CreateStructure: every attribute looked up must exist, or .Value
    ''' throws. Integers are written in the current culture's format, which Integer.Parse in
    ''' LoadSettings reads back.
    ''' </summary>
    Private Sub SaveSetting(ByRef xmlRoot As XmlNode)

        xmlRoot.Attributes.GetNamedItem("LaunchOnStartUp").Value = LaunchOnStartup.ToString
        xmlRoot.Attributes.GetNamedItem("ShowPopUps").Value = ShowPopUps.ToString

        Dim xmlAttributes As XmlAttributeCollection
        xmlAttributes = xmlRoot.SelectSingleNode("Window").Attributes
        xmlAttributes.GetNamedItem("Width").Value = Window.Size.Width.ToString
        xmlAttributes.GetNamedItem("Height").Value = Window.Size.Height.ToString
        xmlAttributes.GetNamedItem("X").Value = Window.Left.ToString
        xmlAttributes.GetNamedItem("Y").Value = Window.Top.ToString

        xmlAttributes = xmlRoot.SelectSingleNode("URL").Attributes
        xmlAttributes.GetNamedItem("Login").Value = Login
    End Sub

    ''' <summary>
    ''' The file lives beside the executable, so saving needs write access to that folder.
    ''' </summary>
    Private Function GetFileName() As String
        Return Application.StartupPath + "\" + "Settings.xml"
    End Function

#End Region

End Class
