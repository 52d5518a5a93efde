Imports Autodesk.ProcessPower.PnP3dObjects

Namespace SupportClasses

    ''' <summary>
    ''' The plug-in's own support entity: a Plant support whose SymbolId is the support's block,
    ''' placed with its position, rotation and port by AddEntitiesAsSupportBlock.
    ''' </summary>
    Public Class DRALAVIK_Support
        Inherits Support
    End Class

End Namespace
