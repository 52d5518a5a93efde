Namespace My

    ''' <summary>
    ''' Holds the loaded configuration. VelvavexAcadPlugInSettings fills both fields when it
    ''' initializes; they are Nothing until then.
    ''' </summary>
    Friend Module LoadedConfig
        Public m_UserConfig As ClsVelvavex4AcadUserXmlConfig
        Public m_GlobalConfig As ClsVelvavex4AcadGlobalXmlConfig
    End Module

End Namespace
