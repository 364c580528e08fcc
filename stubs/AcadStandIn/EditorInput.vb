' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.EditorInput): not Autodesk's code. Every prompt prints
' its message and reads one line of StandIn.HostIO: an entity as its hex handle, several as handles separated by
' blanks, a point as x,y[,z], a number with a dot, a keyword or a string as typed; an empty line or the end of
' input cancels.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    Public Class PromptResult
        Public Property Status As PromptStatus
        Public Property StringResult As String = ""
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public Property Value As Double
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public Property Value As Point3d
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public Property ObjectId As ObjectId
        Public Property PickedPoint As Point3d
    End Class

    Public Class PromptSelectionResult
        Public Property Status As PromptStatus
        Public Property Value As SelectionSet
    End Class

    Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
        Public Property DisplayName As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
    End Class

    Public Class KeywordCollection
        Implements IEnumerable
        Private ReadOnly pItems As New List(Of Keyword)
        Public Sub Add(globalName As String)
            Add(globalName, globalName, globalName)
        End Sub
        Public Sub Add(globalName As String, localName As String)
            Add(globalName, localName, localName)
        End Sub
        Public Sub Add(globalName As String, localName As String, displayName As String)
            pItems.Add(New Keyword With {.GlobalName = globalName, .LocalName = localName, .DisplayName = displayName})
        End Sub
        Public Sub Clear()
            pItems.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Keyword
            Get
                Return pItems(index)
            End Get
        End Property
        ''' <summary>The enabled keyword whose global, local or display name is the text (case-insensitive).</summary>
        Friend Function Find(text As String) As Keyword
            Return pItems.FirstOrDefault(Function(k) k.Enabled AndAlso {k.GlobalName, k.LocalName, k.DisplayName}.Any(Function(n) String.Equals(n, text, StringComparison.OrdinalIgnoreCase)))
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Public Property Message As String
        Public Property AppendKeywordsToMessage As Boolean
        Public ReadOnly Property Keywords As New KeywordCollection()
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        ''' <summary>The message, with " [k1/k2]: " in place of a trailing colon when keywords are appended.</summary>
        Friend Function Text() As String
            Dim visible = Keywords.Cast(Of Keyword)().Where(Function(k) k.Visible).Select(Function(k) k.DisplayName).ToList()
            If Not AppendKeywordsToMessage OrElse visible.Count = 0 Then Return If(Message, "")
            Dim m As String = If(Message, "").TrimEnd()
            If m.EndsWith(":") Then m = m.Substring(0, m.Length - 1).TrimEnd()
            Return m & " [" & String.Join("/", visible) & "]: "
        End Function
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Private ReadOnly pAllowed As New List(Of KeyValuePair(Of Type, Boolean))
        Private pReject As String = "Object of the wrong type."
        Public Property AllowNone As Boolean
        ''' <summary>
        ''' This stub never reads this property, so entities on locked layers are always accepted;
        ''' AutoCAD rejects them unless it is True.
        ''' </summary>
        Public Property AllowObjectOnLockedLayer As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub SetRejectMessage(message As String)
            pReject = message
        End Sub
        ''' <summary>
        ''' Adds the class whatever the call order, unlike AutoCAD, which throws when
        ''' SetRejectMessage has not been called before AddAllowedClass.
        ''' </summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            pAllowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
        Public Sub RemoveAllowedClass(type As Type)
            pAllowed.RemoveAll(Function(a) a.Key Is type)
        End Sub
        Friend ReadOnly Property RejectMessage As String
            Get
                Return pReject
            End Get
        End Property
        Friend Function Allows(ent As Entity) As Boolean
            Return pAllowed.Count = 0 OrElse pAllowed.Any(Function(a) If(a.Value, ent.GetType() Is a.Key, a.Key.IsInstanceOfType(ent)))
        End Function
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions
        ''' <summary>
        ''' This stub never reads AllowNone, so a bare Enter never yields PromptStatus.None, which
        ''' AutoCAD returns for it when this is True.
        ''' </summary>
        Public Property AllowNone As Boolean
        Public Property UseBasePoint As Boolean
        Public Property BasePoint As Point3d
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Property AllowArbitraryInput As Boolean
        Public Property AllowNone As Boolean
        Public Sub New(messageAndKeywords As String)
            MyBase.New(messageAndKeywords)
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Inherits PromptOptions
        Public Property MessageForAdding As String
        Public Property MessageForRemoval As String
        Public Property SingleOnly As Boolean
        Public Property AllowDuplicates As Boolean
        Public Sub New()
            MyBase.New("")
        End Sub
    End Class

    ''' <summary>
    ''' Every value must match: Start the entity's DXF name, LayerName its layer, BlockName a block reference's block
    ''' name (each a comma-separated list of case-insensitive patterns with * and ?), Color its colour index.
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly pValues As TypedValue()
        Public Sub New(value As TypedValue())
            pValues = If(value, {})
        End Sub
        Public Function GetFilter() As TypedValue()
            Return pValues.ToArray()
        End Function
        Friend Function Matches(ent As Entity) As Boolean
            For Each tv As TypedValue In pValues
                Dim subject As String
                Select Case CType(tv.TypeCode, DxfCode)
                    Case DxfCode.Start
                        subject = ent.ObjectClass.DxfName
                    Case DxfCode.LayerName
                        subject = ent.Layer
                    Case DxfCode.BlockName
                        If TypeOf ent IsNot BlockReference Then Return False
                        subject = CType(ent, BlockReference).Name
                    Case DxfCode.Color
                        If CInt(tv.Value) <> ent.ColorIndex Then Return False
                        Continue For
                    Case Else
                        ' Only the four group codes above are handled here; AutoCAD also accepts
                        ' other group codes and -4 logical and relational operators, which this
                        ' stub rejects by throwing.
                        Throw New NotImplementedException("SelectionFilter group code " & tv.TypeCode)
                End Select
                If Not Like_(Convert.ToString(tv.Value, CultureInfo.InvariantCulture), subject) Then Return False
            Next
            Return True
        End Function
        Private Shared Function Like_(patterns As String, text As String) As Boolean
            ' Only * and ? act as wildcards here; AutoCAD's patterns also support #, @, ~ and
            ' bracketed character sets.
            Return patterns.Split(","c).Where(Function(p) p <> "").Any(
                Function(p) Regex.IsMatch(If(text, ""), "^" & Regex.Escape(p).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase))
        End Function
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Public Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly pItems As List(Of SelectedObject)
        Private Sub New(ids As IEnumerable(Of ObjectId))
            pItems = ids.Select(Function(id) New SelectedObject(id)).ToList()
        End Sub
        Public Shared Function FromObjectIds(ids As ObjectId()) As SelectionSet
            Return New SelectionSet(ids)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return pItems(index)
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return pItems.Select(Function(s) s.ObjectId).ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
    End Class

    Public Class Editor
        Private ReadOnly pDocument As Document
        Friend Sub New(doc As Document)
            pDocument = doc
        End Sub
        Public ReadOnly Property Document As Document
            Get
                Return pDocument
            End Get
        End Property
        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            StandIn.HostIO.Write(If(parameter.Length = 0, message, String.Format(message, parameter)))
        End Sub
        ''' <summary>Prints the message and reads the answer; Nothing when cancelled.</summary>
        Friend Function Ask(message As String) As String
            Return StandIn.HostIO.Prompt(message)
        End Function

        ''' <summary>The entity with that hex handle; prints a message and gives Nothing when there is none.</summary>
        Private Function Lookup(token As String) As Entity
            Dim h As Long
            Dim obj As DBObject = Nothing
            If Long.TryParse(token, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, h) AndAlso
               pDocument.Database.Objects.TryGetValue(h, obj) AndAlso Not obj.IsErased AndAlso TypeOf obj Is Entity Then Return CType(obj, Entity)
            WriteMessage(vbLf & "No entity with handle " & token & "." & vbLf)
            Return Nothing
        End Function
        Private Shared Function TryParsePoint(text As String, ByRef p As Point3d) As Boolean
            Dim f As String() = text.Split(","c)
            Dim v(2) As Double
            If f.Length < 2 OrElse f.Length > 3 Then Return False
            For i As Integer = 0 To f.Length - 1
                If Not Double.TryParse(f(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v)
            Return True
        End Function
        Private Shared Function Blanks(text As String) As String()
            Return text.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
        End Function
        ''' <summary>Fills Status (Cancel or Keyword) when the answer is no value; True when it is.</summary>
        Private Shared Function IsValue(answer As String, keywords As KeywordCollection, r As PromptResult) As Boolean
            If answer Is Nothing Then
                r.Status = PromptStatus.Cancel
                Return False
            End If
            Dim k As Keyword = keywords.Find(answer.Trim())
            If k Is Nothing Then Return True
            r.Status = PromptStatus.Keyword
            r.StringResult = k.GlobalName
            Return False
        End Function

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function
        ''' <summary>Answer: a hex handle, optionally followed by the picked point x,y[,z].</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Dim r As New PromptEntityResult()
            Dim answer As String = Ask(options.Text())
            If Not IsValue(answer, options.Keywords, r) Then Return r
            Dim parts As String() = Blanks(answer)
            Dim ent As Entity = Lookup(If(parts.FirstOrDefault(), ""))
            ' A missing handle and a rejected type both end the prompt with Error here, while
            ' AutoCAD prints its message and asks again.
            r.Status = PromptStatus.Error
            If ent Is Nothing Then Return r
            If Not options.Allows(ent) Then
                WriteMessage(vbLf & options.RejectMessage & vbLf)
                Return r
            End If
            Dim picked As Point3d
            ' Without a typed point, the picked point is the entity's first stretch point, or the
            ' origin when it has none; AutoCAD returns the actual pick location.
            If parts.Length < 2 OrElse Not TryParsePoint(parts(1), picked) Then
                Dim pts As New Point3dCollection()
                ent.GetStretchPoints(pts)
                picked = If(pts.Count > 0, pts(0), Point3d.Origin)
            End If
            r.Status = PromptStatus.OK
            r.ObjectId = ent.ObjectId
            r.PickedPoint = picked
            Return r
        End Function

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Dim r As New PromptPointResult()
            Dim answer As String = Ask(options.Text())
            If Not IsValue(answer, options.Keywords, r) Then Return r
            Dim p As Point3d
            If TryParsePoint(answer.Trim(), p) Then
                r.Status = PromptStatus.OK
                r.Value = p
            Else
                ' AutoCAD asks again after an invalid point; this stub returns Error instead.
                WriteMessage(vbLf & "Invalid point." & vbLf)
                r.Status = PromptStatus.Error
            End If
            Return r
        End Function

        ''' <summary>
        ''' Serves both GetDistance and GetDouble; unlike AutoCAD, a distance cannot be given by
        ''' picking two points, and bad input returns Error instead of asking again.
        ''' </summary>
        Private Function GetNumber(message As String) As PromptDoubleResult
            Dim r As New PromptDoubleResult()
            Dim answer As String = Ask(message)
            If answer Is Nothing Then
                r.Status = PromptStatus.Cancel
                Return r
            End If
            Dim v As Double
            If Double.TryParse(answer.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                r.Status = PromptStatus.OK
                r.Value = v
            Else
                WriteMessage(vbLf & "Requires a number." & vbLf)
                r.Status = PromptStatus.Error
            End If
            Return r
        End Function
        Public Function GetDistance(message As String) As PromptDoubleResult
            Return GetNumber(message)
        End Function
        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetNumber(message)
        End Function

        Public Function GetString(message As String) As PromptResult
            Dim answer As String = Ask(message)
            If answer Is Nothing Then Return New PromptResult With {.Status = PromptStatus.Cancel}
            ' The whole line, spaces included, is returned; AutoCAD's GetString ends the input at
            ' the first space unless spaces are allowed.
            Return New PromptResult With {.Status = PromptStatus.OK, .StringResult = answer}
        End Function

        ''' <summary>StringResult is the keyword's global name; other text only with AllowArbitraryInput.</summary>
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Dim r As New PromptResult()
            Dim answer As String = Ask(options.Text())
            If Not IsValue(answer, options.Keywords, r) Then
                If r.Status = PromptStatus.Keyword Then r.Status = PromptStatus.OK
                Return r
            End If
            If options.AllowArbitraryInput Then
                r.Status = PromptStatus.OK
                r.StringResult = answer
            Else
                WriteMessage(vbLf & "Invalid option keyword." & vbLf)
                r.Status = PromptStatus.Error
            End If
            Return r
        End Function

        Private Function Result(ids As List(Of ObjectId)) As PromptSelectionResult
            If ids.Count = 0 Then Return New PromptSelectionResult With {.Status = PromptStatus.Error}
            Return New PromptSelectionResult With {.Status = PromptStatus.OK, .Value = SelectionSet.FromObjectIds(ids.ToArray())}
        End Function
        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(Nothing, Nothing)
        End Function
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(Nothing, filter)
        End Function
        ''' <summary>Answer: hex handles separated by blanks; the entities not matching the filter are left out.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim message As String = If(options Is Nothing OrElse String.IsNullOrEmpty(options.MessageForAdding), "Select objects: ", options.MessageForAdding)
            Dim answer As String = Ask(message)
            If answer Is Nothing Then Return New PromptSelectionResult With {.Status = PromptStatus.Cancel}
            Dim ids As New List(Of ObjectId)
            For Each token As String In Blanks(answer)
                Dim ent As Entity = Lookup(token)
                If ent IsNot Nothing AndAlso (filter Is Nothing OrElse filter.Matches(ent)) AndAlso Not ids.Contains(ent.ObjectId) Then ids.Add(ent.ObjectId)
                If options IsNot Nothing AndAlso options.SingleOnly AndAlso ids.Count > 0 Then Exit For
            Next
            Return Result(ids)
        End Function
        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function
        ''' <summary>All model-space entities matching the filter, without a prompt.</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            ' Only model space is searched here, whereas AutoCAD's SelectAll also returns entities
            ' in paper-space layouts.
            Return Result(pDocument.Database.ModelSpace.Entities.Where(
                Function(e) Not e.IsErased AndAlso (filter Is Nothing OrElse filter.Matches(e))).Select(Function(e) e.ObjectId).ToList())
        End Function
    End Class

End Namespace
