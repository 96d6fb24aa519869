' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.DatabaseServices, part 4.
' Entities: the common properties, points, lines, circles, 2D/3D polylines, hatches, text,
' attribute definitions/references and block references.

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' A drawable object. New entities are ByLayer in colour and lineweight with scale 1; an entity
    ''' appended without a layer or linetype gets the database's current ones (Clayer, Celtype).
    ''' </summary>
    Public MustInherit Class Entity
        Inherits DBObject

        Private m_color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
        Private m_layer As ObjectId
        Private m_linetype As ObjectId
        Private m_ltScale As Double = 1.0
        Private m_lineWeight As LineWeight = LineWeight.ByLayer

        Protected Sub New()
        End Sub

#Region "Common properties"
        Public Property Color() As Colors.Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Colors.Color)
                If value Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
                m_color = value
            End Set
        End Property

        Public Property ColorIndex() As Integer
            Get
                Return m_color.ColorIndex
            End Get
            Set(ByVal value As Integer)
                m_color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(value))
            End Set
        End Property

        ''' <summary>The layer id. Null is allowed (replaced by Clayer on append); a non-layer id throws WrongObjectType.</summary>
        Public Property LayerId() As ObjectId
            Get
                Return m_layer
            End Get
            Set(ByVal value As ObjectId)
                If Not value.IsNull AndAlso Not (TypeOf value.Target Is LayerTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
                m_layer = value
            End Set
        End Property

        ''' <summary>Stand-in getter: the layer's name ("" when none).</summary>
        Public ReadOnly Property Layer() As String
            Get
                Dim r As SymbolTableRecord = TryCast(m_layer.Target, SymbolTableRecord)
                If r Is Nothing Then Return ""
                Return r.Name
            End Get
        End Property

        ''' <summary>The linetype id. Null is allowed (replaced by Celtype on append).</summary>
        Public Property LinetypeId() As ObjectId
            Get
                Return m_linetype
            End Get
            Set(ByVal value As ObjectId)
                If Not value.IsNull AndAlso Not (TypeOf value.Target Is LinetypeTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
                m_linetype = value
            End Set
        End Property

        ''' <summary>Stand-in getter: the linetype's name ("" when none).</summary>
        Public ReadOnly Property Linetype() As String
            Get
                Dim r As SymbolTableRecord = TryCast(m_linetype.Target, SymbolTableRecord)
                If r Is Nothing Then Return ""
                Return r.Name
            End Get
        End Property

        Public Property LinetypeScale() As Double
            Get
                Return m_ltScale
            End Get
            Set(ByVal value As Double)
                If value <= 0 Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "linetype scale must be positive")
                m_ltScale = value
            End Set
        End Property

        Public Property LineWeight() As LineWeight
            Get
                Return m_lineWeight
            End Get
            Set(ByVal value As LineWeight)
                m_lineWeight = value
            End Set
        End Property

        ''' <summary>Current layer and linetype of the entity's (or else the working) database, ByLayer colour and lineweight, scale 1.</summary>
        Public Sub SetDatabaseDefaults()
            Dim db As Database = If(Database, HostApplicationServices.WorkingDatabase)
            ' This stub always resets colour to ByLayer, lineweight to ByLayer and linetype scale
            ' to 1, whereas AutoCAD takes them from the database's current colour, lineweight and
            ' linetype scale settings.
            m_color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
            m_lineWeight = LineWeight.ByLayer
            m_ltScale = 1.0
            If db IsNot Nothing Then
                m_layer = db.Clayer
                m_linetype = db.Celtype
            End If
        End Sub

        ''' <summary>Copies colour, layer, linetype, linetype scale and lineweight from ent.</summary>
        Public Sub SetPropertiesFrom(ByVal entity As Entity)
            If entity Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            m_color = entity.m_color
            m_layer = entity.m_layer
            m_linetype = entity.m_linetype
            m_ltScale = entity.m_ltScale
            m_lineWeight = entity.m_lineWeight
        End Sub

        Friend Overrides Sub OnAddedToDatabase()
            If m_layer.IsNull Then m_layer = Database.Clayer
            If m_linetype.IsNull Then m_linetype = Database.Celtype
        End Sub
#End Region

        ''' <summary>The axis-aligned box around the entity.</summary>
        Public Overridable ReadOnly Property GeometricExtents() As Extents3d
            Get
                Throw Fail(Runtime.ErrorStatus.InvalidExtents)
            End Get
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add(String.Format("  Layer: ""{0}""  Color: {1}  Linetype: ""{2}""  LtScale: {3}  LineWeight: {4}",
                                    Layer, m_color, Linetype, Num(m_ltScale), m_lineWeight))
        End Sub
    End Class

    Public Class DBPoint
        Inherits Entity

        Private m_pos As Point3d

        Public Sub New()
        End Sub

        Public Sub New(ByVal position As Point3d)
            m_pos = position
        End Sub

        Public Property Position() As Point3d
            Get
                Return m_pos
            End Get
            Set(ByVal value As Point3d)
                m_pos = value
            End Set
        End Property

        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Return New Extents3d(m_pos, m_pos)
            End Get
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add("  at point " & Pt(m_pos))
        End Sub
    End Class

    Public Class Line
        Inherits Entity

        Private m_start, m_end As Point3d

        Public Sub New()
        End Sub

        Public Sub New(ByVal pointer1 As Point3d, ByVal pointer2 As Point3d)
            m_start = pointer1
            m_end = pointer2
        End Sub

        Public Property StartPoint() As Point3d
            Get
                Return m_start
            End Get
            Set(ByVal value As Point3d)
                m_start = value
            End Set
        End Property

        Public Property EndPoint() As Point3d
            Get
                Return m_end
            End Get
            Set(ByVal value As Point3d)
                m_end = value
            End Set
        End Property

        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Return Extents3d.Around({m_start, m_end})
            End Get
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add("  from point " & Pt(m_start) & " to point " & Pt(m_end))
        End Sub
    End Class

    Public Class Circle
        Inherits Entity

        Private m_center As Point3d
        Private m_normal As Vector3d = Vector3d.ZAxis
        Private m_radius As Double

        Public Sub New()
        End Sub

        ''' <summary>Throws InvalidInput for a radius that is not positive.</summary>
        Public Sub New(ByVal center As Point3d, ByVal normal As Vector3d, ByVal radius As Double)
            If radius <= 0 Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "radius must be positive")
            m_center = center
            m_normal = normal
            m_radius = radius
        End Sub

        Public Property Center() As Point3d
            Get
                Return m_center
            End Get
            Set(ByVal value As Point3d)
                m_center = value
            End Set
        End Property

        Public Property Normal() As Vector3d
            Get
                Return m_normal
            End Get
            Set(ByVal value As Vector3d)
                m_normal = value
            End Set
        End Property

        Public Property Radius() As Double
            Get
                Return m_radius
            End Get
            Set(ByVal value As Double)
                If value <= 0 Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "radius must be positive")
                m_radius = value
            End Set
        End Property

        ''' <summary>Exact for a circle in a plane parallel to XY; a cube around the sphere otherwise.</summary>
        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Dim r As Double = m_radius
                Dim rz As Double = If(m_normal.X = 0 AndAlso m_normal.Y = 0, 0.0, r)
                Return New Extents3d(New Point3d(m_center.X - r, m_center.Y - r, m_center.Z - rz),
                                     New Point3d(m_center.X + r, m_center.Y + r, m_center.Z + rz))
            End Get
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add("  center point " & Pt(m_center) & " radius " & Num(m_radius))
        End Sub
    End Class

    ''' <summary>
    ''' A 2D polyline. Its vertices lie at the elevation: Vertices gives (X, Y, Elevation) of each
    ''' point passed in. Bulges, when given, need one value per vertex.
    ''' </summary>
    Public Class Polyline2d
        Inherits Entity

        Private m_type As Poly2dType
        Private m_points As New List(Of Point3d)
        Private m_elevation As Double
        Private m_closed As Boolean
        Private m_startWidth, m_endWidth As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal type As Poly2dType, ByVal vertices As Point3dCollection, ByVal elevation As Double,
                       ByVal closed As Boolean, ByVal startWidth As Double, ByVal endWidth As Double,
                       ByVal bulges As DoubleCollection)
            If vertices Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            ' This stub checks how many bulges there are but then discards them, so no vertex has
            ' a bulge; AutoCAD's constructor applies each bulge to its vertex.
            If bulges IsNot Nothing AndAlso bulges.Count > 0 AndAlso bulges.Count <> vertices.Count Then
                Throw Fail(Runtime.ErrorStatus.InvalidInput, "one bulge per vertex")
            End If
            m_type = type
            For Each p As Point3d In vertices
                m_points.Add(p)
            Next
            m_elevation = elevation
            m_closed = closed
            m_startWidth = startWidth
            m_endWidth = endWidth
        End Sub

        Public ReadOnly Property PolyType() As Poly2dType
            Get
                Return m_type
            End Get
        End Property

        Public Property Elevation() As Double
            Get
                Return m_elevation
            End Get
            Set(ByVal value As Double)
                m_elevation = value
            End Set
        End Property

        Public Property Closed() As Boolean
            Get
                Return m_closed
            End Get
            Set(ByVal value As Boolean)
                m_closed = value
            End Set
        End Property

        ''' <summary>
        ''' In AutoCAD, DefaultStartWidth and DefaultEndWidth can also be set; here they can only be
        ''' read.
        ''' </summary>
        Public ReadOnly Property DefaultStartWidth() As Double
            Get
                Return m_startWidth
            End Get
        End Property

        Public ReadOnly Property DefaultEndWidth() As Double
            Get
                Return m_endWidth
            End Get
        End Property

        ''' <summary>Stand-in getter: a copy of the vertices at the elevation.</summary>
        Public ReadOnly Property Vertices() As Point3dCollection
            Get
                Dim c As New Point3dCollection()
                For Each p As Point3d In m_points
                    c.Add(New Point3d(p.X, p.Y, m_elevation))
                Next
                Return c
            End Get
        End Property


        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Return Extents3d.Around(m_points.Select(Function(p) New Point3d(p.X, p.Y, m_elevation)))
            End Get
        End Property

        Protected Overrides Sub CopyAfterClone()
            m_points = New List(Of Point3d)(m_points)
        End Sub

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add(String.Format("  {0}  {1} vertices  elevation {2}", If(m_closed, "Closed", "Open"), m_points.Count, Num(m_elevation)))
            For Each p As Point3d In m_points
                lines.Add("  VERTEX " & Pt(New Point3d(p.X, p.Y, m_elevation)))
            Next
        End Sub
    End Class

    ''' <summary>A 3D polyline; Vertices gives a copy of its points.</summary>
    Public Class Polyline3d
        Inherits Entity

        Private m_type As Poly3dType
        Private m_points As New List(Of Point3d)
        Private m_closed As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal type As Poly3dType, ByVal vertices As Point3dCollection, ByVal closed As Boolean)
            If vertices Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            m_type = type
            For Each p As Point3d In vertices
                m_points.Add(p)
            Next
            m_closed = closed
        End Sub

        Public ReadOnly Property PolyType() As Poly3dType
            Get
                Return m_type
            End Get
        End Property

        Public Property Closed() As Boolean
            Get
                Return m_closed
            End Get
            Set(ByVal value As Boolean)
                m_closed = value
            End Set
        End Property

        ''' <summary>Stand-in getter: a copy of the vertices.</summary>
        Public ReadOnly Property Vertices() As Point3dCollection
            Get
                Dim c As New Point3dCollection()
                For Each p As Point3d In m_points
                    c.Add(p)
                Next
                Return c
            End Get
        End Property

        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Return Extents3d.Around(m_points)
            End Get
        End Property

        Protected Overrides Sub CopyAfterClone()
            m_points = New List(Of Point3d)(m_points)
        End Sub

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add(String.Format("  {0}  {1} vertices", If(m_closed, "Closed", "Open"), m_points.Count))
            For Each p As Point3d In m_points
                lines.Add("  VERTEX " & Pt(p))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A hatch. Loops are given by boundary entities (which must be resident); SetHatchPattern with
    ''' PreDefined accepts SOLID or a name found in the support acad.pat (InvalidInput otherwise).
    ''' EvaluateHatch computes nothing (no renderer).
    ''' </summary>
    Public Class Hatch
        Inherits Entity

        Private m_patternType As HatchPatternType = HatchPatternType.PreDefined
        Private m_patternName As String = ""
        Private m_scale As Double = 1.0
        Private m_angle As Double = 0.0
        Private m_associative As Boolean
        Private m_elevation As Double
        Private m_normal As Vector3d = Vector3d.ZAxis
        Private m_loopTypes As New List(Of HatchLoopTypes)
        Private m_loopIds As New List(Of List(Of ObjectId))
        Private m_loopPoints As New List(Of Point3d)

        Public Sub New()
        End Sub

        Public ReadOnly Property PatternType() As HatchPatternType
            Get
                Return m_patternType
            End Get
        End Property

        Public ReadOnly Property PatternName() As String
            Get
                Return m_patternName
            End Get
        End Property

        Public Sub SetHatchPattern(ByVal patType As HatchPatternType, ByVal patName As String)
            Dim name As String = If(patName, "").Trim()
            If patType = HatchPatternType.PreDefined Then
                If name = "" Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "no pattern name")
                If SameName(name, "SOLID") Then
                    name = "SOLID"
                Else
                    Dim known As List(Of String) = HostApplicationServices.PatternNames()
                    If known IsNot Nothing Then
                        Dim found As String = known.FirstOrDefault(Function(n) SameName(n, name))
                        If found Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "unknown pattern " & name)
                        name = found
                    End If
                End If
            ElseIf patType = HatchPatternType.UserDefined Then
                name = "_USER"
            End If
            m_patternType = patType
            m_patternName = name
        End Sub

        Public Property PatternScale() As Double
            Get
                Return m_scale
            End Get
            Set(ByVal value As Double)
                If value <= 0 Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "pattern scale must be positive")
                m_scale = value
            End Set
        End Property

        Public Property PatternAngle() As Double
            Get
                Return m_angle
            End Get
            Set(ByVal value As Double)
                m_angle = value
            End Set
        End Property

        Public Property Associative() As Boolean
            Get
                Return m_associative
            End Get
            Set(ByVal value As Boolean)
                m_associative = value
            End Set
        End Property

        Public Property Elevation() As Double
            Get
                Return m_elevation
            End Get
            Set(ByVal value As Double)
                m_elevation = value
            End Set
        End Property

        Public Property Normal() As Vector3d
            Get
                Return m_normal
            End Get
            Set(ByVal value As Vector3d)
                m_normal = value
            End Set
        End Property

        ''' <summary>Adds a loop from resident, non-erased entities; throws InvalidInput otherwise.</summary>
        Public Sub AppendLoop(ByVal loopType As HatchLoopTypes, ByVal dbObjIds As ObjectIdCollection)
            If dbObjIds Is Nothing OrElse dbObjIds.Count = 0 Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "empty loop")
            Dim ids As New List(Of ObjectId)
            For Each id As ObjectId In dbObjIds
                If id.IsNull OrElse id.IsErased OrElse Not (TypeOf id.Target Is Entity) Then
                    Throw Fail(Runtime.ErrorStatus.InvalidInput, "loop boundary must be a drawing entity")
                End If
                ids.Add(id)
            Next
            For Each id As ObjectId In ids
                m_loopPoints.AddRange(CType(id.Target, Entity).GeometricExtents.Corners())
            Next
            m_loopTypes.Add(loopType)
            m_loopIds.Add(ids)
        End Sub

        Public ReadOnly Property NumberOfLoops() As Integer
            Get
                Return m_loopTypes.Count
            End Get
        End Property

        Public Function LoopTypesAt(ByVal loopIndex As Integer) As HatchLoopTypes
            Return m_loopTypes(loopIndex)
        End Function

        ''' <summary>Stand-in getter: the boundary ids of one loop.</summary>
        Public Function LoopObjectIds(ByVal loopIndex As Integer) As ObjectIdCollection
            Dim c As New ObjectIdCollection()
            For Each id As ObjectId In m_loopIds(loopIndex)
                c.Add(id)
            Next
            Return c
        End Function

        ''' <summary>No-op: the stand-in draws nothing.</summary>
        Public Sub EvaluateHatch(ByVal underEstimateNumLines As Boolean)
        End Sub

        ''' <summary>The box around the loops, as their boundaries were when appended.</summary>
        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Return Extents3d.Around(m_loopPoints)
            End Get
        End Property

        Protected Overrides Sub CopyAfterClone()
            m_loopTypes = New List(Of HatchLoopTypes)(m_loopTypes)
            m_loopIds = m_loopIds.Select(Function(l) New List(Of ObjectId)(l)).ToList()
            m_loopPoints = New List(Of Point3d)(m_loopPoints)
        End Sub

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add(String.Format("  Pattern: {0} ({1})  scale {2}  angle {3}  {4} loops  associative {5}",
                                    m_patternName, m_patternType, Num(m_scale), Num(m_angle), m_loopTypes.Count, m_associative))
        End Sub
    End Class

    ''' <summary>
    ''' Single-line text. Height defaults to 2.5; a text appended with no style gets "Standard".
    ''' GeometricExtents is estimated: each character is 0.6 × height wide (1.0 for wide East Asian
    ''' characters), the box is height tall, placed at Position for left/baseline text and about
    ''' AlignmentPoint otherwise, then turned by Rotation.
    ''' </summary>
    Public Class DBText
        Inherits Entity

        Private m_pos As Point3d
        Private m_align As Point3d
        Private m_height As Double = 2.5
        Private m_rotation As Double
        Private m_text As String = ""
        Private m_style As ObjectId
        Private m_hmode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Private m_vmode As TextVerticalMode = TextVerticalMode.TextBase

        Public Sub New()
        End Sub

        Public Property Position() As Point3d
            Get
                Return m_pos
            End Get
            Set(ByVal value As Point3d)
                m_pos = value
            End Set
        End Property

        Public Property AlignmentPoint() As Point3d
            Get
                Return m_align
            End Get
            Set(ByVal value As Point3d)
                m_align = value
            End Set
        End Property

        Public Property Height() As Double
            Get
                Return m_height
            End Get
            Set(ByVal value As Double)
                If value <= 0 Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "text height must be positive")
                m_height = value
            End Set
        End Property

        Public Property Rotation() As Double
            Get
                Return m_rotation
            End Get
            Set(ByVal value As Double)
                m_rotation = value
            End Set
        End Property

        Public Property TextString() As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = If(value, "")
            End Set
        End Property

        ''' <summary>The text style id (Null allowed: "Standard" on append).</summary>
        Public Property TextStyle() As ObjectId
            Get
                Return m_style
            End Get
            Set(ByVal value As ObjectId)
                If Not value.IsNull AndAlso Not (TypeOf value.Target Is TextStyleTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
                m_style = value
            End Set
        End Property

        ''' <summary>Stand-in getter: the style's name ("" when none).</summary>
        Public ReadOnly Property TextStyleName() As String
            Get
                Dim r As SymbolTableRecord = TryCast(m_style.Target, SymbolTableRecord)
                If r Is Nothing Then Return ""
                Return r.Name
            End Get
        End Property

        Public Property HorizontalMode() As TextHorizontalMode
            Get
                Return m_hmode
            End Get
            Set(ByVal value As TextHorizontalMode)
                m_hmode = value
            End Set
        End Property

        Public Property VerticalMode() As TextVerticalMode
            Get
                Return m_vmode
            End Get
            Set(ByVal value As TextVerticalMode)
                m_vmode = value
            End Set
        End Property

        Friend Overrides Sub OnAddedToDatabase()
            MyBase.OnAddedToDatabase()
            If m_style.IsNull AndAlso Database.TextStyles.Has("Standard") Then m_style = Database.TextStyles("Standard")
        End Sub

        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Dim w As Double = 0
                For Each ch As Char In m_text
                    w += If(AscW(ch) >= &H1100, 1.0, 0.6) * m_height
                Next
                Dim h As Double = m_height
                Dim anchor As Point3d = m_pos
                Dim x0 As Double = 0, y0 As Double = 0
                Dim leftBase As Boolean = (m_hmode = TextHorizontalMode.TextLeft AndAlso m_vmode = TextVerticalMode.TextBase)
                If Not leftBase Then
                    anchor = m_align
                    Select Case m_hmode
                        Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : x0 = -w / 2
                        Case TextHorizontalMode.TextRight : x0 = -w
                        Case TextHorizontalMode.TextAlign, TextHorizontalMode.TextFit
                            anchor = m_pos
                            w = Math.Max(w, (m_align - m_pos).Length)
                    End Select
                    Select Case m_vmode
                        Case TextVerticalMode.TextVerticalMid : y0 = -h / 2
                        Case TextVerticalMode.TextTop : y0 = -h
                    End Select
                    If m_hmode = TextHorizontalMode.TextMid AndAlso m_vmode = TextVerticalMode.TextBase Then y0 = -h / 2
                End If
                Dim c As Double = Math.Cos(m_rotation), s As Double = Math.Sin(m_rotation)
                Dim pts As New List(Of Point3d)
                For Each dx As Double In New Double() {x0, x0 + w}
                    For Each dy As Double In New Double() {y0, y0 + h}
                        pts.Add(New Point3d(anchor.X + dx * c - dy * s, anchor.Y + dx * s + dy * c, anchor.Z))
                    Next
                Next
                Return Extents3d.Around(pts)
            End Get
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add(String.Format("  Style: ""{0}""  Text: ""{1}""  height {2}  rotation {3}  at {4}  {5}/{6}",
                                    TextStyleName, m_text, Num(m_height), Num(m_rotation), Pt(m_pos), m_hmode, m_vmode))
        End Sub
    End Class

    ''' <summary>An attribute definition in a block: tag, prompt and default text.</summary>
    Public Class AttributeDefinition
        Inherits DBText

        Private m_tag As String = ""
        Private m_prompt As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal position As Point3d, ByVal text As String, ByVal tag As String, ByVal prompt As String, ByVal style As ObjectId)
            Me.Position = position
            Me.TextString = text
            Me.Tag = tag
            Me.Prompt = prompt
            Me.TextStyle = style
        End Sub

        Public Property Tag() As String
            Get
                Return m_tag
            End Get
            Set(ByVal value As String)
                m_tag = If(value, "")
            End Set
        End Property

        Public Property Prompt() As String
            Get
                Return m_prompt
            End Get
            Set(ByVal value As String)
                m_prompt = If(value, "")
            End Set
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add("  Tag: " & m_tag & "  Prompt: " & m_prompt)
        End Sub
    End Class

    ''' <summary>An attribute of a block reference: tag and text.</summary>
    Public Class AttributeReference
        Inherits DBText

        Private m_tag As String = ""

        Public Sub New()
        End Sub

        Public Property Tag() As String
            Get
                Return m_tag
            End Get
            Set(ByVal value As String)
                m_tag = If(value, "")
            End Set
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add("  Tag: " & m_tag)
        End Sub
    End Class

    ''' <summary>The attributes of a block reference, as ids.</summary>
    Public NotInheritable Class AttributeCollection
        Implements IEnumerable

        Private ReadOnly m_owner As BlockReference
        Private ReadOnly m_list As New List(Of AttributeReference)

        Friend Sub New(ByVal owner As BlockReference)
            m_owner = owner
        End Sub

        ''' <summary>Adds the attribute to the (resident) reference; throws NotInDatabase / AlreadyInDb.</summary>
        Public Function AppendAttribute(ByVal attributeToAdd As AttributeReference) As ObjectId
            If attributeToAdd Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            If m_owner.Database Is Nothing Then Throw Fail(Runtime.ErrorStatus.NotInDatabase, "append the block reference first")
            m_owner.Database.AddObject(attributeToAdd, m_owner)
            m_list.Add(attributeToAdd)
            Return attributeToAdd.ObjectId
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return Live().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ObjectId
            Get
                Return Live()(index).ObjectId
            End Get
        End Property

        Friend Function Live() As List(Of AttributeReference)
            Return m_list.Where(Function(a) Not a.IsErased).ToList()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Live().Select(Function(a) a.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>An insert of a block at Position (no scale or rotation), with its attributes.</summary>
    Public Class BlockReference
        Inherits Entity

        Private m_pos As Point3d
        Private m_block As ObjectId
        Private m_attributes As AttributeCollection

        ''' <summary>Throws WrongObjectType when blockTableRecord is not a block.</summary>
        Public Sub New(ByVal position As Point3d, ByVal blockTableRecord As ObjectId)
            If Not (TypeOf blockTableRecord.Target Is BlockTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
            m_pos = position
            m_block = blockTableRecord
            m_attributes = New AttributeCollection(Me)
        End Sub

        Public Property Position() As Point3d
            Get
                Return m_pos
            End Get
            Set(ByVal value As Point3d)
                m_pos = value
            End Set
        End Property

        Public ReadOnly Property BlockTableRecord() As ObjectId
            Get
                Return m_block
            End Get
        End Property

        ''' <summary>The block's name.</summary>
        Public ReadOnly Property Name() As String
            Get
                Return CType(m_block.Target, BlockTableRecord).Name
            End Get
        End Property

        Public ReadOnly Property AttributeCollection() As AttributeCollection
            Get
                Return m_attributes
            End Get
        End Property

        ''' <summary>The block's entities (attribute definitions left out) moved to Position, with the attributes.</summary>
        Public Overrides ReadOnly Property GeometricExtents() As Extents3d
            Get
                Dim pts As New List(Of Point3d)
                ' This stub moves the block's entities by Position measured from the world origin
                ' and ignores the block's own base point; AutoCAD places block contents relative
                ' to the BlockTableRecord's Origin.
                Dim offset As Vector3d = m_pos - Point3d.Origin
                For Each e As Entity In CType(m_block.Target, BlockTableRecord).LiveEntities()
                    If TypeOf e Is AttributeDefinition Then Continue For
                    For Each p As Point3d In e.GeometricExtents.Corners()
                        pts.Add(p + offset)
                    Next
                Next
                For Each a As AttributeReference In m_attributes.Live()
                    pts.AddRange(a.GeometricExtents.Corners())
                Next
                Return Extents3d.Around(pts)
            End Get
        End Property

        Protected Overrides Sub OnErased()
            For Each a As AttributeReference In m_attributes.Live()
                a.Erase()
            Next
        End Sub

        Protected Overrides Sub CopyAfterClone()
            m_attributes = New AttributeCollection(Me)
        End Sub

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add(String.Format("  Block: {0}  at {1}  {2} attributes", Name, Pt(m_pos), m_attributes.Count))
        End Sub
    End Class

End Namespace
