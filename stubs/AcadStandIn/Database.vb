' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.DatabaseServices, part 1.
' The drawing database and its transactions, object ids and their collections, typed values and
' result buffers, extents, the enums the plug-in uses, and HostApplicationServices (working
' database, FindFile on the Support folder).

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module StandInHelpers
        ''' <summary>A runtime exception "e&lt;Status&gt;[: detail]".</summary>
        Friend Function Fail(ByVal status As Runtime.ErrorStatus, Optional ByVal detail As String = Nothing) As Runtime.Exception
            Dim msg As String = "e" & status.ToString()
            If Not String.IsNullOrEmpty(detail) Then msg &= ": " & detail
            Return New Runtime.Exception(status, msg)
        End Function

        ''' <summary>Names compare without case, as the drawing does.</summary>
        Friend Function SameName(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function Num(ByVal d As Double) As String
            Return d.ToString("0.####", CultureInfo.InvariantCulture)
        End Function

        Friend Function Pt(ByVal p As Point3d) As String
            Return "(" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z) & ")"
        End Function
    End Module

#Region "Enums"
    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    ''' <summary>Line weights in hundredths of a millimetre, as the drawing format stores them.</summary>
    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    <Flags>
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
    End Enum

    ''' <summary>Horizontal text justification (the drawing format's values).</summary>
    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    ''' <summary>Vertical text justification (the drawing format's values).</summary>
    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    ''' <summary>Group codes (the drawing format's numbers).</summary>
    Public Enum DxfCode
        Text = 1
        Real = 40
        Int16 = 70
        Int32 = 90
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    ''' <summary>What kind of file FindFile looks for; PatternFile adds ".pat" to a bare name.</summary>
    Public Enum FindFileHint
        [Default] = 0
        FontFile = 1
        CompiledShapeFile = 2
        TrueTypeFontFile = 3
        EmbeddedImageFile = 4
        XRefDrawing = 5
        PatternFile = 6
    End Enum
#End Region

#Region "ObjectId and collections"
    ''' <summary>
    ''' Identifies a database-resident object; holds a reference to it. Null is the default value.
    ''' </summary>
    Public Structure ObjectId
        Private ReadOnly m_obj As DBObject

        Friend Sub New(ByVal obj As DBObject)
            m_obj = obj
        End Sub

        Public Shared ReadOnly Property Null() As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        Public ReadOnly Property IsNull() As Boolean
            Get
                Return m_obj Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsErased() As Boolean
            Get
                Return m_obj IsNot Nothing AndAlso m_obj.IsErased
            End Get
        End Property

        Public ReadOnly Property IsValid() As Boolean
            Get
                Return m_obj IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Database() As Database
            Get
                If m_obj Is Nothing Then Return Nothing
                Return m_obj.Database
            End Get
        End Property

        ''' <summary>Stand-in getter: the object's handle (0 for Null).</summary>
        Public ReadOnly Property Handle() As Long
            Get
                If m_obj Is Nothing Then Return 0
                Return m_obj.Handle
            End Get
        End Property

        Friend ReadOnly Property Target() As DBObject
            Get
                Return m_obj
            End Get
        End Property

        ''' <summary>The object. Throws for Null (NullObjectId) and for an erased object (WasErased).</summary>
        Public Function GetObject(ByVal mode As OpenMode) As DBObject
            ' The mode is ignored and no transaction is needed here: the object itself is returned
            ' and stays writable. The host opens it through the top transaction, and it rejects
            ' changes to an object opened only for read.
            If m_obj Is Nothing Then Throw Fail(Runtime.ErrorStatus.NullObjectId)
            If m_obj.IsErased Then Throw Fail(Runtime.ErrorStatus.WasErased)
            Return m_obj
        End Function

        Public Shared Operator =(ByVal a As ObjectId, ByVal b As ObjectId) As Boolean
            Return Object.ReferenceEquals(a.m_obj, b.m_obj)
        End Operator

        Public Shared Operator <>(ByVal a As ObjectId, ByVal b As ObjectId) As Boolean
            Return Not Object.ReferenceEquals(a.m_obj, b.m_obj)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso Me = CType(obj, ObjectId)
        End Function

        Public Overrides Function GetHashCode() As Integer
            If m_obj Is Nothing Then Return 0
            Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(m_obj)
        End Function

        ''' <summary>"(handle)" in hex, "(0)" for Null.</summary>
        Public Overrides Function ToString() As String
            ' The handle in hex is specific to this stub; the host prints an internal number here
            ' instead.
            Return "(" & Handle.ToString("X") & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits Runtime.ListBase(Of ObjectId)

        Public Sub Clear()
            m_list.Clear()
        End Sub

        Public Function Contains(ByVal value As ObjectId) As Boolean
            Return m_list.Contains(value)
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits Runtime.ListBase(Of DBObject)
    End Class
#End Region

#Region "TypedValue and ResultBuffer"
    ''' <summary>A group code with its value.</summary>
    Public Structure TypedValue
        Private ReadOnly m_code As Short
        Private ReadOnly m_value As Object

        Public Sub New(ByVal typeCode As Integer, ByVal value As Object)
            m_code = CShort(typeCode)
            m_value = value
        End Sub

        Public Sub New(ByVal typeCode As Integer)
            Me.New(typeCode, Nothing)
        End Sub

        Public ReadOnly Property TypeCode() As Short
            Get
                Return m_code
            End Get
        End Property

        Public ReadOnly Property Value() As Object
            Get
                Return m_value
            End Get
        End Property

        ''' <summary>"(code,value)".</summary>
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1})", m_code, m_value)
        End Function

        ''' <summary>
        ''' The value as the drawing stores it for its group code: String (1-9, 1000-1005), Double
        ''' (40-59, 140-149, 1040-1042), Short (60-79, 170-179, 1060-1070), Integer (90-99, 1071);
        ''' other codes unchanged. Throws InvalidInput when the value does not convert.
        ''' </summary>
        Friend Function Stored() As TypedValue
            Dim c As Integer = m_code
            Try
                If m_value Is Nothing Then Return Me
                If (c >= 1 AndAlso c <= 9) OrElse (c >= 1000 AndAlso c <= 1005) Then
                    Return New TypedValue(c, Convert.ToString(m_value, CultureInfo.InvariantCulture))
                ElseIf (c >= 40 AndAlso c <= 59) OrElse (c >= 140 AndAlso c <= 149) OrElse (c >= 1040 AndAlso c <= 1042) Then
                    Return New TypedValue(c, Convert.ToDouble(m_value, CultureInfo.InvariantCulture))
                ElseIf (c >= 60 AndAlso c <= 79) OrElse (c >= 170 AndAlso c <= 179) OrElse (c >= 1060 AndAlso c <= 1070) Then
                    Return New TypedValue(c, Convert.ToInt16(m_value, CultureInfo.InvariantCulture))
                ElseIf (c >= 90 AndAlso c <= 99) OrElse c = 1071 Then
                    Return New TypedValue(c, Convert.ToInt32(m_value, CultureInfo.InvariantCulture))
                End If
            Catch ex As System.Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Throw Fail(Runtime.ErrorStatus.InvalidInput, "group " & c & " cannot hold " & Convert.ToString(m_value, CultureInfo.InvariantCulture))
            End Try
            Return Me
        End Function
    End Structure

    ''' <summary>
    ''' A list of typed values. Dispose empties it. Objects that take a buffer (XData, Xrecord.Data)
    ''' keep their own copy and hand out new buffers, so the caller may dispose what it passed or got.
    ''' </summary>
    Public Class ResultBuffer
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable

        Private ReadOnly m_list As New List(Of TypedValue)

        Public Sub New()
        End Sub

        Public Sub New(ByVal ParamArray values() As TypedValue)
            If values IsNot Nothing Then m_list.AddRange(values)
        End Sub

        Friend Sub New(ByVal values As IEnumerable(Of TypedValue))
            m_list.AddRange(values)
        End Sub

        Public Sub Add(ByVal value As TypedValue)
            m_list.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return m_list.ToArray()
        End Function

        Friend ReadOnly Property Values() As List(Of TypedValue)
            Get
                Return m_list
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function

        Protected Overrides Function ReleaseOnDispose() As Boolean
            m_list.Clear()
            Return True
        End Function

        Public Overrides Function ToString() As String
            Return "(" & String.Join("", m_list.Select(Function(v) v.ToString())) & ")"
        End Function
    End Class
#End Region

    ''' <summary>An axis-aligned box.</summary>
    Public Structure Extents3d
        Private ReadOnly m_min, m_max As Point3d

        Public Sub New(ByVal min As Point3d, ByVal max As Point3d)
            m_min = min
            m_max = max
        End Sub

        Public ReadOnly Property MinPoint() As Point3d
            Get
                Return m_min
            End Get
        End Property

        Public ReadOnly Property MaxPoint() As Point3d
            Get
                Return m_max
            End Get
        End Property

        Friend Shared Function Around(ByVal pts As IEnumerable(Of Point3d)) As Extents3d
            Dim first As Boolean = True
            Dim x0, y0, z0, x1, y1, z1 As Double
            For Each p As Point3d In pts
                If first Then
                    x0 = p.X : y0 = p.Y : z0 = p.Z : x1 = p.X : y1 = p.Y : z1 = p.Z
                    first = False
                Else
                    x0 = Math.Min(x0, p.X) : y0 = Math.Min(y0, p.Y) : z0 = Math.Min(z0, p.Z)
                    x1 = Math.Max(x1, p.X) : y1 = Math.Max(y1, p.Y) : z1 = Math.Max(z1, p.Z)
                End If
            Next
            If first Then Throw Fail(Runtime.ErrorStatus.InvalidExtents)
            Return New Extents3d(New Point3d(x0, y0, z0), New Point3d(x1, y1, z1))
        End Function

        Friend Function Corners() As Point3d()
            Return New Point3d() {m_min, m_max}
        End Function

        Public Overrides Function ToString() As String
            Return "(" & m_min.ToString() & "," & m_max.ToString() & ")"
        End Function
    End Structure

#Region "Transactions"
    ''' <summary>Starts transactions on one database; they nest (a stack).</summary>
    Public NotInheritable Class TransactionManager
        Private ReadOnly m_db As Database
        Private ReadOnly m_stack As New List(Of Transaction)

        Friend Sub New(ByVal db As Database)
            m_db = db
        End Sub

        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            m_stack.Add(t)
            Return t
        End Function

        Public ReadOnly Property TopTransaction() As Transaction
            Get
                If m_stack.Count = 0 Then Return Nothing
                Return m_stack(m_stack.Count - 1)
            End Get
        End Property


        Friend ReadOnly Property Database() As Database
            Get
                Return m_db
            End Get
        End Property

        Friend Sub EndTransaction(ByVal t As Transaction)
            m_stack.Remove(t)
        End Sub
    End Class

    ''' <summary>
    ''' Opens objects and ends with Commit or Dispose. Objects are in the database as soon as they
    ''' are appended (AppendEntity, SymbolTable.Add, DBDictionary.SetAt); Dispose without Commit
    ''' ends the transaction without undoing changes (the stand-in keeps no undo record).
    ''' </summary>
    Public NotInheritable Class Transaction
        Inherits Runtime.DisposableWrapper

        Private ReadOnly m_tm As TransactionManager
        Private m_ended As Boolean
        Private ReadOnly m_newObjects As New List(Of DBObject)

        Friend Sub New(ByVal tm As TransactionManager)
            m_tm = tm
        End Sub

        ''' <summary>The object for id. Throws for Null (NullObjectId) or an erased object (WasErased).</summary>
        Public Function GetObject(ByVal id As ObjectId, ByVal mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function

        ''' <summary>As GetObject(id, mode); openErased True also returns an erased object.</summary>
        Public Function GetObject(ByVal id As ObjectId, ByVal mode As OpenMode, ByVal openErased As Boolean) As DBObject
            ' The mode is ignored, so every object comes back writable. In the host, changing an
            ' object opened ForRead throws eNotOpenForWrite.
            If m_ended Then Throw Fail(Runtime.ErrorStatus.NotApplicable, "transaction has ended")
            If id.IsNull Then Throw Fail(Runtime.ErrorStatus.NullObjectId)
            Dim obj As DBObject = id.Target
            If obj.IsErased AndAlso Not openErased Then Throw Fail(Runtime.ErrorStatus.WasErased)
            Return obj
        End Function

        ''' <summary>Registers an object just appended to the database (it must be in one).</summary>
        Public Sub AddNewlyCreatedDBObject(ByVal obj As DBObject, ByVal add As Boolean)
            If m_ended Then Throw Fail(Runtime.ErrorStatus.NotApplicable, "transaction has ended")
            If obj Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            If obj.Database Is Nothing Then Throw Fail(Runtime.ErrorStatus.NotInDatabase)
            ' Nothing reads this list again, and add = False changes nothing else. In the host
            ' this registration is what closes new objects when the transaction ends and removes
            ' them on abort.
            If add Then m_newObjects.Add(obj)
        End Sub

        Public Sub Commit()
            If m_ended Then Throw Fail(Runtime.ErrorStatus.NotApplicable, "transaction has ended")
            m_ended = True
            m_tm.EndTransaction(Me)
        End Sub

        Public Sub Abort()
            ' Only the transaction is ended; every object appended or changed in it stays as it
            ' is. The host rolls all of these changes back on Abort.
            If m_ended Then Return
            m_ended = True
            m_tm.EndTransaction(Me)
        End Sub


        Protected Overrides Function ReleaseOnDispose() As Boolean
            Abort()
            Return True
        End Function
    End Class
#End Region

#Region "Database"
    ''' <summary>
    ''' A drawing database: block table (model space "*Model_Space"), layer table ("0"), linetype
    ''' table (ByBlock, ByLayer, Continuous), text style table (Standard), registered applications
    ''' (ACAD) and the named objects dictionary. Handles count up from 1.
    ''' </summary>
    Public NotInheritable Class Database
        Inherits Runtime.DisposableWrapper

        Private ReadOnly m_objects As New List(Of DBObject)
        Private m_nextHandle As Long = 1
        Private ReadOnly m_tm As TransactionManager
        Private ReadOnly m_blockTable As BlockTable
        Private ReadOnly m_layerTable As LayerTable
        Private ReadOnly m_linetypeTable As LinetypeTable
        Private ReadOnly m_textStyleTable As TextStyleTable
        Private ReadOnly m_regAppTable As RegAppTable
        Private ReadOnly m_nod As DBDictionary
        Private m_clayer As ObjectId
        Private m_celtype As ObjectId

        Public Sub New()
            m_tm = New TransactionManager(Me)
            m_blockTable = New BlockTable() : AddObject(m_blockTable, Nothing)
            m_layerTable = New LayerTable() : AddObject(m_layerTable, Nothing)
            m_linetypeTable = New LinetypeTable() : AddObject(m_linetypeTable, Nothing)
            m_textStyleTable = New TextStyleTable() : AddObject(m_textStyleTable, Nothing)
            m_regAppTable = New RegAppTable() : AddObject(m_regAppTable, Nothing)
            ' The named objects dictionary starts empty here. In a default drawing in the host it
            ' already holds standard entries such as ACAD_GROUP and ACAD_LAYOUT.
            m_nod = New DBDictionary() : AddObject(m_nod, Nothing)

            For Each ltName As String In New String() {"ByBlock", "ByLayer", "Continuous"}
                Dim lt As New LinetypeTableRecord()
                lt.Name = ltName
                If ltName = "Continuous" Then lt.AsciiDescription = "Solid line"
                m_linetypeTable.AddRecord(lt, False)
            Next
            Dim layer0 As New LayerTableRecord()
            layer0.Name = "0"
            layer0.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
            m_clayer = m_layerTable.AddRecord(layer0, False)
            ' Only model space is created. A default drawing in the host also has the *Paper_Space
            ' block and its layout.
            Dim ms As New BlockTableRecord()
            ms.Name = BlockTableRecord.ModelSpace
            m_blockTable.AddRecord(ms, False)
            Dim std As New TextStyleTableRecord()
            std.Name = "Standard"
            m_textStyleTable.AddRecord(std, False)
            Dim acad As New RegAppTableRecord()
            acad.Name = "ACAD"
            m_regAppTable.AddRecord(acad, False)
            m_celtype = m_linetypeTable("ByLayer")
        End Sub

        Public ReadOnly Property TransactionManager() As TransactionManager
            Get
                Return m_tm
            End Get
        End Property

        Public ReadOnly Property BlockTableId() As ObjectId
            Get
                Return m_blockTable.ObjectId
            End Get
        End Property

        Public ReadOnly Property LayerTableId() As ObjectId
            Get
                Return m_layerTable.ObjectId
            End Get
        End Property

        Public ReadOnly Property LinetypeTableId() As ObjectId
            Get
                Return m_linetypeTable.ObjectId
            End Get
        End Property

        Public ReadOnly Property TextStyleTableId() As ObjectId
            Get
                Return m_textStyleTable.ObjectId
            End Get
        End Property

        Public ReadOnly Property RegAppTableId() As ObjectId
            Get
                Return m_regAppTable.ObjectId
            End Get
        End Property

        Public ReadOnly Property NamedObjectsDictionaryId() As ObjectId
            Get
                Return m_nod.ObjectId
            End Get
        End Property

        ''' <summary>The current layer (initially "0").</summary>
        Public Property Clayer() As ObjectId
            Get
                Return m_clayer
            End Get
            Set(ByVal value As ObjectId)
                If Not (TypeOf value.Target Is LayerTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
                m_clayer = value
            End Set
        End Property

        ''' <summary>The current linetype (initially ByLayer).</summary>
        Public Property Celtype() As ObjectId
            Get
                Return m_celtype
            End Get
            Set(ByVal value As ObjectId)
                If Not (TypeOf value.Target Is LinetypeTableRecord) Then Throw Fail(Runtime.ErrorStatus.WrongObjectType)
                m_celtype = value
            End Set
        End Property

        ''' <summary>
        ''' Loads linetype name ("*" for all missing ones) from a .lin file found with FindFile.
        ''' Throws UndefinedLineType for a name not in the file, DuplicateRecordName when it is
        ''' already loaded, FileNotFound when the file is not found.
        ''' </summary>
        Public Sub LoadLineTypeFile(ByVal ltName As String, ByVal fileName As String)
            Dim path As String = HostApplicationServices.Current.FindFile(fileName, Me, FindFileHint.Default)
            Dim defs As List(Of LinetypeDefinition) = LinetypeDefinition.ReadFile(path)
            If ltName = "*" Then
                For Each d As LinetypeDefinition In defs
                    If Not m_linetypeTable.Has(d.Name) Then m_linetypeTable.AddRecord(d.ToRecord(), False)
                Next
                Return
            End If
            Dim def As LinetypeDefinition = defs.FirstOrDefault(Function(d) SameName(d.Name, ltName))
            If def Is Nothing Then Throw Fail(Runtime.ErrorStatus.UndefinedLineType, ltName)
            If m_linetypeTable.Has(ltName) Then Throw Fail(Runtime.ErrorStatus.DuplicateRecordName, ltName)
            ' The record gets only the name and description from the file. The dash pattern is not
            ' loaded, whereas the host's LoadLineTypeFile also loads the dashes and pattern
            ' length.
            m_linetypeTable.AddRecord(def.ToRecord(), False)
        End Sub

        ''' <summary>Makes obj resident: handle, owner, then its own additions (children, defaults).</summary>
        Friend Sub AddObject(ByVal obj As DBObject, ByVal owner As DBObject)
            If obj.Database IsNot Nothing Then Throw Fail(Runtime.ErrorStatus.AlreadyInDb)
            obj.AttachToDatabase(Me, m_nextHandle, owner)
            m_nextHandle += 1
            m_objects.Add(obj)
            obj.OnAddedToDatabase()
        End Sub

        Friend ReadOnly Property TextStyles() As TextStyleTable
            Get
                Return m_textStyleTable
            End Get
        End Property

        Friend ReadOnly Property RegApps() As RegAppTable
            Get
                Return m_regAppTable
            End Get
        End Property

        Friend ReadOnly Property Linetypes() As LinetypeTable
            Get
                Return m_linetypeTable
            End Get
        End Property

    End Class

    ''' <summary>One "*NAME,description" entry of a .lin file (its dash line is not needed).</summary>
    Friend Class LinetypeDefinition
        Friend Name As String
        Friend Description As String = ""

        Friend Function ToRecord() As LinetypeTableRecord
            Dim r As New LinetypeTableRecord()
            r.Name = Name
            r.AsciiDescription = Description
            Return r
        End Function

        Friend Shared Function ReadFile(ByVal path As String) As List(Of LinetypeDefinition)
            Dim result As New List(Of LinetypeDefinition)
            Dim cur As LinetypeDefinition = Nothing
            For Each raw As String In File.ReadAllLines(path)
                Dim line As String = raw.Trim()
                If line.Length = 0 OrElse line.StartsWith(";") Then Continue For
                If line.StartsWith("*") Then
                    Dim parts() As String = line.Substring(1).Split(New Char() {","c}, 2)
                    cur = New LinetypeDefinition()
                    cur.Name = parts(0).Trim()
                    If parts.Length > 1 Then cur.Description = parts(1).Trim()
                    result.Add(cur)
                End If
            Next
            Return result
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Host services: the working database (the active document's) and FindFile.
    ''' FindFile looks in the Support folder next to AcadStandIn.dll (also next to its original
    ''' location when the assembly runs from a shadow copy), then the application base folder and
    ''' its Support folder, then the current folder.
    ''' </summary>
    Public Class HostApplicationServices
        Private Shared ReadOnly s_current As New HostApplicationServices()

        Protected Sub New()
        End Sub

        Public Shared ReadOnly Property Current() As HostApplicationServices
            Get
                Return s_current
            End Get
        End Property

        ''' <summary>The active document's database; Nothing without a document.</summary>
        Public Shared ReadOnly Property WorkingDatabase() As Database
            Get
                ' This is read-only here and is always the active document's database. In the
                ' host, WorkingDatabase can also be set to another database.
                Dim doc As ApplicationServices.Document = ApplicationServices.Application.DocumentManager.MdiActiveDocument
                If doc Is Nothing Then Return Nothing
                Return doc.Database
            End Get
        End Property

        ''' <summary>
        ''' Full path of fileName (an absolute path is returned when the file exists). A bare name
        ''' with hint PatternFile gets ".pat". Names match without case. Throws FileNotFound.
        ''' </summary>
        Public Function FindFile(ByVal fileName As String, ByVal db As Database, ByVal hint As FindFileHint) As String
            If String.IsNullOrEmpty(fileName) Then Throw Fail(Runtime.ErrorStatus.FileNotFound)
            Dim name As String = fileName
            If hint = FindFileHint.PatternFile AndAlso Path.GetExtension(name) = "" Then name &= ".pat"
            If Path.IsPathRooted(name) Then
                If File.Exists(name) Then Return name
                Throw Fail(Runtime.ErrorStatus.FileNotFound, fileName)
            End If
            ' Both db and the host's configured support file search path are ignored here; only
            ' the fixed list of folders is searched.
            For Each dir As String In SearchFolders()
                Dim found As String = FindInFolder(dir, name)
                If found IsNot Nothing Then Return found
            Next
            Throw Fail(Runtime.ErrorStatus.FileNotFound, fileName)
        End Function

        ''' <summary>Stand-in getter: the folders FindFile searches, in order.</summary>
        Private Shared Function SearchFolders() As List(Of String)
            Dim dirs As New List(Of String)
            Dim asm As Reflection.Assembly = GetType(HostApplicationServices).Assembly
            Dim bases As New List(Of String)
            Try
                Dim cb As New Uri(asm.CodeBase)
                If cb.IsFile Then bases.Add(Path.GetDirectoryName(cb.LocalPath))
            Catch ex As System.Exception
            End Try
            If Not String.IsNullOrEmpty(asm.Location) Then bases.Add(Path.GetDirectoryName(asm.Location))
            bases.Add(AppDomain.CurrentDomain.BaseDirectory)
            For Each b As String In bases
                If String.IsNullOrEmpty(b) Then Continue For
                Dim s As String = Path.Combine(b, "Support")
                If Not dirs.Contains(s) Then dirs.Add(s)
            Next
            For Each b As String In bases
                If Not String.IsNullOrEmpty(b) AndAlso Not dirs.Contains(b) Then dirs.Add(b)
            Next
            dirs.Add(Directory.GetCurrentDirectory())
            Return dirs
        End Function

        Private Shared Function FindInFolder(ByVal dir As String, ByVal name As String) As String
            Try
                If Not Directory.Exists(dir) Then Return Nothing
                Dim direct As String = Path.Combine(dir, name)
                If File.Exists(direct) Then Return direct
                For Each f As String In Directory.GetFiles(dir)
                    If SameName(Path.GetFileName(f), name) Then Return f
                Next
            Catch ex As System.Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>Pattern names ("*NAME,..." lines) in the acad.pat FindFile finds; Nothing when absent.</summary>
        Friend Shared Function PatternNames() As List(Of String)
            Dim path As String
            Try
                path = s_current.FindFile("acad.pat", Nothing, FindFileHint.PatternFile)
            Catch ex As Runtime.Exception
                Return Nothing
            End Try
            Dim names As New List(Of String)
            For Each raw As String In File.ReadAllLines(path)
                If raw.StartsWith("*") Then names.Add(raw.Substring(1).Split(","c)(0).Trim())
            Next
            Return names
        End Function
    End Class

End Namespace
