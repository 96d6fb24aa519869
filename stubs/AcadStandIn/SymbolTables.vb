' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.DatabaseServices, part 3.
' Symbol tables (block, layer, linetype, text style, registered application) and their records.

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' A table of named records. Names match without case; Item of an unknown name throws
    ''' KeyNotFound; erased records are not found.
    ''' </summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable

        Private ReadOnly m_records As New List(Of SymbolTableRecord)

        Protected Sub New()
        End Sub

        Friend Function Find(ByVal name As String) As SymbolTableRecord
            For Each r As SymbolTableRecord In m_records
                If Not r.IsErased AndAlso SameName(r.Name, name) Then Return r
            Next
            Return Nothing
        End Function

        ''' <summary>The id of the record named key; throws KeyNotFound.</summary>
        Default Public ReadOnly Property Item(ByVal key As String) As ObjectId
            Get
                Dim r As SymbolTableRecord = Find(key)
                If r Is Nothing Then Throw Fail(Runtime.ErrorStatus.KeyNotFound, key)
                Return r.ObjectId
            End Get
        End Property

        Public Function Has(ByVal key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function

        Public Function Has(ByVal id As ObjectId) As Boolean
            Return Not id.IsNull AndAlso Not id.IsErased AndAlso m_records.Contains(TryCast(id.Target, SymbolTableRecord))
        End Function

        ''' <summary>
        ''' Appends a record and returns its id. Throws InvalidInput (empty name),
        ''' InvalidSymbolTableName (one of &lt;&gt;/\":;?*|=`), DuplicateRecordName, WrongObjectType,
        ''' AlreadyInDb.
        ''' </summary>
        Public Function Add(ByVal value As SymbolTableRecord) As ObjectId
            Return AddRecord(value, True)
        End Function

        Friend Function AddRecord(ByVal rec As SymbolTableRecord, ByVal validate As Boolean) As ObjectId
            If rec Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            If Database Is Nothing Then Throw Fail(Runtime.ErrorStatus.NotInDatabase)
            If rec.Database IsNot Nothing Then Throw Fail(Runtime.ErrorStatus.AlreadyInDb)
            If Not Accepts(rec) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType, rec.GetType().Name)
            If validate Then
                If String.IsNullOrEmpty(rec.Name) Then Throw Fail(Runtime.ErrorStatus.InvalidInput, "empty name")
                If rec.Name.IndexOfAny("<>/\"":;?*|=`".ToCharArray()) >= 0 Then
                    Throw Fail(Runtime.ErrorStatus.InvalidSymbolTableName, rec.Name)
                End If
            End If
            If Has(rec.Name) Then Throw Fail(Runtime.ErrorStatus.DuplicateRecordName, rec.Name)
            m_records.Add(rec)
            Database.AddObject(rec, Me)
            Return rec.ObjectId
        End Function

        Protected MustOverride Function Accepts(ByVal rec As SymbolTableRecord) As Boolean

        ''' <summary>Ids of the records (erased ones left out), in the order added.</summary>
        Public Function GetEnumerator() As SymbolTableEnumerator
            Return New SymbolTableEnumerator(m_records.Where(Function(r) Not r.IsErased).Select(Function(r) r.ObjectId).ToList())
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            For Each r As SymbolTableRecord In m_records
                If Not r.IsErased Then lines.Add("  " & r.Name)
            Next
        End Sub
    End Class

    ''' <summary>Walks a snapshot of a table's record ids.</summary>
    Public NotInheritable Class SymbolTableEnumerator
        Implements IEnumerator, IDisposable

        Private ReadOnly m_ids As List(Of ObjectId)
        Private m_pos As Integer = -1

        Friend Sub New(ByVal ids As List(Of ObjectId))
            m_ids = ids
        End Sub

        Public ReadOnly Property Current() As ObjectId
            Get
                If m_pos < 0 OrElse m_pos >= m_ids.Count Then Throw New InvalidOperationException()
                Return m_ids(m_pos)
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current() As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If m_pos < m_ids.Count Then m_pos += 1
            Return m_pos < m_ids.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_pos = -1
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A named record of a symbol table.</summary>
    Public MustInherit Class SymbolTableRecord
        Inherits DBObject

        Private m_name As String = ""

        Protected Sub New()
        End Sub

        ''' <summary>The name; renaming a resident record to a name in use throws DuplicateRecordName.</summary>
        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                Dim table As SymbolTable = TryCast(OwnerId.Target, SymbolTable)
                If table IsNot Nothing Then
                    Dim other As SymbolTableRecord = table.Find(value)
                    If other IsNot Nothing AndAlso other IsNot Me Then Throw Fail(Runtime.ErrorStatus.DuplicateRecordName, value)
                End If
                m_name = value
            End Set
        End Property

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            lines.Add("  Name: " & m_name)
        End Sub
    End Class

#Region "Tables"
    Public NotInheritable Class BlockTable
        Inherits SymbolTable
        Friend Sub New()
        End Sub
        Protected Overrides Function Accepts(ByVal rec As SymbolTableRecord) As Boolean
            Return TypeOf rec Is BlockTableRecord
        End Function
    End Class

    Public NotInheritable Class LayerTable
        Inherits SymbolTable
        Friend Sub New()
        End Sub
        Protected Overrides Function Accepts(ByVal rec As SymbolTableRecord) As Boolean
            Return TypeOf rec Is LayerTableRecord
        End Function
    End Class

    Public NotInheritable Class LinetypeTable
        Inherits SymbolTable
        Friend Sub New()
        End Sub
        Protected Overrides Function Accepts(ByVal rec As SymbolTableRecord) As Boolean
            Return TypeOf rec Is LinetypeTableRecord
        End Function
    End Class

    Public NotInheritable Class TextStyleTable
        Inherits SymbolTable
        Friend Sub New()
        End Sub
        Protected Overrides Function Accepts(ByVal rec As SymbolTableRecord) As Boolean
            Return TypeOf rec Is TextStyleTableRecord
        End Function
    End Class

    Public NotInheritable Class RegAppTable
        Inherits SymbolTable
        Friend Sub New()
        End Sub
        Protected Overrides Function Accepts(ByVal rec As SymbolTableRecord) As Boolean
            Return TypeOf rec Is RegAppTableRecord
        End Function
    End Class
#End Region

#Region "Records"
    ''' <summary>
    ''' A block definition. Entities appended before the record is resident become resident with
    ''' it. Enumeration yields the ids of the entities that are not erased.
    ''' </summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable

        Private m_entities As New List(Of Entity)

        Public Sub New()
        End Sub

        ''' <summary>The model space block's name, "*Model_Space".</summary>
        Public Shared ReadOnly Property ModelSpace() As String
            Get
                Return "*Model_Space"
            End Get
        End Property

        ''' <summary>Appends ent (not yet in a database) and returns its id (Null while the block is not resident).</summary>
        Public Function AppendEntity(ByVal entity As Entity) As ObjectId
            If entity Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            If entity.Database IsNot Nothing OrElse m_entities.Contains(entity) Then Throw Fail(Runtime.ErrorStatus.AlreadyInDb)
            m_entities.Add(entity)
            If Database IsNot Nothing Then
                Database.AddObject(entity, Me)
            Else
                entity.SetOwner(Me)
            End If
            Return entity.ObjectId
        End Function

        Friend Overrides Sub OnAddedToDatabase()
            For Each e As Entity In m_entities
                If e.Database Is Nothing Then Database.AddObject(e, Me)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_entities.Where(Function(e) Not e.IsErased AndAlso e.Database IsNot Nothing) _
                .Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function

        Friend Function LiveEntities() As List(Of Entity)
            Return m_entities.Where(Function(e) Not e.IsErased).ToList()
        End Function

        Protected Overrides Sub CopyAfterClone()
            m_entities = New List(Of Entity)
        End Sub
    End Class

    ''' <summary>A layer: colour (default 7), linetype (Continuous when none is set), lineweight (default).</summary>
    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Private m_color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Private m_locked As Boolean
        Private m_frozen As Boolean
        Private m_off As Boolean
        Private m_linetype As ObjectId
        Private m_lineWeight As LineWeight = LineWeight.ByLineWeightDefault

        Public Sub New()
        End Sub

        Public Property Color() As Colors.Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Colors.Color)
                If value Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
                m_color = value
            End Set
        End Property

        Public Property IsLocked() As Boolean
            Get
                Return m_locked
            End Get
            Set(ByVal value As Boolean)
                m_locked = value
            End Set
        End Property

        Public Property IsFrozen() As Boolean
            Get
                Return m_frozen
            End Get
            Set(ByVal value As Boolean)
                m_frozen = value
            End Set
        End Property

        Public Property IsOff() As Boolean
            Get
                Return m_off
            End Get
            Set(ByVal value As Boolean)
                m_off = value
            End Set
        End Property

        Public Property LinetypeObjectId() As ObjectId
            Get
                Return m_linetype
            End Get
            Set(ByVal value As ObjectId)
                If Not value.IsNull AndAlso Not (TypeOf value.Target Is LinetypeTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
                m_linetype = value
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

        Friend Overrides Sub OnAddedToDatabase()
            If m_linetype.IsNull Then m_linetype = Database.Linetypes("Continuous")
        End Sub
    End Class

    ''' <summary>A linetype with its description.</summary>
    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord

        ''' <summary>
        ''' This record keeps only a name and a description. AutoCAD's LinetypeTableRecord also
        ''' carries the dash pattern (NumDashes, PatternLength and the dash lengths), which this
        ''' stub does not have, so a linetype here has no pattern.
        ''' </summary>
        Private m_desc As String = ""

        Public Sub New()
        End Sub

        Public Property AsciiDescription() As String
            Get
                Return m_desc
            End Get
            Set(ByVal value As String)
                m_desc = value
            End Set
        End Property




    End Class

    ''' <summary>
    ''' A text style. TextSize 0 means no fixed height (PriorSize, default 2.5, is the last height
    ''' used); XScale 1; ObliquingAngle 0 (radians).
    ''' </summary>
    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord

        Private m_textSize As Double = 0.0
        Private m_priorSize As Double = 2.5
        Private m_xScale As Double = 1.0
        Private m_oblique As Double = 0.0
        Private m_fileName As String = "txt"

        Public Sub New()
        End Sub

        Public Property TextSize() As Double
            Get
                Return m_textSize
            End Get
            Set(ByVal value As Double)
                m_textSize = value
            End Set
        End Property

        Public Property PriorSize() As Double
            Get
                Return m_priorSize
            End Get
            Set(ByVal value As Double)
                m_priorSize = value
            End Set
        End Property

        Public Property XScale() As Double
            Get
                Return m_xScale
            End Get
            Set(ByVal value As Double)
                m_xScale = value
            End Set
        End Property

        Public Property ObliquingAngle() As Double
            Get
                Return m_oblique
            End Get
            Set(ByVal value As Double)
                m_oblique = value
            End Set
        End Property

        Public Property FileName() As String
            Get
                Return m_fileName
            End Get
            Set(ByVal value As String)
                m_fileName = value
            End Set
        End Property
    End Class

    ''' <summary>A registered application name (needed before xdata names it).</summary>
    Public Class RegAppTableRecord
        Inherits SymbolTableRecord

        Public Sub New()
        End Sub
    End Class
#End Region

End Namespace
