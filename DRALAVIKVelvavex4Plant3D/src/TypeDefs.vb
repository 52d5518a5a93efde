Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Plain data types shared by the part generators, the L3D reader and the XData writer.
''' </summary>
Module TypeDefs

    ''' <summary>
    ''' A 3D point. It is a value type, so "b = a" copies and a later change to b leaves a alone.
    ''' </summary>
    Public Structure Vector
        Public x, y, z As Double
    End Structure

    ''' <summary>
    ''' Data of the support being built. SetXDataArray writes it to the support's XData.
    ''' </summary>
    Public Class TSupportdata
        Public Hangermark As String = ""
        Public height, breiteEingabe, breiteDB, Xcoor, Ycoor, Zcoor, Zangle As Double
        Public PipeCenter As Point3d
        ''' <summary>
        ''' Nothing when the support has no connection points.
        ''' </summary>
        Public ConnectionPoints() As Point3d
    End Class

    ''' <summary>
    ''' One row of an L3D part list. The first eleven fields come from both file formats, the rest
    ''' only from the 2020 format.
    ''' </summary>
    Public Structure TpartListData
        Public typ As String
        Public Ori, Rot90, Ori_Bottom, E_DIM, pipe, width, Xoff, Yoff, zoff, topCon As Integer
        Public No As Integer
        Public Typ_NEW As String
        Public Qty As Integer
        Public Weight As Double
        Public Material, Description, Dimension As String
    End Structure

End Module
