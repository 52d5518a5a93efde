Imports Autodesk.AutoCAD.Runtime

<Assembly: ExtensionApplication(GetType(Velvavex4AcadAppExt))>
<Assembly: CommandClass(GetType(Commands))>

''' <summary>
''' The class AutoCAD creates when it loads the plug-in. The work is done in
''' CustomClass_Velvavex4AcadAppExt.
''' </summary>
Public Class Velvavex4AcadAppExt
  Inherits CustomClass_Velvavex4AcadAppExt

  ''' <summary>
  ''' AutoCAD major version this build is made for: 24 is AutoCAD 2021 to 2024.
  ''' </summary>
  Public Overrides ReadOnly Property AssemblyCompiled4AcadMajorVersion() As Integer
    Get
      Return 24
    End Get
  End Property

End Class
