' Holds process-wide state as public module fields that any code in the assembly can read and
' overwrite. Fields without an initializer start at their type's default value, and
' StringInRootNameSpace starts as "xx".
Imports System.Windows.Forms
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs

Module GlobalVars
   Public StringInRootNameSpace As String = "xx"
   Public LiEMass As Double
   Public LiKipp As Integer
   Public LiDreh90 As Integer
   Public LiRohrDM As Double
   Public LiBreiteEing As Double
   Public LiBreiteOrig As Double
   Public LiBreiteArtikel As Double
   Public LiUAnschl As Integer
   Public insertPartManual As Boolean
   Public WithType_71_72 As Boolean
   Public LiHoehendiff As Double
   Public HaengerN As Double
   Public mZoffset As Double
   Public TYP53_29_X As Double
   Public LiLoadGroup As String
   Public typ77anz As Integer
   Public typ77dis As Integer
   Public strDatenbankPfad As String
   Public Supportdata As TSupportdata
   Public PartListData() As TpartListData

End Module
