' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): label styles, the Civil database and the style export conflict methods. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccLabelStyle
        Inherits IAeccLabelStyle
    End Class

    Public Class IAeccLabelStyle
        Inherits IAeccStyle
        Public Overridable ReadOnly Property TextComponents As New IAeccLabelStyleTextComponents()
        Friend Overrides Sub CopyInto(target As StyleBase)
            MyBase.CopyInto(target)
            Dim texts = CType(target.AcadObject, IAeccLabelStyle).TextComponents.Items
            texts.Clear()
            texts.AddRange(TextComponents.Items.Select(Function(t) t.Copy()))
        End Sub
    End Class

    Public Class IAeccLabelStyles
        Inherits StandIn.StyleCollection(Of AeccLabelStyle)
    End Class

    Public Enum AeccStyleExportConflictResolutionMethod
        AeccOverwrite = 0
        AeccRename = 1
        AeccDont = 2
    End Enum

    Public Class IAeccDatabase
        Inherits AcadDatabase
    End Class

End Namespace
