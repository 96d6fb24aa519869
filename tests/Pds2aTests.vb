Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports norroTec.SYVAVIA.NorroTec
Imports norroTec.SYVAVIA.NorroTec.Shapelib
Imports R = norroTec.SYVAVIA.My.Resources.Resources

''' <summary>
''' PDS2A: the options dialog answered as a person would (Browse, pick the file, set the pages, OK),
''' then the shapefile drawn into the drawing.
''' </summary>
Public Class Pds2aTests

    ''' <summary>
    ''' All reads in these tests are ForRead; they only inspect what the command wrote.
    ''' </summary>
    Private Const ForRead As Autodesk.AutoCAD.DatabaseServices.OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead
    Private ReadOnly m_dir As String = NewFolder()
    ''' <summary>
    ''' One commands object serves each test, so IsShpLoaded reflects only that test's runs.
    ''' </summary>
    Private ReadOnly m_cmd As New NorroTecCommands
    ''' <summary>
    ''' Set by RunPds2a from the driver; holds the messages shown during the last run, for the tests
    ''' that expect refusals.
    ''' </summary>
    Private m_messages As List(Of String)

    Public Sub New()
        ' Clears saved options and toolbar state so each test starts alike.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(R.IDS_REG_KEY2, False)
        Application.DocumentManager.Add("Drawing1.dwg")
        ' Default options as an earlier OK saved them.
        Call New ShapeLoadOption().SaveSettings()
        ' Registers the application name that the host tests see Initialize register. The xdata
        ' and host-listing tests read data under this name.
        norroTec.SYVAVIA.Acadlib.AcadApi.RegApp(R.IDS_APPNAME_ACAD)
    End Sub

    ''' <summary>
    ''' Runs PDS2A (or run): Browse to file unless it is Nothing, set the pages with setup, then click
    ''' button. Message boxes are answered Yes or OK. Returns what the command line got.
    ''' </summary>
    Private Function RunPds2a(ByVal file As String, Optional ByVal setup As Action(Of DlgShpLoadOption) = Nothing,
                              Optional ByVal button As String = "OK_Button", Optional ByVal run As Action = Nothing) As String
        ' With no file the Browse step is skipped, and the dialog keeps the file from the saved
        ' options. The browsing flag stops the Browse click being scheduled twice if the handler
        ' sees the same dialog again before the click has run.
        Dim browsed As Boolean = (file Is Nothing), browsing As Boolean = False
        ' Buttons that open a modal window are clicked after the tick, so the driver can answer it.
        Dim later = Sub(f As Form, name As String, after As Action) f.BeginInvoke(New Action(Sub()
                                                                                                DialogDriver.Find(Of Button)(f, name).PerformClick()
                                                                                                If after IsNot Nothing Then after()
                                                                                            End Sub))
        Dim handler = Function(f As Form) As Boolean
                          If DialogDriver.IsMessageBox(f) Then Return DialogDriver.Click(f, "Yes", "OK")
                          If f.Name = "OpenFileDialog" Then
                              ' Types the path into the file dialog's name box and confirms it, so
                              ' the options dialog receives the file as if it were picked.
                              DialogDriver.Find(Of TextBox)(f, "txtFileName").Text = file
                              DialogDriver.Find(Of Button)(f, "btnOK").PerformClick()
                              Return True
                          End If
                          Dim dlg = TryCast(f, DlgShpLoadOption)
                          If dlg Is Nothing Then Return False
                          ' Until Browse has finished, the handler returns False and does nothing
                          ' else for the options dialog. A later call, with browsed set, applies
                          ' the setup and schedules the final button.
                          If Not browsed Then
                              If Not browsing Then later(dlg, "m_BtnPath", Sub() browsed = True)
                              browsing = True
                              Return False
                          End If
                          ' The setup runs before the button is scheduled, so its changes are in
                          ' the controls when OK reads them.
                          If setup IsNot Nothing Then setup(dlg)
                          later(dlg, button, Nothing)
                          Return True
                      End Function
        Dim out As New StringWriter
        Dim saved As TextWriter = Console.Out
        Console.SetOut(out)
        Try
            Using driver As New DialogDriver(handler)
                ' The run action lets HostListsTheDrawnEntitiesAndTheFieldDefinitions drive the
                ' command through the host instead, under the same dialog handling and output
                ' capture.
                If run Is Nothing Then m_cmd.PDS2ACommand() Else run()
                ' Messages are copied before the driver is disposed.
                m_messages = driver.Messages
            End Using
        Finally
            Console.SetOut(saved)
        End Try
        Return out.ToString()
    End Function

    ''' <summary>Ticks the attribute check box, picks the mode's radio button and checks the given fields.</summary>
    Private Shared Sub Attrib(ByVal dlg As DlgShpLoadOption, ByVal mode As Integer, ParamArray fields As String())
        DialogDriver.Find(Of CheckBox)(dlg, "m_CBoxLoadAttrib").Checked = True
        ' Radio buttons are numbered from 1, so mode 0 picks "m_RadioAttrib1" and mode 2 picks
        ' "m_RadioAttrib3".
        DialogDriver.Find(Of RadioButton)(dlg, "m_RadioAttrib" & (mode + 1)).Checked = True
        Dim list = DialogDriver.Find(Of CheckedListBox)(dlg, "m_CListAttrib")
        ' Every item is set checked or unchecked, so the dialog's defaults do not leak into the
        ' test. Items are matched by their text.
        For i As Integer = 0 To list.Items.Count - 1
            list.SetItemChecked(i, fields.Contains(CStr(list.Items(i))))
        Next
    End Sub

    Private Shared Sub NoAttrib(ByVal dlg As DlgShpLoadOption)
        DialogDriver.Find(Of CheckBox)(dlg, "m_CBoxLoadAttrib").Checked = False
    End Sub

    Private Shared Function Tr() As Transaction
        ' Callers dispose the transaction with Using and only read through it.
        Return HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
    End Function

    ''' <summary>The entities of model space, or of the block a reference shows.</summary>
    Private Shared Function Entities(ByVal t As Transaction, Optional ByVal br As BlockReference = Nothing) As List(Of Entity)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        ' Entities come back in the block record's iteration order, which the tests take as the
        ' order in which they were drawn.
        Dim id As ObjectId = If(br Is Nothing, CType(t.GetObject(db.BlockTableId, ForRead), BlockTable)(BlockTableRecord.ModelSpace), br.BlockTableRecord)
        Return CType(t.GetObject(id, ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(e) CType(t.GetObject(e, ForRead), Entity)).ToList()
    End Function

    Private Shared Function Attributes(ByVal t As Transaction, ByVal br As BlockReference) As String()
        ' One "tag=text" string per attribute, in the reference's collection order.
        Return br.AttributeCollection.Cast(Of ObjectId).Select(Function(a) CType(t.GetObject(a, ForRead), AttributeReference)) _
            .Select(Function(a) a.Tag & "=" & a.TextString).ToArray()
    End Function

    Private Shared Function Values(ByVal rb As ResultBuffer) As Object()
        ' Keeps only the values of the buffer and drops the type codes.
        Return rb.AsArray().Select(Function(tv) tv.Value).ToArray()
    End Function

    Private Shared Function Ring(ByVal x0 As Double, ByVal y0 As Double, ByVal w As Double, ByVal h As Double) As Double()()
        ' Five points with the start repeated at the end, going up first and then right. With
        ' positive w and h this ring is clockwise, which the shapefile format takes as an outer
        ' ring.
        Return {Pt(x0, y0), Pt(x0, y0 + h), Pt(x0 + w, y0 + h), Pt(x0 + w, y0), Pt(x0, y0)}
    End Function

    ''' <summary>A 100 x 100 parcel with a 10 x 10 hole and a 50 x 20 one, with NAME and AREA.</summary>
    Private Function Parcels() As String
        Dim file As String = Path.Combine(m_dir, "parcels.shp")
        ' The first record is a 100 square with a counter-clockwise 10 square at (20, 20) as its
        ' hole. The second is a 50 x 20 rectangle, the smallest shape, whose 20 height gives 20 /
        ' 5 = 4 for the proposed text height and the hatch scale.
        WriteShp(file, ShapeType.SHPT_POLYGON, {New Double()()() {Square(0, 0, 100), Square(20, 20, 10, ccw:=True)},
                                                New Double()()() {Ring(200, 0, 50, 20)}})
        WriteDbf(Path.ChangeExtension(file, "dbf"),
                 {New Object() {"NAME", FieldType.FTString, 10, 0}, New Object() {"AREA", FieldType.FTDouble, 12, 2}},
                 {New Object() {"north", 9900.0}, New Object() {"south", 1000.0}})
        Return file
    End Function

    Private Function WithId(ByVal name As String, ByVal type As ShapeType, ByVal records As Double()()()()) As String
        Dim file As String = Path.Combine(m_dir, name & ".shp")
        WriteShp(file, type, records)
        ' Numbers the records 1 to n in an integer ID field, so the geometry-only tests still have
        ' a DBF with a matching row count.
        WriteDbf(Path.ChangeExtension(file, "dbf"), {New Object() {"ID", FieldType.FTInteger, 4, 0}},
                 Enumerable.Range(1, records.Length).Select(Function(i) New Object() {i}).ToArray())
        Return file
    End Function

#Region "Attribute modes"

    <Fact>
    Public Sub Mode0MakesABlockPerShapeWithItsAttributes()
        Dim file As String = Parcels()
        Dim taken As String = "parcels_1"
        ' Takes the name that the first record would otherwise get.
        norroTec.SYVAVIA.Acadlib.AcadApi.CreateBlock(taken, New DBObjectCollection)
        Dim log As String = RunPds2a(file, Sub(d) Attrib(d, 0, "NAME", "AREA"))

        Assert.Equal(vbCrLf & file & R.IDS_SHPFILE_LOADOK, log)
        Using t = Tr()
            Dim refs = Entities(t).Cast(Of BlockReference).ToList()
            ' Names already in the drawing are skipped.
            Assert.Equal({"parcels_2", "parcels_3"}, refs.Select(Function(b) b.Name))
            ' AREA is shown with the 2 decimals its DBF field declares.
            Assert.Equal({"NAME=north", "AREA=9900.00"}, Attributes(t, refs(0)))
            Assert.Equal({"NAME=south", "AREA=1000.00"}, Attributes(t, refs(1)))
            Dim inBlock = Entities(t, refs(0))
            ' Each block holds the outer and hole polylines and their hatch, followed by one
            ' attribute definition per chosen field.
            Assert.Equal({"Polyline2d", "Polyline2d", "Hatch", "AttributeDefinition", "AttributeDefinition"}, inBlock.Select(Function(e) e.GetType().Name))
            ' Middle-centre of the shape, stacked downwards at the height the dialog proposed
            ' (the smallest shape's height / 5).
            Dim defs = inBlock.OfType(Of AttributeDefinition).ToList()
            Assert.Equal({"NAME", "AREA"}, defs.Select(Function(a) a.Tag))
            Assert.Equal({4.0, 4.0}, defs.Select(Function(a) a.Height))
            ' The pitch between lines is 4 × 1.2 = 4.8, so 47.6 − 4.8 = 42.8. The first line lies
            ' 2.4, half a pitch, below the shape's centre y of 50.
            Assert.Equal({"50 47.6", "50 42.8"}, defs.Select(Function(a) $"{a.Position.X} {Math.Round(a.Position.Y, 6)}"))
        End Using
    End Sub

    <Fact>
    Public Sub Mode1PutsXDataOnEveryEntityOfTheShape()
        Dim log As String = RunPds2a(Parcels(), Sub(d) Attrib(d, 1, "NAME"))

        Assert.EndsWith(R.IDS_SHPFILE_LOADOK, log)
        Using t = Tr()
            Dim ents = Entities(t)
            ' Record 1 gives two polylines and a hatch, and record 2 gives one polyline and a
            ' hatch, so indexes below 3 belong to "north".
            Assert.Equal({"Polyline2d", "Polyline2d", "Hatch", "Polyline2d", "Hatch"}, ents.Select(Function(e) e.GetType().Name))
            For i As Integer = 0 To ents.Count - 1
                Dim v As Object() = Values(ents(i).GetXDataForApplication(R.IDS_APPNAME_ACAD))
                ' Each chosen field ends the xdata as a group of its type code, name and value,
                ' closed by "}". Only NAME was checked.
                Assert.Equal(New Object() {CInt(FieldType.FTString), "NAME", If(i < 3, "north", "south"), "}"}, v.Skip(v.Length - 4))
                Assert.DoesNotContain("AREA", v)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Mode2PutsAnXRecordInEachEntitysExtensionDictionary()
        Dim log As String = RunPds2a(Parcels(), Sub(d) Attrib(d, 2, "AREA"))

        Assert.EndsWith(R.IDS_SHPFILE_LOADOK, log)
        Using t = Tr()
            Dim ents = Entities(t)
            Assert.Equal(5, ents.Count)
            For i As Integer = 0 To ents.Count - 1
                ' This mode writes no xdata; the values go to the extension dictionary only.
                Assert.Null(ents(i).XData)
                Dim dict As DBDictionary = t.GetObject(ents(i).ExtensionDictionary, ForRead)
                ' The xrecord key is "__DBFTAG_" followed by the shapefile's base name.
                Dim rec As Xrecord = t.GetObject(dict.GetAt("__DBFTAG_parcels"), ForRead)
                Dim v As Object() = Values(rec.Data)
                ' The double value is stored as text with its 2 decimals.
                Assert.Equal(New Object() {CInt(FieldType.FTDouble), "AREA", If(i < 3, "9900.00", "1000.00"), "}"}, v.Skip(v.Length - 4))
                Assert.DoesNotContain("NAME", v)
            Next
        End Using
    End Sub

#End Region

#Region "Shape families"

    <Fact>
    Public Sub PolygonWithHoleIsClosedPolylinesAndHatchWithInnerLoop()
        RunPds2a(Parcels(), AddressOf NoAttrib)

        Using t = Tr()
            Dim ents = Entities(t)
            Dim lines = ents.OfType(Of Polyline2d).ToList()
            Assert.Equal(3, lines.Count)
            Assert.All(lines, Sub(p) Assert.True(p.Closed))
            ' The outer ring's repeated closing point is dropped and the polyline is marked
            ' closed, leaving 4 vertices.
            Assert.Equal(4, lines(0).Vertices.Count)
            Assert.Equal(New Point3d(20, 20, 0), lines(1).Vertices(0))
            ' The hatch follows both rings of its shape, as the third entity.
            Dim hatch As Hatch = ents(2)
            Assert.Equal(2, hatch.NumberOfLoops)
            Assert.Equal({HatchLoopTypes.External, HatchLoopTypes.Default}, {hatch.LoopTypesAt(0), hatch.LoopTypesAt(1)})
            ' Each loop is associated with the polyline of its ring: the outer ring is the
            ' external loop, the hole is a default loop.
            Assert.Equal({lines(0).ObjectId, lines(1).ObjectId}, {hatch.LoopObjectIds(0)(0), hatch.LoopObjectIds(1)(0)})
            Assert.Equal(1, CType(ents(4), Hatch).NumberOfLoops)
            ' Auto scale: the smallest shape's shorter side / 5 = 20 / 5, for every hatch.
            Assert.All(ents.OfType(Of Hatch), Sub(h) Assert.Equal({"SOLID", "4"}, {h.PatternName, h.PatternScale.ToString()}))
        End Using
    End Sub

    ''' <summary>Each outer ring of a polygon, an island, is hatched on its own.</summary>
    <Fact>
    Public Sub EveryOuterRingHasItsHatch()
        ' One record with two clockwise squares, so both rings are outer rings.
        RunPds2a(WithId("islands", ShapeType.SHPT_POLYGON, {New Double()()() {Square(0, 0, 10), Square(50, 0, 10)}}), AddressOf NoAttrib)

        Using t = Tr()
            Dim ents = Entities(t)
            ' One hatch per polyline, in the same order, each with its first loop on that
            ' polyline.
            Assert.Equal(ents.OfType(Of Polyline2d).Select(Function(p) p.ObjectId), ents.OfType(Of Hatch).Select(Function(h) h.LoopObjectIds(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub PolygonZIs3DPolylineHatchedWithChosenPatternAndFixedScale()
        Dim file As String = WithId("zones", ShapeType.SHPT_POLYGONZ,
                                    {New Double()()() {New Double()() {Pt(0, 0, 5), Pt(0, 10, 6), Pt(10, 10, 7), Pt(10, 0, 8), Pt(0, 0, 5)}}})
        RunPds2a(file, Sub(d)
                           NoAttrib(d)
                           DialogDriver.Find(Of ComboBox)(d, "m_CmbHatch").Text = "ANSI37"
                           DialogDriver.Find(Of CheckBox)(d, "m_CBoxHatchScaleAuto").Checked = False
                           DialogDriver.Find(Of TextBox)(d, "m_EditHatchScale").Text = "3.5"
                       End Sub)

        Using t = Tr()
            Dim ents = Entities(t)
            Dim pl As Polyline3d = ents(0)
            Assert.True(pl.Closed)
            ' Four vertices remain, with z kept and the closing point dropped.
            Assert.Equal({5.0, 6, 7, 8}, pl.Vertices.Cast(Of Point3d).Select(Function(p) p.Z))
            Dim hatch As Hatch = ents(1)
            ' With auto scale off, the pattern and scale typed into the dialog are used as they
            ' are.
            Assert.Equal({"ANSI37", "3.5"}, {hatch.PatternName, hatch.PatternScale.ToString()})
        End Using
    End Sub

    ''' <summary>Parts are open unless a part ends where it starts, within 0.0001.</summary>
    <Fact>
    Public Sub PolyLineZPartsAreOpen3DPolylines()
        ' The third part ends at (0.00005, 0, 1), 0.00005 from its start, which is within the
        ' tolerance. It is therefore closed and its last point dropped, leaving 3 vertices.
        RunPds2a(WithId("pipes", ShapeType.SHPT_POLYLINEZ, {New Double()()() {New Double()() {Pt(0, 0, 5), Pt(30, 40, 7)},
                                                                           New Double()() {Pt(90, 90, 1), Pt(80, 80, 2), Pt(70, 95, 3)},
                                                                           New Double()() {Pt(0, 0, 1), Pt(9, 0, 1), Pt(9, 9, 1), Pt(0.00005, 0, 1)}}}),
                 AddressOf NoAttrib)

        Using t = Tr()
            Dim lines = Entities(t).Cast(Of Polyline3d).ToList()
            Assert.Equal(3, lines.Count)
            Assert.False(lines(0).Closed)
            Assert.Equal({New Point3d(0, 0, 5), New Point3d(30, 40, 7)}, lines(0).Vertices.Cast(Of Point3d))
            ' Open parts keep all their points in file order.
            Assert.Equal(New Point3d(70, 95, 3), lines(1).Vertices(2))
            Assert.True(lines(2).Closed)
            Assert.Equal(3, lines(2).Vertices.Cast(Of Point3d).Count())
        End Using
    End Sub

    <Fact>
    Public Sub PointsAndMultiPointsArePoints()
        RunPds2a(WithId("wells", ShapeType.SHPT_MULTIPOINT, {New Double()()() {New Double()() {Pt(1, 2), Pt(3, 5)}},
                                                             New Double()()() {New Double()() {Pt(6, 7)}}}),
                 AddressOf NoAttrib)

        Using t = Tr()
            ' Each point of a multipoint becomes its own DBPoint, with z 0, in file order across
            ' records.
            Assert.Equal({New Point3d(1, 2, 0), New Point3d(3, 5, 0), New Point3d(6, 7, 0)},
                         Entities(t).Cast(Of DBPoint).Select(Function(p) p.Position))
        End Using
    End Sub

    <Fact>
    Public Sub PointMGetsMValueAttributesAndFieldEntry()
        Dim file As String = WithId("gauges", ShapeType.SHPT_POINTM, {New Double()()() {New Double()() {Pt(1, 2, 0, 3.25)}},
                                                                     New Double()()() {New Double()() {Pt(5, 6, 0, 4.5)}}})
        RunPds2a(file, Sub(d)
                           ' "M値" is offered as a field next to the DBF's ID.
                           Attrib(d, 0, "ID", "M値")
                           DialogDriver.Find(Of ComboBox)(d, "m_CmbMValue").SelectedIndex = 2
                           ' The spin value of 2 gives the two decimals seen in 3.25 and 4.50.
                           DialogDriver.Find(Of NumericUpDown)(d, "m_SpinMValue").Value = 2
                       End Sub)

        Using t = Tr()
            Dim refs = Entities(t).Cast(Of BlockReference).ToList()
            Assert.Equal({"ID=1", "M値1=3.25"}, Attributes(t, refs(0)))
            Assert.Equal({"ID=2", "M値1=4.50"}, Attributes(t, refs(1)))
            Dim mdef = Entities(t, refs(0)).OfType(Of AttributeDefinition).Last()
            ' The measure's attribute definition sits on the point itself.
            Assert.Equal(New Point3d(1, 2, 0), mdef.Position)
            Dim nod As DBDictionary = t.GetObject(HostApplicationServices.WorkingDatabase.NamedObjectsDictionaryId, ForRead)
            ' Field definitions are stored in the named objects dictionary, under "__DBFTAG_" plus
            ' the base name, then the field name, then "FIELD_ATTRIB". Its last value matches the
            ' 2 decimals chosen.
            Dim tag As DBDictionary = t.GetObject(nod.GetAt("__DBFTAG_gauges"), ForRead)
            Dim m As DBDictionary = t.GetObject(tag.GetAt("M値"), ForRead)
            Dim rec As Xrecord = t.GetObject(m.GetAt("FIELD_ATTRIB"), ForRead)
            Assert.Equal(New Object() {CInt(FieldType.FTDouble), 10, 2}, Values(rec.Data))
        End Using
    End Sub

    <Fact>
    Public Sub ShpWithoutDbfLoadsGeometryOnly()
        Dim file As String = Path.Combine(m_dir, "lines.shp")
        WriteShp(file, ShapeType.SHPT_POLYLINEM, {New Double()()() {New Double()() {Pt(0, 0, 0, 1), Pt(10, 0, 0, 2), Pt(10, 10, 0, 3)}}})
        ' No setup is given, so the dialog's defaults are kept.
        Dim log As String = RunPds2a(file)

        ' The only message names the missing DBF; the load still goes on.
        Assert.Equal({String.Format(R.IDS_INFO_NOTHING_DBF, "lines.dbf")}, m_messages)
        Assert.Equal(vbCrLf & file & R.IDS_SHPFILE_LOADOK, log)
        Using t = Tr()
            ' A PolyLineM becomes a 2D polyline, which stays open because its last point differs
            ' from its first.
            Dim pl As Polyline2d = Entities(t).Single()
            Assert.False(pl.Closed)
            Assert.Equal(3, pl.Vertices.Count)
            Dim nod As DBDictionary = t.GetObject(HostApplicationServices.WorkingDatabase.NamedObjectsDictionaryId, ForRead)
            Assert.False(nod.Contains("__DBFTAG_lines"))
        End Using
    End Sub

#End Region

    <Fact>
    Public Sub LabelsAreOneTextPerChosenFieldStackedAtTheTextPosition()
        Dim file As String = Path.Combine(m_dir, "one.shp")
        WriteShp(file, ShapeType.SHPT_POLYGON, {New Double()()() {Square(0, 0, 100)}})
        ' Reads record 0 through the shapefile library into an AcadSHPObject, then frees the
        ' native object and closes the file before drawing.
        Dim hSHP As IntPtr = SHPOpen(file, "rb")
        Dim ptr As IntPtr = SHPReadObject(hSHP, 0)
        Dim obj As New SHPObject
        Runtime.InteropServices.Marshal.PtrToStructure(ptr, obj)
        Dim shp As New AcadSHPObject(obj)
        SHPDestroyObject(ptr)
        SHPClose(hSHP)
        ' Field values are added directly in place of a DBF; CODE is left out of the label list.
        For Each fld As String() In {New String() {"NAME", "north"}, New String() {"CODE", "A7"}, New String() {"AREA", "9900.00"}}
            shp.AddFieldValue(New DBFFieldValuePair With {.field = New DBFField With {.name = fld(0)}, .value = fld(1)})
        Next
        ' Text labels on, attributes off, placed at the top-left of the bounding box.
        Dim lo As New ShapeLoadOption With {.IsCreateText = True, .IsLoadAttrib = False, .textPosition = TextPositionProperty.TextPositionInBoundBlock.TPBB_TL}
        lo.textAttribName.Add("NAME") : lo.textAttribName.Add("AREA")
        lo.textStyleProperty.height = 4

        shp.DrawPart(lo, 1.0)

        Using t = Tr()
            Dim texts = Entities(t).OfType(Of DBText).ToList()
            Assert.Equal({"north", "9900.00"}, texts.Select(Function(x) x.TextString))
            ' Top-left corner, one line (height + 0.2 height) apart, centred on the stack.
            Assert.Equal({"0 97.6", "0 92.8"}, texts.Select(Function(x) $"{x.Position.X} {Math.Round(x.Position.Y, 6)}"))
            ' Labels use the Standard style at the height 4 set in the options.
            Assert.All(texts, Sub(x) Assert.Equal({"Standard", "4"}, {x.TextStyleName, x.Height.ToString()}))
        End Using

        ' Side by side: widths 12 and 16.8 and a gap of one height, the row centred on the corner.
        lo.textStack = TextPositionProperty.MultiTextStack.MTS_HORZ
        shp.DrawPart(lo, 1.0)
        Using t = Tr()
            ' Skip(2) passes over the stacked labels drawn by the first DrawPart.
            Assert.Equal({"-16.4 100", "-0.4 100"}, Entities(t).OfType(Of DBText).Skip(2).Select(Function(x) $"{Math.Round(x.Position.X, 6)} {x.Position.Y}"))
        End Using
    End Sub

#Region "Refusals"

    <Fact>
    Public Sub CancelDrawsNothingAndKeepsTheSavedOptions()
        ' Mode 2 and AREA are chosen before Cancel, so any saved change would show in the checks
        ' below.
        Dim log As String = RunPds2a(Parcels(), Sub(d) Attrib(d, 2, "AREA"), "Cancel_Button")

        ' Nothing is written to the command line.
        Assert.Equal("", log)
        Using t = Tr()
            Assert.Empty(Entities(t))
        End Using
        Dim lo As New ShapeLoadOption
        ' The saved options are still the defaults the constructor stored: no file and mode 0.
        Assert.True(lo.LoadSettings())
        Assert.True(String.IsNullOrEmpty(lo.shpfilename))
        Assert.Equal(0, lo.attribMode)
        Assert.False(m_cmd.IsShpLoaded)
    End Sub

    ''' <summary>The dialog refuses the file when it is picked; OK then loads nothing.</summary>
    <Theory>
    <InlineData("count")>
    <InlineData("null")>
    <InlineData("shx")>
    Public Sub RefusedFileIsNotLoaded(ByVal fault As String)
        Dim file As String = Parcels()
        Dim expected As String
        Select Case fault
            Case "count"
                ' One DBF row against two shapes.
                WriteDbf(Path.ChangeExtension(file, "dbf"), {New Object() {"ID", FieldType.FTInteger, 4, 0}}, {New Object() {1}})
                expected = R.IDS_ERR_DISCORD_NUM
            Case "null"
                ' Rewrites the shapefile with a null shape type and no records.
                WriteShp(file, ShapeType.SHPT_NULL, {})
                expected = R.IDS_ERR_SHAPETYPE_NULL
            Case Else
                ' Deletes the index file that belongs to the shapefile.
                IO.File.Delete(Path.ChangeExtension(file, "shx"))
                expected = String.Format(R.IDS_INFO_NOTHING_SHX, "parcels.shx")
        End Select

        Dim log As String = RunPds2a(file)

        Assert.Equal(expected, m_messages(0))
        ' The command line gets only the cancel prompt.
        Assert.Equal(vbCrLf & R.IDS_PROMPT_CANCEL, log)
        Using t = Tr()
            Assert.Empty(Entities(t))
        End Using
        Assert.False(m_cmd.IsShpLoaded)
    End Sub

    <Fact>
    Public Sub FailedLoadOfSavedFileIsNotReportedLoaded()
        ' The dialog offers the file of the last session, now without shapes; OK is pressed at once.
        Dim file As String = Path.Combine(m_dir, "empty.shp")
        WriteShp(file, ShapeType.SHPT_NULL, {})
        WriteDbf(Path.ChangeExtension(file, "dbf"), {New Object() {"ID", FieldType.FTInteger, 4, 0}}, {})
        Dim lo As New ShapeLoadOption With {.shpfilename = file}
        lo.mru.Add(file)
        ' Saving with the file in the recent list makes the dialog offer it without browsing.
        lo.SaveSettings()

        Dim log As String = RunPds2a(Nothing)

        ' The null-type error is the only message.
        Assert.Equal({R.IDS_ERR_SHAPETYPE_NULL}, m_messages)
        Assert.Equal(vbCrLf & R.IDS_PROMPT_CANCEL, log)
        Assert.False(m_cmd.IsShpLoaded)
    End Sub

#End Region

    <Fact>
    Public Sub HostListsTheDrawnEntitiesAndTheFieldDefinitions()
        Dim file As String = Parcels()
        ' Main is loaded into this process so that the dialog driver can answer PDS2A's dialogs,
        ' which the separate host process in HostTests cannot.
        Dim main = Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Host.exe")) _
            .GetType("StandInHost.HostProgram").GetMethod("Main")
        Dim dll As String = GetType(NorroTecCommands).Assembly.Location
        Dim savedIn As TextReader = Console.In
        ' PDS2A draws the parcels, LIST and PDLISTDBFHEADER report on them, and QUIT ends Main.
        Console.SetIn(New StringReader("PDS2A" & vbLf & "LIST" & vbLf & "PDLISTDBFHEADER" & vbLf & "QUIT" & vbLf))
        Dim log As String
        Try
            ' Main runs with the plug-in DLL as its argument, and its zero return is checked
            ' inside the run. Its output reaches the log through RunPds2a's redirection.
            log = RunPds2a(file, Sub(d) Attrib(d, 1, "NAME"), run:=Sub() Assert.Equal(0, main.Invoke(Nothing, {New String() {dll}})))
        Finally
            ' Input is restored even if Main throws.
            Console.SetIn(savedIn)
        End Try

        Assert.Contains(file & R.IDS_SHPFILE_LOADOK, log)
        ' Five entities: three from the first parcel and two from the second.
        Assert.Contains(": 5 entities in model space", log)
        Assert.Contains("[3] Hatch", log)
        ' Mode 1 was chosen, so the listing shows xdata under the application name.
        Assert.Contains("xdata " & R.IDS_APPNAME_ACAD & ":", log)
        Assert.Contains("parcels の属性タイトル情報", log)
        Assert.Contains("【NAME】：フィールド型(文字列型) 文字数(10) ", log)
        ' The widths 10 and 12/2 are those declared in Parcels' DBF.
        Assert.Contains("【AREA】：フィールド型(実数型) 桁数(12) 小数点以下桁数(2) ", log)
    End Sub

End Class
