' Holds a set of drawing properties (layer, colour, linetype name and scale, lineweight) and
' stamps them onto an AutoCAD entity in SetParam. The constructor's defaults put an entity on the
' current layer, following its layer's colour and lineweight, with the current linetype at scale
' 1.0. Set the properties before calling SetParam, which reads the working database on every call.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Namespace Acadlib

Public Class AcadEntityParam
    Private m_oLayerProperty As LayerMinimumProperty
    Private m_oColor As Color
    Private m_szLTName As String
    Private m_dLTScale As Double
    Private m_eLWeight As LineWeight

#Region "Properties"

    Public Sub New()
        m_oLayerProperty = Nothing
        ' ACI index 256 is ByLayer, so the entity takes its colour from its layer unless another
        ' colour is set.
        m_oColor = Color.FromColorIndex(ColorMethod.ByAci, 256)
        m_szLTName = ""
        m_dLTScale = 1.0
        m_eLWeight = LineWeight.ByLayer
    End Sub

    Public Property layerProperty() As LayerMinimumProperty
        Get
            layerProperty = m_oLayerProperty
        End Get
        Set(ByVal Value As LayerMinimumProperty)
            m_oLayerProperty = Value
        End Set
    End Property

    Public Property color() As Color
        Get
            color = m_oColor
        End Get
        Set(ByVal Value As Color)
            m_oColor = Value
        End Set
    End Property

    Public Property ltname() As String
        Get
            ltname = m_szLTName
        End Get
        Set(ByVal Value As String)
            m_szLTName = Value
        End Set
    End Property

    Public Property ltscale() As Double
        Get
            ltscale = m_dLTScale
        End Get
        Set(ByVal Value As Double)
            m_dLTScale = Value
        End Set
    End Property

    Public Property lweight() As LineWeight
        Get
            lweight = m_eLWeight
        End Get
        Set(ByVal Value As LineWeight)
            m_eLWeight = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Always moves the entity to the current layer first, so a Nothing layerProperty or one with
    ''' an empty name leaves it there; otherwise CreateLayer gets the entity's layer id together
    ''' with the layer property. Linetype falls back to the current linetype when no name is set,
    ''' while scale and lineweight are always applied.
    ''' </summary>
    Public Sub SetParam(ByRef ent As Entity)
        Dim database As Database = HostApplicationServices.WorkingDatabase

        ' Set layer
        ent.LayerId = database.Clayer
        If Not (m_oLayerProperty Is Nothing) Then
            If Not String.IsNullOrEmpty(m_oLayerProperty.layername) Then
                CreateLayer(ent.LayerId, m_oLayerProperty)
            End If
        End If

        ' set color
        ent.Color = m_oColor

        ' set linetype
        If Not String.IsNullOrEmpty(m_szLTName) Then
            CreateLinetype(ent.LinetypeId, m_szLTName, "acad.lin")
        Else
            database = HostApplicationServices.WorkingDatabase
            ent.LinetypeId = database.Celtype
        End If
        ent.LinetypeScale = m_dLTScale

        ' set lineweight
        ent.LineWeight = m_eLWeight
    End Sub

End Class

End Namespace
