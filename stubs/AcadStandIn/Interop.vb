' Stand-in for the AutoCAD COM interop (not the real product), written for this project:
' Autodesk.AutoCAD.Interop - application and document objects; SendCommand runs a command line synchronously.

Imports Autodesk.AutoCAD.ApplicationServices

Namespace Autodesk.AutoCAD.Interop

    Public Class AcadApplication
        Friend Sub New()
        End Sub

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Return If(doc Is Nothing, Nothing, New AcadDocument(doc))
            End Get
        End Property
    End Class

    Public Class AcadDocument
        Private ReadOnly m_doc As Document

        Friend Sub New(doc As Document)
            m_doc = doc
        End Sub

        ''' <summary>Runs the command line on this document: "-VIEW name" sets the view saved with the drawing;
        ''' any other command is queued for the host.</summary>
        Public Sub SendCommand(command As String)
            Dim words As String() = command.Split(New Char() {" "c, ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 0 Then Return
            If words(0).TrimStart("_"c, "."c, "-"c).Equals("VIEW", StringComparison.OrdinalIgnoreCase) AndAlso words.Length > 1 Then
                AcadStandIn.Host.SetView(m_doc, words(1))
            Else
                AcadStandIn.Host.QueueCommand(command)
            End If
        End Sub
    End Class

End Namespace
