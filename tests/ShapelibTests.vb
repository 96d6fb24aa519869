Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports norroTec.SYVAVIA.NorroTec
Imports norroTec.SYVAVIA.NorroTec.Shapelib
Imports norroTec.SYVAVIA.WelviDorlib

''' <summary>
''' Reading shapefiles through shapelib, and the shape records and rules built from them.
''' </summary>
Public Class ShapelibTests

    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test writes its files into a
    ''' folder of its own.
    ''' </summary>
    Private ReadOnly m_dir As String = NewFolder()

    Public Sub New()
        ' Each test starts with a newly added drawing in the document manager.
        Application.DocumentManager.Add("Drawing1.dwg")
    End Sub

    ''' <summary>
    ''' Every call rewrites one.shp with a single record and reads record 0 back. The AcadSHPObject
    ''' is built while the native record is still alive; only then are the record destroyed and the
    ''' file closed.
    ''' </summary>
    Private Function ReadRecord(ByVal type As ShapeType, ByVal record As Double()()()) As AcadSHPObject
        Dim file As String = Path.Combine(m_dir, "one.shp")
        WriteShp(file, type, {record})
        Dim hSHP As IntPtr = SHPOpen(file, "rb")
        Dim ptr As IntPtr = SHPReadObject(hSHP, 0)
        Dim obj As New SHPObject
        ' The native SHPObject that SHPReadObject returns is copied field by field into the
        ' managed structure before it is wrapped.
        Runtime.InteropServices.Marshal.PtrToStructure(ptr, obj)
        Dim result As New AcadSHPObject(obj)
        SHPDestroyObject(ptr)
        SHPClose(hSHP)
        Return result
    End Function

    <Fact>
    Public Sub HeaderAndFieldsAreRead()
        Dim file As String = Path.Combine(m_dir, "roads.shp")
        ' Two squares: side 10 from (0, 0), and side 4 from (20, 5). Together they reach x = 20 +
        ' 4 = 24 and y = 10, which gives the bounds checked below.
        WriteShp(file, ShapeType.SHPT_POLYGON, {New Double()()() {Square(0, 0, 10)}, New Double()()() {Square(20, 5, 4)}})
        WriteDbf(Path.ChangeExtension(file, "dbf"),
                 {New Object() {"NAME", FieldType.FTString, 10, 0}, New Object() {"LANES", FieldType.FTInteger, 4, 0},
                  New Object() {"EMPTY", FieldType.FTInteger, 4, 0}, New Object() {"BUILT", FieldType.FTDate, 8, 0}},
                 {New Object() {"main", 2, Nothing, "19990401"}, New Object() {"side", 1, Nothing, "20201231"}})

        Dim n As Integer, type As ShapeType, typeName As String = Nothing
        Dim min(3), max(3) As Double
        ' The count, type, type name and bounds all come back through the ByRef arguments.
        Assert.True(ReadSHPFileHeader(file, n, type, typeName, min, max))
        Assert.Equal(2, n)
        Assert.Equal(ShapeType.SHPT_POLYGON, type)
        Assert.Equal("Polygon", typeName)
        Assert.Equal({0.0, 0.0, 24.0, 10.0}, {min(0), min(1), max(0), max(1)})

        Dim fields As New ArrayList
        Dim nField, nRecord As Integer
        Assert.True(ReadDBFFile(Path.ChangeExtension(file, "dbf"), fields, nField, nRecord))
        ' nField counts all four fields in the file, but the list below holds only three of them.
        Assert.Equal(4, nField)
        Assert.Equal(2, nRecord)
        ' A field with no usable value is left out; a date field is read as one.
        Assert.Equal({"NAME", "LANES", "BUILT"}, fields.Cast(Of DBFFieldData).Select(Function(f) f.field.name))
        ' BUILT sits at index 2 because EMPTY was left out ahead of it.
        Assert.Equal(FieldType.FTDate, CType(fields(2), DBFFieldData).field.type)
        Assert.Equal({"main", "side"}, CType(fields(0), DBFFieldData).value.Cast(Of String))
        Assert.Equal(FieldType.FTInteger, CType(fields(1), DBFFieldData).field.type)
    End Sub

    <Fact>
    Public Sub PolygonWithHoleHasOuterAndInnerRing()
        ' The outer square is clockwise. The inner square, side 3 from (2, 2), is reversed, so it
        ' is counterclockwise and lies inside the outer one.
        Dim shp = ReadRecord(ShapeType.SHPT_POLYGON, {Square(0, 0, 10), Square(2, 2, 3, ccw:=True)})
        Assert.Equal(2, shp.parts.Count)
        ' parts holds two entries, reached at indices 1 and 2, so it is one-based.
        Dim outer As AcadSHPSinglePart = shp.parts(1), inner As AcadSHPSinglePart = shp.parts(2)
        Assert.Equal(PartType.SHPP_OUTERRING, outer.type)
        Assert.Equal(PartType.SHPP_INNERRING, inner.type)
        ' A closed ring repeats its first vertex, so four corners give five coordinates.
        Assert.Equal(5, outer.coords.Count)
        Assert.Equal(New Point3d(2, 2, 0), inner.coords(0))
        ' A plain polygon carries no M values.
        Assert.Equal(0, outer.mValues.Count)
        ' The maximum point is the outer square's far corner, (0 + 10, 0 + 10).
        Assert.Equal(New Point3d(10, 10, 0), shp.shapeMaxPoint)
    End Sub

    <Fact>
    Public Sub PolyLineZKeepsZ()
        Dim shp = ReadRecord(ShapeType.SHPT_POLYLINEZ, {New Double()() {Pt(0, 0, 5), Pt(3, 4, 7)}, New Double()() {Pt(9, 9, 1), Pt(8, 8, 2)}})
        Assert.Equal(ShapeType.SHPT_POLYLINEZ, shp.type)
        Assert.Equal(2, shp.parts.Count)
        ' WriteShp marks every part as SHPP_RING, and that type is read back unchanged for a
        ' polyline.
        Assert.Equal(PartType.SHPP_RING, CType(shp.parts(1), AcadSHPSinglePart).type)
        Assert.Equal(New Point3d(3, 4, 7), CType(shp.parts(1), AcadSHPSinglePart).coords(1))
        Assert.Equal(New Point3d(8, 8, 2), CType(shp.parts(2), AcadSHPSinglePart).coords(1))
        ' The minimum is taken axis by axis across both parts: x 0 and y 0 come from the first
        ' part, z 1 from (9, 9, 1) in the second.
        Assert.Equal(New Point3d(0, 0, 1), shp.shapeMinPoint)
    End Sub

    <Fact>
    Public Sub PointMKeepsMWithZeroZ()
        ' The vertex is written with z 99 and M 12.5. A PointM record keeps the M but reads back
        ' with z 0.
        Dim shp = ReadRecord(ShapeType.SHPT_POINTM, {New Double()() {Pt(4, 5, 99, 12.5)}})
        Assert.Equal(1, shp.parts.Count)
        Dim part As AcadSHPSinglePart = shp.parts(1)
        Assert.Equal(New Point3d(4, 5, 0), part.coords(0))
        Assert.Equal(12.5, part.mValues(0))
        Assert.Equal(12.5, shp.mValueMax)
    End Sub

    <Fact>
    Public Sub MinimumExtentsIsTheSmallestShape()
        Dim file As String = Path.Combine(m_dir, "areas.shp")
        ' The areas are 10000, 400 and 2500, so the square of side 20 at x 200 is the smallest,
        ' spanning (200, 0) to (220, 20).
        WriteShp(file, ShapeType.SHPT_POLYGON, {New Double()()() {Square(0, 0, 100)}, New Double()()() {Square(200, 0, 20)}, New Double()()() {Square(300, 0, 50)}})
        Dim ext As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Assert.True(CommonModule.GetMinimumExtents(file, ext))
        Assert.Equal(New Point3d(200, 0, 0), ext.MinPoint)
        Assert.Equal(New Point3d(220, 20, 0), ext.MaxPoint)
    End Sub

    ''' <summary>
    ''' Builds a field named F of the given type with no values, enough for a rule to compare
    ''' against.
    ''' </summary>
    Private Shared Function Field(ByVal type As FieldType) As DBFFieldData
        Dim data As New DBFFieldData
        data.field = New DBFField With {.name = "F", .type = type}
        Return data
    End Function

    ''' <summary>
    ''' exp1: 0 "＜", 1 "≦", other "＝" (low only); exp2: 0 "＜", other "≦".
    ''' </summary>
    <Theory>
    <InlineData(FieldType.FTInteger, "10", "20", "10", "20", "15")>
    <InlineData(FieldType.FTDouble, "1.5", "2.5", "1.5", "2.5", "2.0")>
    <InlineData(FieldType.FTString, "b", "d", "b", "d", "c")>
    Public Sub RulesCompareByFieldType(ByVal type As FieldType, ByVal low As String, ByVal high As String, ByVal atLow As String, ByVal atHigh As String, ByVal inside As String)
        Dim layerRule As New ShapeLayerExpression(Field(type), "0", low, high, 0, 0)
        Dim colorRule As New ShapeColorExpression(Field(type), 1, low, high, 0, 0)
        ' rule is declared as Object so that the same late-bound calls reach exp1, exp2, high and
        ' ExpValue on both rule types.
        For Each rule As Object In {layerRule, colorRule}
            rule.exp1 = 0 : rule.exp2 = 0
            ' With both operators set to "＜", both bounds are excluded and only the inside value
            ' passes.
            Assert.Equal({False, True, False}, {rule.ExpValue(atLow), rule.ExpValue(inside), rule.ExpValue(atHigh)})
            rule.exp1 = 1 : rule.exp2 = 1
            Assert.Equal({True, True, True}, {rule.ExpValue(atLow), rule.ExpValue(inside), rule.ExpValue(atHigh)})
            ' exp2 stays at 1 here, yet only the value equal to low passes.
            rule.exp1 = 2
            Assert.Equal({True, False, False}, {rule.ExpValue(atLow), rule.ExpValue(inside), rule.ExpValue(atHigh)})
            ' "＝" reads no high bound, so an empty one doesn't matter.
            rule.high = String.Empty
            Assert.True(rule.ExpValue(atLow))
        Next
        ' Numbers compare by value, text as text: "9" is below "10" only as a number.
        Dim r As New ShapeLayerExpression(Field(type), "0", "9", "99", 1, 0)
        ' As text, "10" also sorts below "99", so the outcome depends on the low bound alone.
        Assert.Equal(type <> FieldType.FTString, r.ExpValue("10"))
    End Sub

End Class
