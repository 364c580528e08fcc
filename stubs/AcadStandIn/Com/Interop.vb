' Plain stand-in for the AutoCAD host's COM API (Autodesk.AutoCAD.Interop and .Interop.Common): not Autodesk's
' code, only the members the plug-in reaches. The COM types are classes in single-inheritance chains, so one
' object is at once e.g. IAcadDocument, AcadDocument and the Civil IAeccDocument.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.Interop

    ''' <summary>
    ''' Shows the host's application, document, database and model space as thin COM views: each
    ''' reaches the managed document through Doc, or its drawing object through DbObject, and the
    ''' Civil application, document and database are these same objects.
    ''' </summary>
    Public Class IAcadApplication
        Public Overridable ReadOnly Property ActiveDocument As AcadDocument
            Get
                Dim doc = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Return If(doc Is Nothing, Nothing, CType(doc.AcadDocument, AcadDocument))
            End Get
        End Property
    End Class

    Public Class AcadApplication
        Inherits IAcadApplication
        ''' <summary>The Civil application is this same object.</summary>
        Public Overridable Function GetInterfaceObject(ProgID As String) As Object
            ' In this stub the Civil application is this same object; AutoCAD loads and returns a
            ' separate Civil application object.
            If ProgID.ToUpperInvariant() Like "AECCXUILAND.AECCAPPLICATION*" Then Return Me
            Throw New System.Runtime.InteropServices.COMException("Problem in loading application " & ProgID)
        End Function
        Public Overridable Sub Update()
            ' Throws in this stub; AutoCAD's Update refreshes the display.
            Throw New NotImplementedException("AcadApplication.Update")
        End Sub
    End Class

    Public Class IAcadDocument
        Friend Doc As ApplicationServices.Document
        Public Overridable ReadOnly Property Application As AcadApplication
            Get
                Return ApplicationServices.Application.ComApplication
            End Get
        End Property
        Public Overridable ReadOnly Property FullName As String
            Get
                Return Doc.Database.Filename
            End Get
        End Property
        Public Overridable ReadOnly Property Name As String
            Get
                Return Doc.Name
            End Get
        End Property
        ''' <summary>The COM object of the drawing object with this hex handle; an unknown handle throws.</summary>
        Public Overridable Function HandleToObject(Handle As String) As Object
            Dim id As DatabaseServices.ObjectId
            If Not Doc.Database.TryGetObjectId(New DatabaseServices.Handle(Convert.ToInt64(Handle, 16)), id) OrElse id.IsErased Then
                Throw New System.Runtime.InteropServices.COMException("Unknown handle " & Handle)
            End If
            Return DatabaseServices.Transaction.Open(id).AcadObject
        End Function
        Public Overridable Sub Close(Optional SaveChanges As Object = Nothing, Optional FileName As Object = Nothing)
            ' Throws in this stub, where AutoCAD closes the document.
            Throw New NotImplementedException("IAcadDocument.Close")
        End Sub
    End Class

    Public Class AcadDocument
        Inherits IAcadDocument
        Public Event BeginDocClose(ByRef Cancel As Boolean)
        Public Event Deactivate()
        Friend Sub RaiseDeactivate()
            RaiseEvent Deactivate()
        End Sub
        Private pDatabase As Autodesk.AECC.Interop.Land.IAeccDatabase
        Public Overridable ReadOnly Property Database As AcadDatabase
            Get
                If pDatabase Is Nothing Then pDatabase = New Autodesk.AECC.Interop.Land.IAeccDatabase With {.Doc = Doc}
                Return pDatabase
            End Get
        End Property
        Public Overridable ReadOnly Property ModelSpace As AcadModelSpace
            Get
                Return New AcadModelSpace With {.DbObject = Doc.Database.ModelSpace}
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Interop.Common

    ''' <summary>Base of every COM drawing object; DbObject is the managed object it shows.</summary>
    Public Class AcadObject
        Friend DbObject As Autodesk.AutoCAD.DatabaseServices.DBObject
        Public Overridable ReadOnly Property Application As Object
            Get
                Return ApplicationServices.Application.ComApplication
            End Get
        End Property
        Public Overridable ReadOnly Property Document As Object
            Get
                Return StandIn.Civil.DocumentOf(DbObject.Database)
            End Get
        End Property
        Public Overridable ReadOnly Property Handle As String
            Get
                Return Hex(DbObject.Handle.Value)
            End Get
        End Property
        Public Overridable ReadOnly Property ObjectID As Long
            Get
                Return DbObject.Handle.Value
            End Get
        End Property
        Public Overridable ReadOnly Property ObjectName As String
            Get
                Return DbObject.ObjectClass.Name
            End Get
        End Property
        Friend ReadOnly Property IsErased As Boolean
            Get
                Return DbObject Is Nothing OrElse DbObject.IsErased
            End Get
        End Property
        Public Overridable Sub Delete()
            DbObject.Erase()
        End Sub
    End Class

    Public Class AcadEntity
        Inherits AcadObject
        Public Overridable Property Layer As String
            Get
                Return CType(DbObject, DatabaseServices.Entity).Layer
            End Get
            Set(value As String)
                CType(DbObject, DatabaseServices.Entity).Layer = value
            End Set
        End Property
        Public Overridable Property Visible As Boolean
            Get
                Return CType(DbObject, DatabaseServices.Entity).Visible
            End Get
            Set(value As Boolean)
                CType(DbObject, DatabaseServices.Entity).Visible = value
            End Set
        End Property
        Public Overridable Function Copy() As Object
            ' Throws in this stub; AutoCAD returns a copy of the entity.
            Throw New NotImplementedException("AcadEntity.Copy")
        End Function
        Public Overridable Sub Update()
            ' Throws in this stub, where AutoCAD redraws the entity.
            Throw New NotImplementedException("AcadEntity.Update")
        End Sub
    End Class

    Public Class IAcadLWPolyline
        Inherits AcadEntity
    End Class

    Public Class AcadLWPolyline
        Inherits IAcadLWPolyline
    End Class

    Public Class AcadModelSpace
        Inherits AcadObject
        ''' <summary>A new polyline (layer 0) through the x,y pairs of a Double array; fewer than two pairs throw.</summary>
        Public Overridable Function AddLightWeightPolyline(VerticesList As Object) As AcadLWPolyline
            Dim xy = CType(VerticesList, Double())
            If xy.Length < 4 OrElse xy.Length Mod 2 <> 0 Then Throw New ArgumentException("A polyline needs x,y pairs of at least two vertices")
            Dim pl As New DatabaseServices.Polyline()
            For i As Integer = 0 To xy.Length \ 2 - 1
                pl.AddVertexAt(i, New Geometry.Point2d(xy(2 * i), xy(2 * i + 1)), 0, 0, 0)
            Next
            CType(DbObject, DatabaseServices.BlockTableRecord).AppendEntity(pl)
            Return CType(pl.AcadObject, AcadLWPolyline)
        End Function
    End Class

    ''' <summary>The COM view of a drawing's database (the Civil database is the same object).</summary>
    Public Class AcadDatabase
        Friend Doc As ApplicationServices.Document
    End Class

End Namespace
