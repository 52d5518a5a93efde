' Keeps the plug-in's settings in XML files and exposes them as shared properties. Two plain
' classes hold user and global values with their defaults, and XmlSerializer reads and writes them
' through their public properties. Initialize loads the global file from the bundle's
' Contents\Config folder and the user file from a folder under the roaming application data, using
' defaults when a file is missing and writing a fresh user file. The shared properties then read
' and write the loaded objects in LoadedConfig, so a change stays in memory until saveUserSettings
' writes the user object back.
Imports System.IO
Imports System.Reflection
Imports System.Xml, System.Xml.Serialization

Namespace My
''' <summary>
''' XmlSerializer creates this with its field defaults and sets only the elements found in the file,
''' so a setting missing from an older file keeps its default; renaming a property leaves its old
''' element unread.
''' </summary>
Public Class ClsVelvavex4AcadUserXmlConfig
    Private m_ChangeToModelSpace As Boolean = False
    ''' <summary>
    ''' Both paths default to the current user's temp folder.
    ''' </summary>
    Private m_CurrL3Dpath As String = IO.Path.GetTempPath
    Private m_ExportPath As String = IO.Path.GetTempPath
    Private m_HangermarkFontHeight As Integer = 122
    Private m_HangermarkVisible As Boolean = False
    ''' <summary>
    ''' "0" is AutoCAD's default layer, present in every drawing.
    ''' </summary>
    Private m_Layer_Hangermark As String = "0"
    Private m_Layer_Support As String = "0"
    Private m_LoggingEnabled As Boolean = False
    Private m_PartAsBlock As Boolean = True
    Private m_Show_Hangermark As Boolean = False
    Private m_SkipOverrideDialog As Boolean = False
    Private m_UseGroup As Boolean = False
    Private m_ZoomToSupport As Boolean = False

    Public Property ChangeToModelSpace() As Boolean
        Get
            Return m_ChangeToModelSpace
        End Get
        Set(ByVal value As Boolean)
            m_ChangeToModelSpace = value
        End Set
    End Property

    Public Property CurrL3Dpath() As String
        Get
            Return m_CurrL3Dpath
        End Get
        Set(ByVal value As String)
            m_CurrL3Dpath = value
        End Set
    End Property

    Public Property ExportPath() As String
        Get
            Return m_ExportPath
        End Get
        Set(ByVal value As String)
            m_ExportPath = value
        End Set
    End Property

    Public Property HangermarkFontHeight() As Integer
        Get
            Return m_HangermarkFontHeight
        End Get
        Set(ByVal value As Integer)
            m_HangermarkFontHeight = value
        End Set
    End Property

    Public Property HangermarkVisible() As Boolean
        Get
            Return m_HangermarkVisible
        End Get
        Set(ByVal value As Boolean)
            m_HangermarkVisible = value
        End Set
    End Property

    Public Property Layer_Hangermark() As String
        Get
            Return m_Layer_Hangermark
        End Get
        Set(ByVal value As String)
            m_Layer_Hangermark = value
        End Set
    End Property

    Public Property Layer_Support() As String
        Get
            Return m_Layer_Support
        End Get
        Set(ByVal value As String)
            m_Layer_Support = value
        End Set
    End Property

    Public Property LoggingEnabled() As Boolean
        Get
            Return m_LoggingEnabled
        End Get
        Set(ByVal value As Boolean)
            m_LoggingEnabled = value
        End Set
    End Property

    Public Property PartAsBlock() As Boolean
        Get
            Return m_PartAsBlock
        End Get
        Set(ByVal value As Boolean)
            m_PartAsBlock = value
        End Set
    End Property

    Public Property Show_Hangermark() As Boolean
        Get
            Return m_Show_Hangermark
        End Get
        Set(ByVal value As Boolean)
            m_Show_Hangermark = value
        End Set
    End Property

    Public Property SkipOverrideDialog() As Boolean
        Get
            Return m_SkipOverrideDialog
        End Get
        Set(ByVal value As Boolean)
            m_SkipOverrideDialog = value
        End Set
    End Property

    Public Property UseGroup() As Boolean
        Get
            Return m_UseGroup
        End Get
        Set(ByVal value As Boolean)
            m_UseGroup = value
        End Set
    End Property

    Public Property ZoomToSupport() As Boolean
        Get
            Return m_ZoomToSupport
        End Get
        Set(ByVal value As Boolean)
            m_ZoomToSupport = value
        End Set
    End Property


End Class

''' <summary>
''' saveUserSettings writes only the user object, so this one is only ever read.
''' </summary>
Public Class ClsVelvavex4AcadGlobalXmlConfig
    Private m_DatabaseName As String = ""

    Public Property DatabaseName() As String
        Get
            Return m_DatabaseName
        End Get
        Set(ByVal value As String)
            m_DatabaseName = value
        End Set
    End Property

End Class

Public Class VelvavexAcadPlugInSettings
    ''' <summary>
    ''' Resolves to the roaming application data folder, a vendor folder, "AutoCAD plugins", a
    ''' folder named after the assembly file without extension, and then the XML file, so each
    ''' plug-in assembly has its own user file. Computed once when the class is first used.
    ''' </summary>
    Private Shared m_UserConfigFile As String = Path.Combine(Environment.GetFolderPath(
                                                         Environment.SpecialFolder.ApplicationData),
                                                         "DRALAVIK",
                                                         "AutoCAD plugins",
                                                         Path.GetFileNameWithoutExtension([Assembly].GetExecutingAssembly().Location),
                                                         "VELVAVEX3Dplugin.xml")

    Public Shared Sub saveUserSettings()
        Try
            ' A directory failure is reported but the write below is still tried; its own catch
            ' reports any second error.
            Dim folderName As String = IO.Path.GetDirectoryName(m_UserConfigFile)
            If Not System.IO.Directory.Exists(folderName) Then
                System.IO.Directory.CreateDirectory(folderName)
            End If
        Catch ex As Exception
            LogAndPrint(ex)
            ShowExceptionMessage(My.Resources.CanTCreateDirectoryForUserSettingsFile, ex)
        End Try
        Try
            Dim x As New XmlSerializer(GetType(ClsVelvavex4AcadUserXmlConfig))
            ' create a UTF-8 encoding text writer with indents
            ' the indents make the XML nice for display - they can be removed for production to make the files smaller
            Dim writer As New XmlTextWriter(m_UserConfigFile, New System.Text.UTF8Encoding())
            writer.Formatting = Formatting.Indented
            ' One tab per nesting level.
            writer.Indentation = 1
            writer.IndentChar = ControlChars.Tab

            ' serialize
            x.Serialize(writer, LoadedConfig.m_UserConfig)
            writer.Close()

        Catch ex As Exception
            LogAndPrint(ex)
            ShowExceptionMessage(ex)
        End Try
    End Sub


    Public Shared ReadOnly Property AssemblyDirectory() As String
        Get
            ' CodeBase is a file URI; UriBuilder.Path keeps escapes such as %20, which
            ' UnescapeDataString turns back into spaces before GetDirectoryName cuts off the file
            ' name.
            Dim codeBase As String = [Assembly].GetExecutingAssembly().CodeBase
            Dim unescapedPath As String
            Dim uriBld As UriBuilder = New UriBuilder(codeBase)
            unescapedPath = Uri.UnescapeDataString(uriBld.Path)
            Return Path.GetDirectoryName(unescapedPath)
        End Get
    End Property

    Public Shared ReadOnly Property BundlePath() As String
        Get
            Dim Pos As Integer
            Dim BndlPath As String = AssemblyDirectory
            Dim Bundle As String = ".bundle"

            'Trim SubFolder in case of Debug startpath only
            '----------------------------------------------
            BndlPath = BndlPath.TrimEnd(New [Char]() {" "c, "\"c})

            'Path irgendwie zerlegen
            '-----------------------
            Pos = InStr(BndlPath, Bundle, CompareMethod.Text)

            ' Climbs parent folders until ".bundle" ends within 7 characters of the path's end.
            ' Example: "C:\A.bundle\Contents" has length 20 and Pos 5; 15 > 7, so it climbs to
            ' "C:\A.bundle" (length 11, 11 - 5 = 6), which is returned.
            Do While (BndlPath.Length - Pos) > Bundle.Length
                BndlPath = Directory.GetParent(BndlPath).FullName
                BndlPath = BndlPath.TrimEnd(New [Char]() {" "c, "\"c})
                Pos = InStr(BndlPath, Bundle, CompareMethod.Text)
            Loop
            BundlePath = BndlPath
        End Get
    End Property

    Public Shared Sub LoadGlobalSettings()
        ' Example: with bundle C:\A.bundle this is
        ' C:\A.bundle\Contents\Config\VELVAVEX3Dplugin.xml; same file name as the user file but in
        ' a different folder.
        Dim newPath As String = Path.Combine(BundlePath, "Contents", "Config", "VELVAVEX3Dplugin.xml")
        If File.Exists(newPath) Then
            Try
                Dim x As New XmlSerializer(GetType(ClsVelvavex4AcadGlobalXmlConfig))
                ' A FileStream is needed to read the XML document. Using closes it on an error too.
                Using fs As New FileStream(newPath, FileMode.Open, FileAccess.Read)
                    Dim reader As New XmlTextReader(fs)
                    ' Without a resolver the reader does not fetch external resources the XML
                    ' refers to.
                    reader.XmlResolver = Nothing
                    ' Use the Deserialize method to restore the object's state.
                    LoadedConfig.m_GlobalConfig = CType(x.Deserialize(reader), ClsVelvavex4AcadGlobalXmlConfig)
                    reader.Close()
                End Using

            Catch ex As System.Exception
                ' On a read error m_GlobalConfig keeps its previous value.
                LogAndPrint(ex)
                ShowExceptionMessage(ex)
            End Try
        Else
            ' Goes to the command line of the active document.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(My.Resources.CommonConfigurationFileDoesnTExistUsingDef)
            LoadedConfig.m_GlobalConfig = New ClsVelvavex4AcadGlobalXmlConfig
        End If
    End Sub

    Public Shared Sub LoadUserSettings()
        If File.Exists(m_UserConfigFile) Then

            Try
                Dim x As New XmlSerializer(GetType(ClsVelvavex4AcadUserXmlConfig))
                ' A FileStream is needed to read the XML document. Using closes it on an error too.
                Using fs As New FileStream(m_UserConfigFile, FileMode.Open)
                    Dim reader As New XmlTextReader(fs)
                    reader.XmlResolver = Nothing
                    ' Use the Deserialize method to restore the object's state.
                    LoadedConfig.m_UserConfig = CType(x.Deserialize(reader), ClsVelvavex4AcadUserXmlConfig)
                    reader.Close()
                End Using

            Catch ex As System.Exception
                LogAndPrint(ex)
                ShowExceptionMessage(ex)
            End Try
        Else
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(My.Resources.UserConfigurationFileDoesnTExistUsingDefau)
            LoadedConfig.m_UserConfig = New ClsVelvavex4AcadUserXmlConfig
            ' Writes the defaults at once so the next start finds a user file.
            saveUserSettings()
        End If
    End Sub

    ''' <summary>
    ''' Must run before any shared property below is used, since they all read through LoadedConfig. Global
    ''' settings load before user settings, but neither load depends on the other here.
    ''' </summary>
    Public Shared Sub Initialize()
        LoadGlobalSettings()
        LoadUserSettings()
    End Sub

#Region "Global module value storage and retrieval"

    ''' <summary>
    ''' The setters below change only LoadedConfig.m_UserConfig in memory; saveUserSettings persists
    ''' them.
    ''' </summary>
    Public Shared Property ChangeToModelSpace() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.ChangeToModelSpace
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.ChangeToModelSpace = value
        End Set
    End Property

    Public Shared Property CurrL3Dpath() As String
        Get
            Return LoadedConfig.m_UserConfig.CurrL3Dpath
        End Get
        Set(ByVal value As String)
            LoadedConfig.m_UserConfig.CurrL3Dpath = value
        End Set
    End Property

    ''' <summary>
    ''' If the stored name contains "..\", every "..\" is removed and the rest is joined to the
    ''' parent of the assembly folder, one level up however many there were. Example: "..\Data\x.db"
    ''' with assembly folder C:\A\Bin gives C:\A\Data\x.db. Other names come back unchanged.
    ''' </summary>
    Public Shared ReadOnly Property DatabaseName() As String
        Get
            Return If(LoadedConfig.m_GlobalConfig.DatabaseName.Contains("..\"), Path.Combine(IO.Directory.GetParent(AssemblyDirectory).FullName, LoadedConfig.m_GlobalConfig.DatabaseName.Replace("..\", "")), LoadedConfig.m_GlobalConfig.DatabaseName)
        End Get
    End Property

    Public Shared Property ExportPath() As String
        Get
            Return LoadedConfig.m_UserConfig.ExportPath
        End Get
        Set(ByVal value As String)
            LoadedConfig.m_UserConfig.ExportPath = value
        End Set
    End Property

    Public Shared Property HangermarkFontHeight() As Integer
        Get
            Return LoadedConfig.m_UserConfig.HangermarkFontHeight
        End Get
        Set(ByVal value As Integer)
            LoadedConfig.m_UserConfig.HangermarkFontHeight = value
        End Set
    End Property

    Public Shared Property HangermarkVisible() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.HangermarkVisible
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.HangermarkVisible = value
        End Set
    End Property

    Public Shared Property Layer_Hangermark() As String
        Get
            Return LoadedConfig.m_UserConfig.Layer_Hangermark
        End Get
        Set(ByVal value As String)
            LoadedConfig.m_UserConfig.Layer_Hangermark = value
        End Set
    End Property

    Public Shared Property Layer_Support() As String
        Get
            Return LoadedConfig.m_UserConfig.Layer_Support
        End Get
        Set(ByVal value As String)
            LoadedConfig.m_UserConfig.Layer_Support = value
        End Set
    End Property

    Public Shared Property LoggingEnabled() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.LoggingEnabled
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.LoggingEnabled = value
        End Set
    End Property

    Public Shared Property PartAsBlock() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.PartAsBlock
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.PartAsBlock = value
        End Set
    End Property

    Public Shared Property Show_Hangermark() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.Show_Hangermark
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.Show_Hangermark = value
        End Set
    End Property

    Public Shared Property SkipOverrideDialog() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.SkipOverrideDialog
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.SkipOverrideDialog = value
        End Set
    End Property

    Public Shared Property UseGroup() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.UseGroup
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.UseGroup = value
        End Set
    End Property

    Public Shared Property ZoomToSupport() As Boolean
        Get
            Return LoadedConfig.m_UserConfig.ZoomToSupport
        End Get
        Set(ByVal value As Boolean)
            LoadedConfig.m_UserConfig.ZoomToSupport = value
        End Set
    End Property

#End Region
End Class
End Namespace
