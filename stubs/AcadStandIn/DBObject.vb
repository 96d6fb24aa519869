' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.DatabaseServices, part 2.
' DBObject (handle, owner, erase, xdata, extension dictionary, List), DBDictionary and Xrecord.

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Base of every database object. It is resident once appended (its Database is set); Dispose
    ''' of a resident object only closes it, Dispose of a non-resident one releases it.
    ''' XData holds one group per registered application, each starting with its 1001 name; setting
    ''' a buffer replaces the groups of the applications it names and keeps a copy.
    ''' </summary>
    Public MustInherit Class DBObject
        Inherits Runtime.RXObject

        Private m_db As Database
        Private m_handle As Long
        Private m_owner As DBObject
        Private m_erased As Boolean
        Private m_xdata As New List(Of List(Of TypedValue))
        Private m_extDict As DBDictionary

        Protected Sub New()
        End Sub

#Region "Identity"
        ''' <summary>Null until the object is appended to a database.</summary>
        Public ReadOnly Property ObjectId() As ObjectId
            Get
                If m_db Is Nothing Then Return ObjectId.Null
                Return New ObjectId(Me)
            End Get
        End Property

        Public ReadOnly Property Database() As Database
            Get
                Return m_db
            End Get
        End Property

        ''' <summary>The owning table, block, dictionary or entity; Null for the root objects.</summary>
        Public ReadOnly Property OwnerId() As ObjectId
            Get
                If m_owner Is Nothing Then Return ObjectId.Null
                Return m_owner.ObjectId
            End Get
        End Property

        ''' <summary>Stand-in getter: the handle the database gave the object (0 when not resident).</summary>
        Public ReadOnly Property Handle() As Long
            Get
                Return m_handle
            End Get
        End Property

        Public ReadOnly Property IsErased() As Boolean
            Get
                Return m_erased
            End Get
        End Property

        Friend Sub AttachToDatabase(ByVal db As Database, ByVal handle As Long, ByVal owner As DBObject)
            m_db = db
            m_handle = handle
            m_owner = owner
        End Sub

        Friend Sub SetOwner(ByVal owner As DBObject)
            m_owner = owner
        End Sub

        ''' <summary>Called once the object is resident: set defaults, append owned objects.</summary>
        Friend Overridable Sub OnAddedToDatabase()
        End Sub
#End Region

        ''' <summary>Nothing to do in the stand-in: objects are always writable.</summary>
        Public Sub UpgradeOpen()
        End Sub

        ''' <summary>Marks the object erased (with its extension dictionary). Throws NotInDatabase / WasErased.</summary>
        Public Sub [Erase]()
            If m_db Is Nothing Then Throw Fail(Runtime.ErrorStatus.NotInDatabase)
            If m_erased Then Throw Fail(Runtime.ErrorStatus.WasErased)
            m_erased = True
            If m_extDict IsNot Nothing AndAlso Not m_extDict.IsErased Then m_extDict.Erase()
            OnErased()
        End Sub

        Protected Overridable Sub OnErased()
        End Sub

#Region "XData"
        ''' <summary>
        ''' All xdata groups, or Nothing when there are none. Set: the buffer must start with a 1001
        ''' application name; each named application must be registered in the database
        ''' (RegAppIdNotFound otherwise) and its 1002 "{" "}" must balance (BadDxfSequence). A group
        ''' with only the name removes that application's xdata. Values are stored converted to the
        ''' type of their group code (e.g. 1071 as Integer, 1040 as Double).
        ''' </summary>
        Public Property XData() As ResultBuffer
            Get
                If m_xdata.Count = 0 Then Return Nothing
                Return New ResultBuffer(m_xdata.SelectMany(Function(g) g))
            End Get
            Set(ByVal value As ResultBuffer)
                If value Is Nothing Then Return
                Dim groups As List(Of List(Of TypedValue)) = SplitXData(value.Values)
                Dim db As Database = If(m_db, HostApplicationServices.WorkingDatabase)
                For Each g As List(Of TypedValue) In groups
                    Dim app As String = CStr(g(0).Value)
                    If db IsNot Nothing AndAlso Not db.RegApps.Has(app) Then
                        Throw Fail(Runtime.ErrorStatus.RegAppIdNotFound, app)
                    End If
                Next
                For Each g As List(Of TypedValue) In groups
                    Dim app As String = CStr(g(0).Value)
                    m_xdata.RemoveAll(Function(old) SameName(CStr(old(0).Value), app))
                    If g.Count > 1 Then m_xdata.Add(g)
                Next
            End Set
        End Property

        ''' <summary>A new buffer with the application's group (name first), or Nothing.</summary>
        Public Function GetXDataForApplication(ByVal applicationName As String) As ResultBuffer
            For Each g As List(Of TypedValue) In m_xdata
                If SameName(CStr(g(0).Value), applicationName) Then Return New ResultBuffer(g)
            Next
            Return Nothing
        End Function

        Private Shared Function SplitXData(ByVal values As List(Of TypedValue)) As List(Of List(Of TypedValue))
            Dim groups As New List(Of List(Of TypedValue))
            Dim cur As List(Of TypedValue) = Nothing
            For Each tv As TypedValue In values
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    If TypeOf tv.Value IsNot String OrElse CStr(tv.Value) = "" Then
                        Throw Fail(Runtime.ErrorStatus.BadDxfSequence, "1001 needs an application name")
                    End If
                    cur = New List(Of TypedValue)
                    groups.Add(cur)
                ElseIf cur Is Nothing Then
                    Throw Fail(Runtime.ErrorStatus.BadDxfSequence, "xdata must start with 1001")
                ElseIf tv.TypeCode < 1000 OrElse tv.TypeCode > 1071 Then
                    Throw Fail(Runtime.ErrorStatus.BadDxfSequence, "group code " & tv.TypeCode & " is not xdata")
                End If
                cur.Add(tv.Stored())
            Next
            For Each g As List(Of TypedValue) In groups
                Dim depth As Integer = 0
                For Each tv As TypedValue In g
                    If tv.TypeCode = DxfCode.ExtendedDataControlString Then
                        Select Case CStr(tv.Value)
                            Case "{" : depth += 1
                            Case "}" : depth -= 1
                            Case Else : Throw Fail(Runtime.ErrorStatus.BadDxfSequence, "1002 must be { or }")
                        End Select
                        If depth < 0 Then Throw Fail(Runtime.ErrorStatus.BadDxfSequence, "unbalanced braces")
                    End If
                Next
                If depth <> 0 Then Throw Fail(Runtime.ErrorStatus.BadDxfSequence, "unbalanced braces")
            Next
            Return groups
        End Function
#End Region

#Region "Extension dictionary"
        ''' <summary>The extension dictionary, Null when there is none.</summary>
        Public ReadOnly Property ExtensionDictionary() As ObjectId
            Get
                If m_extDict Is Nothing OrElse m_extDict.IsErased Then Return ObjectId.Null
                Return m_extDict.ObjectId
            End Get
        End Property

        ''' <summary>Creates the extension dictionary if there is none. The object must be resident.</summary>
        Public Sub CreateExtensionDictionary()
            If m_db Is Nothing Then Throw Fail(Runtime.ErrorStatus.NotInDatabase)
            If m_extDict IsNot Nothing AndAlso Not m_extDict.IsErased Then Return
            m_extDict = New DBDictionary()
            m_db.AddObject(m_extDict, Me)
        End Sub
#End Region

        ''' <summary>Writes a short description (type, handle, layer, geometry) to the console.</summary>
        Public Sub List()
            Dim lines As New List(Of String)
            AppendListLines(lines)
            For Each l As String In lines
                Console.Out.Write(vbLf & l)
            Next
            Console.Out.Flush()
        End Sub

        Friend Overridable Sub AppendListLines(ByVal lines As List(Of String))
            lines.Add(String.Format("{0}  Handle = {1:X}", Me.GetType().Name, m_handle))
        End Sub

        ''' <summary>A copy outside any database (no handle, owner or extension dictionary; xdata copied).</summary>
        Public Overrides Function Clone() As Object
            Dim c As DBObject = CType(MyBase.Clone(), DBObject)
            c.m_db = Nothing
            c.m_handle = 0
            c.m_owner = Nothing
            c.m_erased = False
            c.m_extDict = Nothing
            c.m_xdata = m_xdata.Select(Function(g) New List(Of TypedValue)(g)).ToList()
            c.CopyAfterClone()
            Return c
        End Function

        ''' <summary>Gives a fresh clone its own copies of list fields.</summary>
        Protected Overridable Sub CopyAfterClone()
        End Sub

        Protected Overrides Function ReleaseOnDispose() As Boolean
            Return m_db Is Nothing
        End Function
    End Class

    ''' <summary>A key and object id of a dictionary.</summary>
    Public Structure DBDictionaryEntry
        Private ReadOnly m_key As String
        Private ReadOnly m_value As ObjectId

        Public Sub New(ByVal key As String, ByVal value As ObjectId)
            m_key = key
            m_value = value
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return m_key
            End Get
        End Property

        Public ReadOnly Property Value() As ObjectId
            Get
                Return m_value
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Named objects. Keys match without case; enumeration yields DBDictionaryEntry in insertion
    ''' order and skips erased objects. The dictionary must be resident for SetAt.
    ''' </summary>
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable

        Private m_entries As New List(Of KeyValuePair(Of String, DBObject))

        Public Sub New()
        End Sub

        Private Function IndexOf(ByVal key As String) As Integer
            For i As Integer = 0 To m_entries.Count - 1
                If SameName(m_entries(i).Key, key) AndAlso Not m_entries(i).Value.IsErased Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Stores obj under key and makes it resident; an existing object under key is erased.
        ''' Throws InvalidInput (empty key), NotInDatabase (dictionary not resident), AlreadyInDb.
        ''' </summary>
        Public Function SetAt(ByVal searchKey As String, ByVal newValue As DBObject) As ObjectId
            If String.IsNullOrEmpty(searchKey) OrElse newValue Is Nothing Then Throw Fail(Runtime.ErrorStatus.InvalidInput)
            If Database Is Nothing Then Throw Fail(Runtime.ErrorStatus.NotInDatabase)
            If newValue.Database IsNot Nothing Then Throw Fail(Runtime.ErrorStatus.AlreadyInDb)
            Dim i As Integer = IndexOf(searchKey)
            If i >= 0 Then
                m_entries(i).Value.Erase()
                m_entries.RemoveAt(i)
            End If
            Database.AddObject(newValue, Me)
            m_entries.Add(New KeyValuePair(Of String, DBObject)(searchKey, newValue))
            Return newValue.ObjectId
        End Function

        ''' <summary>The id stored under key; throws KeyNotFound.</summary>
        Public Function GetAt(ByVal entryName As String) As ObjectId
            Dim i As Integer = IndexOf(entryName)
            If i < 0 Then Throw Fail(Runtime.ErrorStatus.KeyNotFound, entryName)
            Return m_entries(i).Value.ObjectId
        End Function

        Public Function Contains(ByVal entryName As String) As Boolean
            Return IndexOf(entryName) >= 0
        End Function

        ''' <summary>Takes the entry out (the object is not erased) and returns its id; throws KeyNotFound.</summary>
        Public Function Remove(ByVal key As String) As ObjectId
            Dim i As Integer = IndexOf(key)
            If i < 0 Then Throw Fail(Runtime.ErrorStatus.KeyNotFound, key)
            Dim obj As DBObject = m_entries(i).Value
            m_entries.RemoveAt(i)
            obj.SetOwner(Nothing)
            Return obj.ObjectId
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_entries.Where(Function(e) Not e.Value.IsErased).Count()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_entries.Where(Function(e) Not e.Value.IsErased) _
                .Select(Function(e) New DBDictionaryEntry(e.Key, e.Value.ObjectId)).ToList().GetEnumerator()
        End Function

        Protected Overrides Sub CopyAfterClone()
            m_entries = New List(Of KeyValuePair(Of String, DBObject))
        End Sub

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            For Each e As KeyValuePair(Of String, DBObject) In m_entries
                If Not e.Value.IsErased Then lines.Add("  " & e.Key & " -> " & e.Value.GetType().Name)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A record of typed values. Data is copied in (values converted to their group code's type)
    ''' and out (Nothing when never set).
    ''' </summary>
    Public Class Xrecord
        Inherits DBObject

        Private m_data As List(Of TypedValue)

        Public Sub New()
        End Sub

        Public Property Data() As ResultBuffer
            Get
                If m_data Is Nothing Then Return Nothing
                Return New ResultBuffer(m_data)
            End Get
            Set(ByVal value As ResultBuffer)
                If value Is Nothing Then
                    m_data = Nothing
                Else
                    m_data = value.Values.Select(Function(v) v.Stored()).ToList()
                End If
            End Set
        End Property

        Protected Overrides Sub CopyAfterClone()
            If m_data IsNot Nothing Then m_data = New List(Of TypedValue)(m_data)
        End Sub

        Friend Overrides Sub AppendListLines(ByVal lines As List(Of String))
            MyBase.AppendListLines(lines)
            If m_data IsNot Nothing Then lines.Add("  " & String.Join(" ", m_data.Select(Function(v) v.ToString())))
        End Sub
    End Class

End Namespace
