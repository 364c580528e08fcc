' Plain stand-in for the host: how Civil COM objects live in a drawing. Not Autodesk's code. Each Civil object
' (surface, site, alignment, ...) is carried by a drawing object in the database, linked both ways (the drawing
' object's AcadObject is the COM object, the COM object's DbObject the drawing object), so handles, HandleToObject,
' erasing and the style scan see one object. Styles are the managed styles of CivilStyles.vb; their COM views
' hold only what the managed style does not. COM collections of a drawing's objects are read from the database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace StandIn

    ''' <summary>The drawing object that carries a Civil COM object; it reports the Civil class names.</summary>
    Friend Class CivilObject
        Inherits Entity
        Private ReadOnly pClass As Autodesk.AutoCAD.Runtime.RXClass
        Friend Sub New(rxName As String, dxfName As String)
            pClass = New Autodesk.AutoCAD.Runtime.RXClass(rxName, dxfName)
        End Sub
        Public Overrides ReadOnly Property ObjectClass As Autodesk.AutoCAD.Runtime.RXClass
            Get
                Return pClass
            End Get
        End Property
    End Class

    Friend Module Civil
        ''' <summary>Puts a Civil COM object into the drawing: carried by a new object in model space (or the given one).</summary>
        Friend Function Register(Of T As AcadObject)(db As Database, com As T, rxName As String, dxfName As String,
                                                     Optional layer As String = "0", Optional carrier As Entity = Nothing) As T
            If carrier Is Nothing Then carrier = New CivilObject(rxName, dxfName)
            carrier.Layer = If(String.IsNullOrEmpty(layer), "0", layer)
            db.ModelSpace.AppendEntity(carrier)
            Link(carrier, com)
            Return com
        End Function
        Friend Sub Link(obj As DBObject, com As AcadObject)
            obj.pComView = com
            com.DbObject = obj
        End Sub
        ''' <summary>The Civil document of the drawing that holds the database.</summary>
        Friend Function DocumentOf(db As Database) As Autodesk.AECC.Interop.UiLand.AeccDocument
            For Each d As Document In Core.Application.DocumentManager.Items
                If d.Database Is db Then Return CType(d.AcadDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
            Next
            Return Nothing
        End Function
        ''' <summary>The COM objects of a kind in the drawing, in handle order.</summary>
        Friend Function ComObjects(Of T As Class)(db As Database) As IEnumerable(Of T)
            Return db.Objects.Values.Where(Function(o) Not o.IsErased AndAlso (o.pComView IsNot Nothing OrElse TypeOf o Is StyleBase)) _
                                    .Select(Function(o) TryCast(o.AcadObject, T)).Where(Function(c) c IsNot Nothing)
        End Function
        Private ReadOnly pComTypes As New Dictionary(Of String, Type) From {
            {"SurfaceStyle", GetType(Autodesk.AECC.Interop.Land.AeccSurfaceStyle)},
            {"AlignmentStyle", GetType(Autodesk.AECC.Interop.Land.AeccAlignmentStyle)},
            {"ProfileStyle", GetType(Autodesk.AECC.Interop.Land.AeccProfileStyle)},
            {"ProfileViewStyle", GetType(Autodesk.AECC.Interop.Land.AeccProfileViewStyle)},
            {"SampleLineStyle", GetType(Autodesk.AECC.Interop.Land.AeccSampleLineStyle)},
            {"SectionStyle", GetType(Autodesk.AECC.Interop.Land.AeccSectionStyle)},
            {"SectionViewStyle", GetType(Autodesk.AECC.Interop.Land.AeccSectionViewStyle)},
            {"LabelStyle", GetType(Autodesk.AECC.Interop.Land.AeccLabelStyle)},
            {"AlignmentLabelStyleSet", GetType(Autodesk.AECC.Interop.Land.IAeccAlignmentLabelStyleSet)},
            {"ProfileLabelStyleSet", GetType(Autodesk.AECC.Interop.Land.IAeccProfileLabelStyleSet)},
            {"SectionLabelStyleSet", GetType(Autodesk.AECC.Interop.Land.IAeccSectionLabelStyleSet)},
            {"ProfileViewBandStyleSet", GetType(Autodesk.AECC.Interop.Land.IAeccProfileViewBandStyleSet)},
            {"SectionViewBandStyleSet", GetType(Autodesk.AECC.Interop.Land.IAeccSectionViewBandStyleSet)},
            {"GroupPlotStyle", GetType(Autodesk.AECC.Interop.Land.AeccGroupPlotStyle)},
            {"SheetStyle", GetType(Autodesk.AECC.Interop.Land.IAeccSheetStyle)},
            {"ProfileDataBandStyle", GetType(Autodesk.AECC.Interop.Land.IAeccBandProfileDataStyle)},
            {"SectionDataBandStyle", GetType(Autodesk.AECC.Interop.Land.AeccBandStyle)},
            {"VerticalGeometryBandStyle", GetType(Autodesk.AECC.Interop.Land.IAeccBandVerticalGeometryStyle)},
            {"SuperElevationBandStyle", GetType(Autodesk.AECC.Interop.Land.IAeccBandSuperElevationStyle)},
            {"HorizontalGeometryBandStyle", GetType(Autodesk.AECC.Interop.Land.IAeccBandHorizontalGeometryStyle)}}
        ''' <summary>The COM view of a managed style: the class of its own kind (label styles share one), else IAeccStyle.</summary>
        Friend Function MakeStyleView(style As StyleBase) As AcadObject
            Dim t As Type = Nothing
            If Not pComTypes.TryGetValue(style.GetType().Name, t) AndAlso Not pComTypes.TryGetValue(style.GetType().BaseType.Name, t) Then
                t = GetType(Autodesk.AECC.Interop.Land.IAeccStyle)
            End If
            Dim com = CType(Activator.CreateInstance(t), AcadObject)
            com.DbObject = style
            Return com
        End Function
    End Module

    ''' <summary>A COM collection of the drawing's objects of one kind, read from the database on each use.</summary>
    Public Class DbCollection(Of T As AcadObject)
        Implements IEnumerable
        Friend Db As Database
        Friend Filter As Func(Of T, Boolean) = Function(x) True
        Friend Overridable ReadOnly Property Items As List(Of T)
            Get
                Return Civil.ComObjects(Of T)(Db).Where(Filter).ToList()
            End Get
        End Property
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>By 0-based index, or by name (any case; an unknown name throws).</summary>
        Default Public Overridable ReadOnly Property Item(Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    Dim found As T = Items.FirstOrDefault(Function(x) String.Equals(CStr(CallByName(x, "Name", CallType.Get)), CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("No item named " & CStr(Index))
                    Return found
                End If
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A COM collection an owner object holds (an alignment's profiles, ...): erased items are left out.</summary>
    Public Class OwnedCollection(Of T As AcadObject)
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of T)
        Friend ReadOnly Property Live As List(Of T)
            Get
                Return Items.Where(Function(x) Not x.IsErased).ToList()
            End Get
        End Property
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Live.Count
            End Get
        End Property
        ''' <summary>By 0-based index, or by name (any case; an unknown name throws).</summary>
        Default Public Overridable ReadOnly Property Item(Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    Dim found As T = Live.FirstOrDefault(Function(x) String.Equals(CStr(CallByName(x, "Name", CallType.Get)), CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("No item named " & CStr(Index))
                    Return found
                End If
                Return Live(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Live.GetEnumerator()
        End Function
    End Class

    ''' <summary>A label or band style set: the entries it gives a new object, copied with the set.</summary>
    Public Class StyleSet
        Inherits Autodesk.AECC.Interop.Land.IAeccStyle
        Friend ReadOnly Entries As New List(Of StyleSetEntry)
        Friend Overrides Sub CopyInto(target As StyleBase)
            MyBase.CopyInto(target)
            Dim t = CType(target.AcadObject, StyleSet).Entries
            t.Clear()
            t.AddRange(Entries.Select(Function(e) e.Copy()))
        End Sub
    End Class

    ''' <summary>A profile or section view style: its axes' tick intervals and its graph settings, kept with the style.</summary>
    Public Class ViewStyle
        Inherits Autodesk.AECC.Interop.Land.IAeccStyle
        Private ReadOnly pLeft As Autodesk.AECC.Interop.Land.IAeccAxisStyle
        Private ReadOnly pBottom As Autodesk.AECC.Interop.Land.IAeccAxisStyle
        Private ReadOnly pGraph As New Autodesk.AECC.Interop.Land.IAeccGraphStyle
        Protected Sub New(leftMajor As Double, leftMinor As Double, bottomMajor As Double, bottomMinor As Double)
            pLeft = New Autodesk.AECC.Interop.Land.IAeccAxisStyle(leftMajor, leftMinor)
            pBottom = New Autodesk.AECC.Interop.Land.IAeccAxisStyle(bottomMajor, bottomMinor)
        End Sub
        Public Overridable ReadOnly Property BottomAxis As Autodesk.AECC.Interop.Land.IAeccAxisStyle
            Get
                Return pBottom
            End Get
        End Property
        Public Overridable ReadOnly Property GraphStyle As Autodesk.AECC.Interop.Land.IAeccGraphStyle
            Get
                Return pGraph
            End Get
        End Property
        Public Overridable ReadOnly Property LeftAxis As Autodesk.AECC.Interop.Land.IAeccAxisStyle
            Get
                Return pLeft
            End Get
        End Property
        Friend Overrides Sub CopyInto(target As StyleBase)
            MyBase.CopyInto(target)
            Dim t = CType(target.AcadObject, ViewStyle)
            pLeft.CopyInto(t.pLeft)
            pBottom.CopyInto(t.pBottom)
            t.pGraph.Direction = pGraph.Direction
            t.pGraph.VerticalExaggeration = pGraph.VerticalExaggeration
        End Sub
    End Class

    ''' <summary>The drawing's styles of one managed style class.</summary>
    Public Class StyleCollection(Of T As Autodesk.AECC.Interop.Land.IAeccStyle)
        Inherits DbCollection(Of T)
        Friend ManagedType As Type
        Friend Overrides ReadOnly Property Items As List(Of T)
            Get
                Return MyBase.Items.Where(Function(x) x.DbObject.GetType() Is ManagedType).ToList()
            End Get
        End Property
        Public Overridable Function Add(Name As String) As T
            Dim s = CType(Activator.CreateInstance(ManagedType), StyleBase)
            s.Name = Name
            Db.AddObject(s)
            Return CType(s.AcadObject, T)
        End Function
        Friend Shared Function [Of](Of C As {StyleCollection(Of T), New})(db As Database, managed As Type) As C
            Return New C With {.Db = db, .ManagedType = managed}
        End Function
    End Class

End Namespace

Namespace Autodesk.AECC.Interop.Land

    ''' <summary>Base of the COM styles: the managed style (DbObject) holds name and display components.</summary>
    Public Class IAeccStyle
        Inherits AcadObject
        Friend ReadOnly Property Managed As StyleBase
            Get
                Return CType(DbObject, StyleBase)
            End Get
        End Property
        Public Overridable Property Name As String
            Get
                Return Managed.Name
            End Get
            Set(value As String)
                Managed.Name = value
            End Set
        End Property
        Public Overridable Property Description As String
            Get
                Return Managed.Description
            End Get
            Set(value As String)
                Managed.Description = value
            End Set
        End Property
        ''' <summary>
        ''' Copies the style into the drawing of Destination (its IAeccDatabase). A style of the same class and name
        ''' there is overwritten (0), kept beside a copy named "Name.n" (1), or left as it is (2).
        ''' </summary>
        Public Overridable Sub ExportTo(Destination As Object, ConflictResolution As Integer)
            Dim db As Database = CType(Destination, IAeccDatabase).Doc.Database
            Dim existing = db.Objects.Values.OfType(Of StyleBase)().FirstOrDefault(
                Function(s) Not s.IsErased AndAlso s.GetType() Is Managed.GetType() AndAlso String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase))
            If existing IsNot Nothing Then
                Select Case ConflictResolution
                    Case AeccStyleExportConflictResolutionMethod.AeccOverwrite
                        If existing IsNot Managed Then CopyInto(existing)
                        Return
                    Case AeccStyleExportConflictResolutionMethod.AeccDont
                        Return
                End Select
            End If
            Dim copy = CType(Activator.CreateInstance(Managed.GetType()), StyleBase)
            copy.Name = Name
            If existing IsNot Nothing Then
                Dim n As Integer = 1
                Dim names = db.Objects.Values.OfType(Of StyleBase)().Where(Function(s) Not s.IsErased AndAlso s.GetType() Is Managed.GetType()).Select(Function(s) s.Name.ToUpperInvariant()).ToList()
                Do While names.Contains((Name & "." & n).ToUpperInvariant())
                    n += 1
                Loop
                copy.Name = Name & "." & n
            End If
            db.AddObject(copy)
            CopyInto(copy)
        End Sub
        ''' <summary>Gives the target style this style's description and display components (and, in derived views, their own data).</summary>
        Friend Overridable Sub CopyInto(target As StyleBase)
            target.Description = Description
            target.Components.Clear()
            For Each kv In Managed.Components
                Dim d = kv.Value
                target.Components(kv.Key) = New DisplayStyle With {.Layer = d.Layer, .Color = d.Color, .Linetype = d.Linetype, .Lineweight = d.Lineweight, .Visible = d.Visible}
            Next
        End Sub
    End Class

End Namespace
