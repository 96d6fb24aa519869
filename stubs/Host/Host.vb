' Stand-in for the CAD host (not the real host): the host program.
' Usage: mono Host.exe <plug-in.dll>
' Opens one drawing ("Drawing1.dwg"), loads the plug-in, creates each IExtensionApplication class
' and calls Initialize, then reads typed commands from standard input, one per line, after the
' prompt "Command: " (the command is echoed when input is redirected):
'   <name>  runs the <CommandMethod("name")> method (name without case) on one instance of its
'           class per document
'   LIST    prints the drawing's model-space entities (the host's own command)
'   QUIT    (or end of input) closes the drawing (DocumentDestroyed), calls Terminate on each
'           extension application and exits 0.
' Exit codes: 0 after QUIT / end of input, 1 when the plug-in cannot be loaded, 2 without argument.

Namespace StandInHost

    Public Module HostProgram

        Private ReadOnly s_commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly s_instances As New Dictionary(Of Document, Dictionary(Of Type, Object))
        Private ReadOnly s_apps As New List(Of Autodesk.AutoCAD.Runtime.IExtensionApplication)
        Private Const LF As String = Microsoft.VisualBasic.vbLf
        Private Const ForRead As Autodesk.AutoCAD.DatabaseServices.OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead

        <STAThread>
        Public Function Main(ByVal args() As String) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: Host.exe <plug-in.dll>")
                Return 2
            End If
            Dim doc As Document = Application.DocumentManager.Add("Drawing1.dwg")

            Dim types() As Type
            Try
                Dim plugInPath As String = Path.GetFullPath(args(0))
                ' A dependency the runtime cannot bind (e.g. another version) is taken from the
                ' plug-in's folder by its simple name.
                Dim plugInDir As String = Path.GetDirectoryName(plugInPath)
                AddHandler AppDomain.CurrentDomain.AssemblyResolve,
                    Function(sender As Object, e As ResolveEventArgs) As Assembly
                        Dim candidate As String = Path.Combine(plugInDir, New AssemblyName(e.Name).Name & ".dll")
                        If File.Exists(candidate) Then Return Assembly.LoadFrom(candidate)
                        Return Nothing
                    End Function
                Dim asm As Assembly = Assembly.LoadFrom(plugInPath)
                Try
                    types = asm.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                End Try
            Catch ex As Exception
                Console.Error.WriteLine("cannot load " & args(0) & ": " & ex.Message)
                Return 1
            End Try

            ' Every loaded type is searched here for CommandMethod attributes. AutoCAD, when an
            ' assembly marks classes with the CommandClass attribute, looks for commands only in
            ' those classes.
            For Each t As Type In types
                For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                    For Each a As Autodesk.AutoCAD.Runtime.CommandMethodAttribute In m.GetCustomAttributes(GetType(Autodesk.AutoCAD.Runtime.CommandMethodAttribute), False)
                        If m.GetParameters().Length = 0 Then s_commands(a.GlobalName) = m
                    Next
                Next
            Next
            ' Here each concrete class implementing IExtensionApplication is created and
            ' initialised. AutoCAD, when the assembly names one class with the
            ' ExtensionApplication attribute, uses only that class.
            For Each t As Type In types
                If t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(Autodesk.AutoCAD.Runtime.IExtensionApplication).IsAssignableFrom(t) Then
                    Try
                        Dim app As Autodesk.AutoCAD.Runtime.IExtensionApplication = CType(Activator.CreateInstance(t), Autodesk.AutoCAD.Runtime.IExtensionApplication)
                        s_apps.Add(app)
                        app.Initialize()
                    Catch ex As Exception
                        Console.WriteLine("Initialize of " & t.FullName & " failed: " & Inner(ex).Message)
                    End Try
                End If
            Next

            Dim redirected As Boolean = Console.IsInputRedirected
            Do
                Console.Write(LF & "Command: ")
                Dim line As String = Console.ReadLine()
                If line Is Nothing Then Exit Do
                line = line.Trim()
                If redirected Then Console.WriteLine(line)
                If line = "" Then Continue Do
                If String.Equals(line, "QUIT", StringComparison.OrdinalIgnoreCase) Then Exit Do
                ' LIST here prints every model-space entity at once, in its own format. AutoCAD's
                ' LIST command first asks the user to select objects.
                If String.Equals(line, "LIST", StringComparison.OrdinalIgnoreCase) Then
                    ListDrawing(Application.DocumentManager.MdiActiveDocument)
                    Continue Do
                End If
                RunCommand(line)
            Loop
            Console.WriteLine()

            ' The drawing is closed and discarded without asking. AutoCAD's QUIT asks whether to
            ' save a modified drawing first.
            Application.DocumentManager.MdiActiveDocument?.CloseAndDiscard()
            For Each app As Autodesk.AutoCAD.Runtime.IExtensionApplication In s_apps
                Try
                    app.Terminate()
                Catch ex As Exception
                    Console.WriteLine("Terminate of " & app.GetType().FullName & " failed: " & Inner(ex).Message)
                End Try
            Next
            Console.Out.Flush()
            Return 0
        End Function

        Private Function Inner(ByVal ex As Exception) As Exception
            While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            End While
            Return ex
        End Function

        ''' <summary>Runs a command on the cached instance of its class for the active document.</summary>
        Private Sub RunCommand(ByVal name As String)
            Dim m As MethodInfo = Nothing
            If Not s_commands.TryGetValue(name, m) Then
                Console.Write("Unknown command """ & name.ToUpperInvariant() & """.")
                Return
            End If
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim target As Object = Nothing
            If Not m.IsStatic Then
                If Not s_instances.ContainsKey(doc) Then s_instances(doc) = New Dictionary(Of Type, Object)
                Dim perDoc As Dictionary(Of Type, Object) = s_instances(doc)
                If Not perDoc.TryGetValue(m.DeclaringType, target) Then
                    target = Activator.CreateInstance(m.DeclaringType)
                    perDoc(m.DeclaringType) = target
                End If
            End If
            Try
                m.Invoke(target, Nothing)
            Catch ex As Exception
                ' An exception from a command is only written to the console, and the prompt loop
                ' goes on. AutoCAD shows an unhandled-exception dialog instead.
                Console.Write(LF & "Error in " & name.ToUpperInvariant() & ": " & Inner(ex).GetType().Name & ": " & Inner(ex).Message)
            End Try
        End Sub

#Region "LIST"
        Private Function N(ByVal d As Double) As String
            Return d.ToString("0.######", CultureInfo.InvariantCulture)
        End Function

        Private Function P(ByVal pt As Point3d) As String
            Return "(" & N(pt.X) & "," & N(pt.Y) & "," & N(pt.Z) & ")"
        End Function

        Private Function V(ByVal tv As TypedValue) As String
            Dim o As Object = tv.Value
            If TypeOf o Is Double Then Return tv.TypeCode & ":" & N(CDbl(o))
            Return tv.TypeCode & ":" & Convert.ToString(o, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Prints every model-space entity with its properties, xdata and extension dictionary.</summary>
        Private Sub ListDrawing(ByVal doc As Document)
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, ForRead), BlockTable)
                Dim ms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), ForRead), BlockTableRecord)
                Dim ids As New List(Of ObjectId)
                For Each id As ObjectId In ms
                    ids.Add(id)
                Next
                Console.WriteLine()
                Console.WriteLine("Drawing " & doc.Name & ": " & ids.Count & " entities in model space")
                Dim i As Integer = 0
                For Each id As ObjectId In ids
                    i += 1
                    ListEntity(tr, CType(tr.GetObject(id, ForRead), Entity), "[" & i & "] ", "    ")
                Next
                tr.Commit()
            End Using
            Console.Write("End of list.")
        End Sub

        Private Sub ListEntity(ByVal tr As Transaction, ByVal ent As Entity, ByVal head As String, ByVal indent As String)
            Console.WriteLine(head & ent.GetType().Name & "  layer=""" & ent.Layer & """  color=" & ent.Color.ToString() &
                              "  linetype=""" & ent.Linetype & """  ltscale=" & N(ent.LinetypeScale) & "  lineweight=" & ent.LineWeight.ToString())
            For Each l As String In Describe(tr, ent)
                Console.WriteLine(indent & l)
            Next
            Dim xd As ResultBuffer = ent.XData
            If xd IsNot Nothing Then
                Dim groups As New List(Of List(Of TypedValue))
                For Each tv As TypedValue In xd
                    If tv.TypeCode = 1001 Then groups.Add(New List(Of TypedValue))
                    groups(groups.Count - 1).Add(tv)
                Next
                For Each g As List(Of TypedValue) In groups
                    Console.WriteLine(indent & "xdata " & CStr(g(0).Value) & ": " & String.Join(" ", g.Skip(1).Select(Function(tv) V(tv))))
                Next
                xd.Dispose()
            End If
            If Not ent.ExtensionDictionary.IsNull Then
                Dim dict As DBDictionary = CType(tr.GetObject(ent.ExtensionDictionary, ForRead), DBDictionary)
                For Each de As DBDictionaryEntry In dict
                    Dim o As DBObject = tr.GetObject(de.Value, ForRead)
                    If TypeOf o Is Xrecord Then
                        Dim data As ResultBuffer = CType(o, Xrecord).Data
                        Dim text As String = If(data Is Nothing, "", String.Join(" ", data.AsArray().Select(Function(tv) V(tv))))
                        Console.WriteLine(indent & "xrecord " & de.Key & ": " & text)
                    Else
                        Console.WriteLine(indent & "extension entry " & de.Key & ": " & o.GetType().Name)
                    End If
                Next
            End If
        End Sub

        Private Function Describe(ByVal tr As Transaction, ByVal ent As Entity) As List(Of String)
            Dim r As New List(Of String)
            If TypeOf ent Is DBPoint Then
                r.Add("position " & P(CType(ent, DBPoint).Position))
            ElseIf TypeOf ent Is Line Then
                Dim l As Line = CType(ent, Line)
                r.Add("from " & P(l.StartPoint) & " to " & P(l.EndPoint))
            ElseIf TypeOf ent Is Circle Then
                Dim c As Circle = CType(ent, Circle)
                r.Add("center " & P(c.Center) & "  radius " & N(c.Radius))
            ElseIf TypeOf ent Is Polyline2d Then
                Dim pl As Polyline2d = CType(ent, Polyline2d)
                Dim pts As Point3dCollection = pl.Vertices
                r.Add(If(pl.Closed, "closed", "open") & "  " & pts.Count & " vertices: " & String.Join(" ", pts.Cast(Of Point3d)().Select(Function(q) P(q))))
            ElseIf TypeOf ent Is Polyline3d Then
                Dim pl As Polyline3d = CType(ent, Polyline3d)
                Dim pts As Point3dCollection = pl.Vertices
                r.Add(If(pl.Closed, "closed", "open") & "  " & pts.Count & " vertices: " & String.Join(" ", pts.Cast(Of Point3d)().Select(Function(q) P(q))))
            ElseIf TypeOf ent Is Hatch Then
                Dim h As Hatch = CType(ent, Hatch)
                r.Add("pattern " & h.PatternName & " (" & h.PatternType.ToString() & ")  scale " & N(h.PatternScale) & "  angle " & N(h.PatternAngle) &
                      "  loops " & h.NumberOfLoops & "  associative " & h.Associative)
            ElseIf TypeOf ent Is DBText Then
                Dim t As DBText = CType(ent, DBText)
                Dim tag As String = ""
                If TypeOf ent Is AttributeDefinition Then tag = "tag " & CType(ent, AttributeDefinition).Tag & "  "
                If TypeOf ent Is AttributeReference Then tag = "tag " & CType(ent, AttributeReference).Tag & "  "
                r.Add(tag & "text """ & t.TextString & """  position " & P(t.Position) & "  height " & N(t.Height) & "  rotation " & N(t.Rotation) &
                      "  style """ & t.TextStyleName & """  " & t.HorizontalMode.ToString() & "/" & t.VerticalMode.ToString())
            ElseIf TypeOf ent Is BlockReference Then
                Dim br As BlockReference = CType(ent, BlockReference)
                r.Add("block """ & br.Name & """  position " & P(br.Position))
                Dim btr As BlockTableRecord = CType(tr.GetObject(br.BlockTableRecord, ForRead), BlockTableRecord)
                Dim k As Integer = 0
                For Each id As ObjectId In btr
                    k += 1
                    r.AddRange(Nested(tr, CType(tr.GetObject(id, ForRead), Entity), "block entity " & k & ": "))
                Next
                For Each id As ObjectId In br.AttributeCollection
                    r.AddRange(Nested(tr, CType(tr.GetObject(id, ForRead), Entity), "attribute: "))
                Next
            End If
            Return r
        End Function

        ''' <summary>The LIST lines of a block's entity or attribute, captured for indenting.</summary>
        Private Function Nested(ByVal tr As Transaction, ByVal ent As Entity, ByVal head As String) As List(Of String)
            Dim saved As TextWriter = Console.Out
            Dim sw As New StringWriter()
            Console.SetOut(sw)
            Try
                ListEntity(tr, ent, head, "    ")
            Finally
                Console.SetOut(saved)
            End Try
            Return sw.ToString().Split(New String() {Environment.NewLine, LF}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Function
#End Region

    End Module

End Namespace
