' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.DatabaseServices): not Autodesk's code. One in-memory
' database per drawing; every object gets a handle from the database's handle seed.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Private ReadOnly pValue As Long
        Public Sub New(value As Long)
            pValue = value
        End Sub
        Public ReadOnly Property Value As Long
            Get
                Return pValue
            End Get
        End Property
        Public ReadOnly Property IsOne As Boolean
            Get
                Return pValue = 1
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Hex(pValue)
        End Function
    End Structure

    Public Structure ObjectId
        Friend ReadOnly Obj As DBObject
        Friend Sub New(o As DBObject)
            Obj = o
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId(Nothing)
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Obj IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.IsErased
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Obj Is Nothing, New Handle(0), Obj.Handle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return If(Obj Is Nothing, Nothing, Obj.Database)
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return Obj.ObjectClass
            End Get
        End Property
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj Is b.Obj
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj IsNot b.Obj
        End Operator
        Public Overrides Function Equals(o As Object) As Boolean
            Return TypeOf o Is ObjectId AndAlso CType(o, ObjectId).Obj Is Obj
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Obj Is Nothing, 0, Obj.GetHashCode())
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    ''' <summary>A drawing object. It belongs to a database once AddToDatabase gave it a handle.</summary>
    Public Class DBObject
        Implements IDisposable
        Friend pDatabase As Database
        Friend pHandle As Long
        Friend pErased As Boolean
        Friend pTransaction As Transaction
        Friend pComView As Object

        Public ReadOnly Property Database As Database
            Get
                Return pDatabase
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(pHandle)
            End Get
        End Property
        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(pDatabase Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return pErased
            End Get
        End Property
        Public ReadOnly Property IsNewObject As Boolean
            Get
                Return pDatabase Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsTransactionResident As Boolean
            Get
                ' True for every object that is in a database, whether or not a transaction opened
                ' it. AutoCAD returns True only for objects opened through a transaction.
                Return pDatabase IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsDisposed As Boolean
            Get
                ' Always False, even after Dispose; AutoCAD reports True once the wrapper has been
                ' disposed.
                Return False
            End Get
        End Property
        ''' <summary>The COM view of the same drawing object, made once it is in a database.</summary>
        Public ReadOnly Property AcadObject As Object
            Get
                ' Only three COM classes are made here (light-weight polyline, plain entity, plain
                ' object). AutoCAD returns the specific COM type for each kind of entity, such as
                ' a line or a circle.
                If pDatabase Is Nothing Then Throw New Runtime.Exception("eNotInDatabase")
                If pComView Is Nothing Then pComView = MakeComView()
                Return pComView
            End Get
        End Property
        ''' <summary>A plain COM object for this object: a light-weight polyline, an entity or an object.</summary>
        Friend Overridable Function MakeComView() As Object
            Dim com As Interop.Common.AcadObject
            If TypeOf Me Is Polyline Then
                com = New Interop.Common.AcadLWPolyline()
            ElseIf TypeOf Me Is Entity Then
                com = New Interop.Common.AcadEntity()
            Else
                com = New Interop.Common.AcadObject()
            End If
            com.DbObject = Me
            Return com
        End Function
        ''' <summary>The class named by the type's RXClassName attribute, else "AcDb" and the type name.</summary>
        Public Overridable ReadOnly Property ObjectClass As RXClass
            Get
                Dim a = CType(Attribute.GetCustomAttribute(Me.GetType(), GetType(RXClassNameAttribute)), RXClassNameAttribute)
                If a IsNot Nothing Then Return New RXClass(a.Name, a.DxfName)
                Return New RXClass("AcDb" & Me.GetType().Name, Me.GetType().Name.ToUpper())
            End Get
        End Property
        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](erasing As Boolean)
            If pDatabase Is Nothing Then Throw New Runtime.Exception("eNotInDatabase")
            pErased = erasing
        End Sub
        ''' <summary>
        ''' Empty: open modes are not tracked in this stub. AutoCAD switches an object opened for
        ''' read to write here.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Public Sub DowngradeOpen()
        End Sub
        ''' <summary>
        ''' Empty. AutoCAD closes the object here, or frees it if it never went into a database.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DBObjectCollection
        Implements IEnumerable
        Private ReadOnly pItems As New List(Of DBObject)
        Public Function Add(value As DBObject) As Integer
            pItems.Add(value)
            Return pItems.Count - 1
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As DBObject
            Get
                Return pItems(index)
            End Get
            Set(value As DBObject)
                pItems(index) = value
            End Set
        End Property
        Public Sub Remove(value As DBObject)
            pItems.Remove(value)
        End Sub
        Public Sub RemoveAt(index As Integer)
            pItems.RemoveAt(index)
        End Sub
        Public Function Contains(value As DBObject) As Boolean
            Return pItems.Contains(value)
        End Function
        Public Sub Clear()
            pItems.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
        Public Sub Dispose()
        End Sub
    End Class

    ''' <summary>A drawing: objects by handle; handles are issued from the handle seed.</summary>
    Public Class Database
        Implements IDisposable
        Friend ReadOnly Objects As New Dictionary(Of Long, DBObject)
        Private pHandseed As Long = 1
        Private ReadOnly pTransactionManager As TransactionManager
        Friend ReadOnly BlockTable As BlockTable
        Friend ReadOnly ModelSpace As BlockTableRecord
        Friend ReadOnly Layers As LayerTable
        Private ReadOnly pScales As ObjectContextCollection
        Private pCannoscale As AnnotationScale
        ''' <summary>
        ''' Settable here. In AutoCAD, Filename is read-only and is set by opening or saving a
        ''' drawing.
        ''' </summary>
        Public Property Filename As String = ""

        Public Sub New()
            pTransactionManager = New TransactionManager(Me)
            BlockTable = New BlockTable()
            AddObject(BlockTable)
            ModelSpace = New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace}
            BlockTable.Add(ModelSpace)
            Layers = New LayerTable()
            AddObject(Layers)
            Layers.Add(New LayerTableRecord() With {.Name = "0", .ColorIndex = 7})
            pScales = New ObjectContextCollection(Me, "ACDB_ANNOTATIONSCALES",
                {1, 10, 20, 50, 100, 200, 250, 500, 1000, 2000, 5000}.Select(Function(n) New AnnotationScale("1:" & n, 1, n)))
            pCannoscale = pScales.Items(0)
        End Sub

        ''' <summary>Gives the object the next handle and makes it part of this drawing.</summary>
        Friend Function AddObject(obj As DBObject) As ObjectId
            If obj.pDatabase Is Nothing Then
                obj.pDatabase = Me
                obj.pHandle = pHandseed
                Objects(pHandseed) = obj
                pHandseed += 1
            End If
            Return obj.ObjectId
        End Function

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return pTransactionManager
            End Get
        End Property
        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return BlockTable.ObjectId
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return Layers.ObjectId
            End Get
        End Property
        ''' <summary>
        ''' Always model space, since this stub has no paper space or layouts. AutoCAD returns the
        ''' paper space block while paper space is active.
        ''' </summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return ModelSpace.ObjectId
            End Get
        End Property
        Public ReadOnly Property ObjectContextManager As ObjectContextManager
            Get
                Return New ObjectContextManager(pScales)
            End Get
        End Property
        ''' <summary>The current annotation scale (initially "1:1").</summary>
        Public Property Cannoscale As AnnotationScale
            Get
                Return pCannoscale
            End Get
            Set(value As AnnotationScale)
                If value Is Nothing Then Throw New Runtime.Exception("eNullObjectPointer")
                pCannoscale = value
            End Set
        End Property
        Public ReadOnly Property Handseed As Handle
            Get
                Return New Handle(pHandseed)
            End Get
        End Property
        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            Dim obj As DBObject = Nothing
            If Objects.TryGetValue(objHandle.Value, obj) Then
                id = obj.ObjectId
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' createIfNotFound and identifier are ignored, so an unknown handle always throws. AutoCAD
        ''' can make a new id for the handle when createIfNotFound is True.
        ''' </summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim id As ObjectId = ObjectId.Null
            If Not TryGetObjectId(objHandle, id) Then Throw New Runtime.Exception("eUnknownHandle")
            Return id
        End Function
        ''' <summary>
        ''' Empty. AutoCAD frees the drawing and its objects here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly pDatabase As Database
        Private ReadOnly pOpen As New List(Of Transaction)
        Friend Sub New(db As Database)
            pDatabase = db
        End Sub
        Public Function StartTransaction() As Transaction
            Return Track(New Transaction(Me))
        End Function
        Public Function StartOpenCloseTransaction() As OpenCloseTransaction
            Return CType(Track(New OpenCloseTransaction(Me)), OpenCloseTransaction)
        End Function
        Private Function Track(t As Transaction) As Transaction
            pOpen.Add(t)
            Return t
        End Function
        Friend Sub Ended(t As Transaction)
            pOpen.Remove(t)
        End Sub
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(pOpen.Count = 0, Nothing, pOpen(pOpen.Count - 1))
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return pOpen.Count
            End Get
        End Property
        ''' <summary>
        ''' The mode is ignored, and no transaction needs to be running. AutoCAD opens the object in
        ''' the top transaction and throws if there is none.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return Transaction.Open(id)
        End Function
    End Class

    ''' <summary>Opens objects; disposing it without Commit takes back the objects it added.</summary>
    Public Class Transaction
        Implements IDisposable
        Private ReadOnly pManager As TransactionManager
        Private ReadOnly pAdded As New List(Of DBObject)
        Private pEnded As Boolean
        Friend Sub New(manager As TransactionManager)
            pManager = manager
        End Sub
        Friend Shared Function Open(id As ObjectId) As DBObject
            If id.Obj Is Nothing Then Throw New Runtime.Exception("eNullObjectId")
            If id.Obj.IsErased Then Throw New Runtime.Exception("eWasErased")
            Return id.Obj
        End Function
        ''' <summary>
        ''' The mode is ignored, so opening for write never fails here. AutoCAD throws, for example,
        ''' for an entity on a locked layer.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return Open(id)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If openErased AndAlso id.Obj IsNot Nothing Then Return id.Obj
            Return Open(id)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then pAdded.Add(obj) Else pAdded.Remove(obj)
        End Sub
        Public Sub Commit()
            pAdded.Clear()
            [End]()
        End Sub
        ''' <summary>
        ''' Only marks the objects added through this transaction as erased; other changes to opened
        ''' objects stay. AutoCAD rolls back every change made inside the transaction.
        ''' </summary>
        Public Sub Abort()
            For Each o As DBObject In pAdded
                If o.pDatabase IsNot Nothing Then o.pErased = True
            Next
            pAdded.Clear()
            [End]()
        End Sub
        Private Sub [End]()
            If Not pEnded Then
                pEnded = True
                pManager.Ended(Me)
            End If
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not pEnded Then Abort()
        End Sub
    End Class

    Public Class OpenCloseTransaction
        Inherits Transaction
        Friend Sub New(manager As TransactionManager)
            MyBase.New(manager)
        End Sub
    End Class

    ''' <summary>A table of named records.</summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Friend ReadOnly Records As New List(Of SymbolTableRecord)
        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim r = Find(name)
                If r Is Nothing Then Throw New Runtime.Exception("eKeyNotFound")
                Return r.ObjectId
            End Get
        End Property
        Friend Function Find(name As String) As SymbolTableRecord
            Return Records.FirstOrDefault(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) AndAlso Not r.IsErased)
        End Function
        Public Function Add(record As SymbolTableRecord) As ObjectId
            Records.Add(record)
            Return pDatabase.AddObject(record)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records.Where(Function(r) Not r.IsErased).Select(Function(r) r.ObjectId).GetEnumerator()
        End Function
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    <RXClassName("AcDbBlockTable", "TABLE")>
    Public Class BlockTable
        Inherits SymbolTable
    End Class

    <RXClassName("AcDbLayerTable", "TABLE")>
    Public Class LayerTable
        Inherits SymbolTable
    End Class

    <RXClassName("AcDbLayerTableRecord", "LAYER")>
    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property ColorIndex As Short = 7
        Public Property Color As Colors.Color
            Get
                Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, ColorIndex)
            End Get
            Set(value As Colors.Color)
                ' Only the color index is stored, so a true color (ByColor) set here is reduced to
                ' its index. AutoCAD keeps the full color.
                ColorIndex = value.ColorIndex
            End Set
        End Property
        Public Property IsOff As Boolean
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
    End Class

    <RXClassName("AcDbBlockTableRecord", "BLOCK_RECORD")>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Public Const ModelSpace As String = "*Model_Space"
        Friend ReadOnly Entities As New List(Of Entity)
        Public Function AppendEntity(entity As Entity) As ObjectId
            Entities.Add(entity)
            entity.pOwner = Me
            Return pDatabase.AddObject(entity)
        End Function
    End Class

    ''' <summary>A drawing object with a layer, in a block such as model space.</summary>
    Public Class Entity
        Inherits DBObject
        Friend pOwner As BlockTableRecord
        Public Property Layer As String = "0"
        Public Property Visible As Boolean = True
        Public Property ColorIndex As Integer = 256
        Public Property LayerId As ObjectId
            Get
                If pDatabase Is Nothing Then Return ObjectId.Null
                Dim r = pDatabase.Layers.Find(Layer)
                Return If(r Is Nothing, ObjectId.Null, r.ObjectId)
            End Get
            Set(value As ObjectId)
                Layer = CType(value.Obj, LayerTableRecord).Name
            End Set
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return If(pOwner Is Nothing, ObjectId.Null, pOwner.ObjectId)
            End Get
        End Property
        ''' <summary>
        ''' Rebuilt from ColorIndex alone: 256 gives ByLayer, 0 gives ByBlock and any other value
        ''' ByAci. A true color set on an AutoCAD entity survives, but here it comes back as an
        ''' index.
        ''' </summary>
        Public Property Color As Colors.Color
            Get
                Return Colors.Color.FromColorIndex(If(ColorIndex = 256, Colors.ColorMethod.ByLayer, If(ColorIndex = 0, Colors.ColorMethod.ByBlock, Colors.ColorMethod.ByAci)), CShort(ColorIndex))
            End Get
            Set(value As Colors.Color)
                ColorIndex = value.ColorIndex
            End Set
        End Property
        Public Overridable Sub GetStretchPoints(points As Point3dCollection)
        End Sub
        ''' <summary>The box around the stretch points.</summary>
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim pts As New Point3dCollection()
                GetStretchPoints(pts)
                Return Extents3d.FromPoints(pts.Cast(Of Point3d)())
            End Get
        End Property
        ''' <summary>
        ''' Throws for any type that does not override it. AutoCAD transforms every entity.
        ''' </summary>
        Public Overridable Sub TransformBy(transform As Matrix3d)
            Throw New NotImplementedException("Entity.TransformBy for " & Me.GetType().Name)
        End Sub
        ''' <summary>Adds the plan intersections of two curves (as points on this one); other entities have none.</summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            Dim a As Curve = TryCast(Me, Curve), b As Curve = TryCast(entityPointer, Curve)
            If a Is Nothing OrElse b Is Nothing Then Return
            For Each p As Point3d In a.IntersectPoints(b, intersectType)
                If Not points.Contains(p) Then points.Add(p)
            Next
        End Sub
    End Class

    Public Class ObjectIdCollection
        Implements IEnumerable
        Private ReadOnly pItems As New List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            pItems.AddRange(ids)
        End Sub
        Public Function Add(value As ObjectId) As Integer
            pItems.Add(value)
            Return pItems.Count - 1
        End Function
        Public Sub Remove(value As ObjectId)
            pItems.Remove(value)
        End Sub
        Public Function Contains(value As ObjectId) As Boolean
            Return pItems.Contains(value)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return pItems(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
    End Class

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
    End Enum

    Public Enum DxfCode
        Start = 0
        Text = 1
        BlockName = 2
        Handle = 5
        LinetypeName = 6
        LayerName = 8
        Color = 62
    End Enum

    ''' <summary>A DXF group code with its value (selection filters).</summary>
    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
    End Structure

    Public Class AnnotationScale
        Public ReadOnly Property Name As String
        Public ReadOnly Property PaperUnits As Double
        Public ReadOnly Property DrawingUnits As Double
        Friend Sub New(name As String, paperUnits As Double, drawingUnits As Double)
            Me.Name = name
            Me.PaperUnits = paperUnits
            Me.DrawingUnits = drawingUnits
        End Sub
        Public ReadOnly Property Scale As Double
            Get
                Return PaperUnits / DrawingUnits
            End Get
        End Property
    End Class

    ''' <summary>The annotation scales of a drawing; CurrentContext is the drawing's Cannoscale.</summary>
    Public Class ObjectContextCollection
        Implements IEnumerable
        Private ReadOnly pDatabase As Database
        Friend ReadOnly Items As List(Of AnnotationScale)
        Public ReadOnly Property Name As String
        Friend Sub New(db As Database, name As String, scales As IEnumerable(Of AnnotationScale))
            pDatabase = db
            Me.Name = name
            Items = scales.ToList()
        End Sub
        Public Property CurrentContext As AnnotationScale
            Get
                Return pDatabase.Cannoscale
            End Get
            Set(value As AnnotationScale)
                pDatabase.Cannoscale = value
            End Set
        End Property
        Public Function HasContext(contextName As String) As Boolean
            Return GetContext(contextName) IsNot Nothing
        End Function
        Public Function GetContext(contextName As String) As AnnotationScale
            Return Items.FirstOrDefault(Function(s) String.Equals(s.Name, contextName, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class ObjectContextManager
        Private ReadOnly pScales As ObjectContextCollection
        Friend Sub New(scales As ObjectContextCollection)
            pScales = scales
        End Sub
        ''' <summary>"ACDB_ANNOTATIONSCALES" gives the annotation scales; other names give Nothing.</summary>
        Public Function GetContextCollection(collectionName As String) As ObjectContextCollection
            Return If(String.Equals(collectionName, pScales.Name, StringComparison.OrdinalIgnoreCase), pScales, Nothing)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
        Foreground = 197
        None = 200
    End Enum

    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Public ReadOnly Property ColorIndex As Short
        Private Sub New(method As ColorMethod, index As Short)
            ColorMethod = method
            ColorIndex = index
        End Sub
        ''' <summary>ByLayer gives index 256 and ByBlock 0 whatever index is passed.</summary>
        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Select Case method
                Case ColorMethod.ByLayer
                    Return New Color(method, 256)
                Case ColorMethod.ByBlock
                    Return New Color(method, 0)
                Case Else
                    Return New Color(method, index)
            End Select
        End Function
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return ColorMethod = ColorMethod.ByBlock
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return If(IsByLayer, "BYLAYER", If(IsByBlock, "BYBLOCK", ColorIndex.ToString()))
        End Function
    End Class

End Namespace
