Imports norroTec.SYVAVIA.NorroTec
Imports norroTec.SYVAVIA.NorroTec.Shapelib

''' <summary>
''' Writes the shapefiles the tests read, through the plug-in's own Shapelib wrappers.
''' A record is an array of parts, a part an array of vertices {x, y, z, m}.
''' </summary>
Public Module ShapeFiles

    ''' <summary>
    ''' A fresh folder under the system temp folder.
    ''' </summary>
    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "shptest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Public Sub WriteShp(ByVal file As String, ByVal type As ShapeType, ByVal records As Double()()()())
        Dim hSHP As IntPtr = SHPCreate(file, type)
        Assert.NotEqual(IntPtr.Zero, hSHP)
        Try
            For Each record As Double()()() In records
                Dim starts As New List(Of Integer)
                Dim x As New List(Of Double), y As New List(Of Double), z As New List(Of Double), m As New List(Of Double)
                For Each part As Double()() In record
                    starts.Add(x.Count)
                    For Each v As Double() In part
                        x.Add(v(0)) : y.Add(v(1)) : z.Add(v(2)) : m.Add(v(3))
                    Next
                Next
                Dim kinds As PartType() = starts.Select(Function(s) PartType.SHPP_RING).ToArray()
                Dim obj As IntPtr = SHPCreateObject(type, -1, starts.Count, starts.ToArray(), kinds, x.Count, x.ToArray(), y.ToArray(), z.ToArray(), m.ToArray())
                Assert.True(SHPWriteObject(hSHP, -1, obj) >= 0)
                SHPDestroyObject(obj)
            Next
        Finally
            SHPClose(hSHP)
        End Try
    End Sub

    ''' <summary>
    ''' One vertex for point records.
    ''' </summary>
    Public Function Pt(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0, Optional ByVal m As Double = 0) As Double()
        Return New Double() {x, y, z, m}
    End Function

    ''' <summary>
    ''' Fields as {name, type, width, decimals}; each row holds one value a field (integers,
    ''' doubles or strings as the field's type; Nothing for no value).
    ''' </summary>
    Public Sub WriteDbf(ByVal file As String, ByVal fields As Object()(), ByVal rows As Object()())
        Dim hDBF As IntPtr = DBFCreate(file)
        Assert.NotEqual(IntPtr.Zero, hDBF)
        Try
            For Each f As Object() In fields
                Assert.True(DBFAddField(hDBF, CStr(f(0)), CType(f(1), FieldType), CInt(f(2)), CInt(f(3))) >= 0)
            Next
            For iRow As Integer = 0 To rows.Length - 1
                For iField As Integer = 0 To fields.Length - 1
                    Dim v As Object = rows(iRow)(iField)
                    If v Is Nothing Then
                        Assert.True(DBFWriteNULLAttribute(hDBF, iRow, iField))
                        Continue For
                    End If
                    Select Case CType(fields(iField)(1), FieldType)
                        Case FieldType.FTInteger
                            Assert.True(DBFWriteIntegerAttribute(hDBF, iRow, iField, CInt(v)))
                        Case FieldType.FTDouble
                            Assert.True(DBFWriteDoubleAttribute(hDBF, iRow, iField, CDbl(v)))
                        Case Else
                            Assert.True(DBFWriteStringAttribute(hDBF, iRow, iField, CStr(v)))
                    End Select
                Next
            Next
        Finally
            DBFClose(hDBF)
        End Try
    End Sub

    ''' <summary>
    ''' A square ring from (x0, y0) with side s, closed; clockwise (an outer ring) unless ccw.
    ''' </summary>
    Public Function Square(ByVal x0 As Double, ByVal y0 As Double, ByVal s As Double, Optional ByVal ccw As Boolean = False) As Double()()
        Dim ring As Double()() = {Pt(x0, y0), Pt(x0, y0 + s), Pt(x0 + s, y0 + s), Pt(x0 + s, y0), Pt(x0, y0)}
        If ccw Then Array.Reverse(ring)
        Return ring
    End Function

End Module
