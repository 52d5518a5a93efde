Imports Autodesk.ProcessPower.PnP3dObjects

Namespace SupportClasses

    ''' <summary>
    ''' The plug-in's own support entity: a Plant support whose SymbolId is the support's block,
    ''' placed with its position, rotation and port by AddEntitiesAsSupportBlock.
    ''' </summary>
    Public Class DRALAVIK_Support
        Inherits Support
    End Class

    ''' <summary>
    ''' Named by an Imports in SupportDef.vb; no member of it is used.
    ''' </summary>
    Public Class MeasurementWithTolerance
    End Class

End Namespace
