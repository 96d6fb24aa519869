' Holds one part of a shapefile shape (its part type, coordinates and measure values) and turns
' that part into AutoCAD entities. CreateAcadEntity picks the entity kind from the shape type
' passed in and builds entities from the stored coordinates through AcadApi. Draw calls it and
' then adds each built entity to the drawing database, collecting the ids that come back non-null.
' Both methods catch any exception, show it in a message box and return whatever they gathered
' before the failure.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports norroTec.SYVAVIA.Acadlib
Imports norroTec.SYVAVIA.WelviDorlib

Namespace NorroTec
    Public Class AcadSHPSinglePart
        ''' <summary>
        ''' Defaults to SHPP_RING; the entity kind built below is chosen from the eType argument,
        ''' not from this value.
        ''' </summary>
        Private m_ePartType As Shapelib.PartType = Shapelib.PartType.SHPP_RING
        ''' <summary>
        ''' Each point becomes one vertex of a polyline or, for the point shape types, one separate
        ''' point entity.
        ''' </summary>
        Private m_arCoord As Point3dCollection = New Point3dCollection
        ''' <summary>
        ''' Kept apart from the coordinates; nothing here keeps the two collections the same length.
        ''' </summary>
        Private m_arMValue As DoubleCollection = New DoubleCollection

        Property type() As Shapelib.PartType
            Get
                Return m_ePartType
            End Get
            Set(ByVal Value As Shapelib.PartType)
                m_ePartType = Value
            End Set
        End Property

        Property coords() As Point3dCollection
            Get
                Return m_arCoord
            End Get
            Set(ByVal Value As Point3dCollection)
                m_arCoord = Value
            End Set
        End Property

        Property mValues() As DoubleCollection
            Get
                Return m_arMValue
            End Get
            Set(ByVal Value As DoubleCollection)
                m_arMValue = Value
            End Set
        End Property

        ''' <summary>
        ''' No bounds check here, so an index outside the collection throws from the collection
        ''' itself.
        ''' </summary>
        Public Function GetCoordAt(index As Integer) As Point3d
            Return m_arCoord.Item(index)
        End Function

        Public Sub SetCoordAt(index As Integer, value As Point3d)
            m_arCoord.Item(index) = value
        End Sub

        Public Function GetMValueAt(index As Integer) As Double
            Return m_arMValue.Item(index)
        End Function

        Public Sub SetMValueAt(index As Integer, value As Double)
            m_arMValue.Item(index) = value
        End Sub

        ''' <summary>
        ''' The returned entities are only built, not added to the database. A shape type with no
        ''' matching case returns an empty collection.
        ''' </summary>
        Public Function CreateAcadEntity(eType As Shapelib.ShapeType,
                                entParam As AcadEntityParam) _
                            As DBObjectCollection

            Dim shapeEnts As New DBObjectCollection
            Dim shapeEnt As Entity = Nothing

            Try
                Select Case eType
                    ' Plain and M polylines both become 2D polylines, and the measure values are
                    ' not passed on; only the Z type below keeps elevations in a 3D polyline.
                    Case Shapelib.ShapeType.SHPT_POLYLINE, Shapelib.ShapeType.SHPT_POLYLINEM
                        shapeEnt = AcadApi.CreatePolyline2DObject(m_arCoord, entParam)
                        If shapeEnt <> Nothing Then
                            shapeEnts.Add(shapeEnt)
                        End If
                    Case Shapelib.ShapeType.SHPT_POLYLINEZ
                        shapeEnt = AcadApi.CreatePolyline3DObject(m_arCoord, entParam)
                        If shapeEnt <> Nothing Then
                            shapeEnts.Add(shapeEnt)
                        End If
                    Case Shapelib.ShapeType.SHPT_POINT, Shapelib.ShapeType.SHPT_MULTIPOINT,
                        Shapelib.ShapeType.SHPT_POINTZ, Shapelib.ShapeType.SHPT_MULTIPOINTZ,
                        Shapelib.ShapeType.SHPT_POINTM, Shapelib.ShapeType.SHPT_MULTIPOINTM

                        ' One entity per coordinate, so a multipoint with three coordinates yields
                        ' three point entities.
                        For Each coord As Point3d In m_arCoord
                            shapeEnt = AcadApi.CreatePointObject(coord, entParam)
                            If shapeEnt <> Nothing Then
                                shapeEnts.Add(shapeEnt)
                            End If
                        Next
                    ' Polygons go through the same 2D and 3D polyline builders as polylines, with
                    ' no separate closing step here.
                    Case Shapelib.ShapeType.SHPT_POLYGON, Shapelib.ShapeType.SHPT_POLYGONM
                        shapeEnt = AcadApi.CreatePolyline2DObject(m_arCoord, entParam)
                        If shapeEnt <> Nothing Then
                            shapeEnts.Add(shapeEnt)
                        End If
                    Case Shapelib.ShapeType.SHPT_POLYGONZ
                        shapeEnt = AcadApi.CreatePolyline3DObject(m_arCoord, entParam)
                        If shapeEnt <> Nothing Then
                            shapeEnts.Add(shapeEnt)
                        End If
                End Select
            Catch ex As System.Exception
                ' An exception partway through the point loop leaves the points already built in
                ' the returned collection.
                CommonModule.ErrMsgBox("CreateAcadEntity",
                                       ex.Message,
                                       My.Resources.IDS_ERR_CAPTION_RUNTIME,
                                       MessageBoxIcon.Exclamation,
                                       MessageBoxButtons.OK)
            End Try
            Return shapeEnts
        End Function

        Public Function Draw(eType As Shapelib.ShapeType,
                             entParam As AcadEntityParam) _
                         As ObjectIdCollection

            Dim shapeEnts As New DBObjectCollection
            Dim shapeEntIDs As New ObjectIdCollection
            Try
                shapeEnts = CreateAcadEntity(eType, entParam)
                ' The cast to Entity holds because CreateAcadEntity adds only Entity objects.
                For Each shapeEnt As Entity In shapeEnts
                    Dim entID As ObjectId = AcadApi.AddObject2DB(shapeEnt)
                    ' Null ids are skipped, so the result can hold fewer ids than there were
                    ' entities.
                    If entID.IsNull = False Then
                        shapeEntIDs.Add(entID)
                    End If
                Next
            Catch ex As System.Exception
                CommonModule.ErrMsgBox("Draw",
                                       ex.Message,
                                       My.Resources.IDS_ERR_CAPTION_RUNTIME,
                                       MessageBoxIcon.Exclamation,
                                       MessageBoxButtons.OK)
            End Try
            ' Empty when nothing was drawn or an error occurred before the first add.
            Return shapeEntIDs
        End Function


    End Class
End Namespace
