' Describes a layer by name, colour, linetype id, lineweight, lock and frozen state. It fills
' itself either from a layer in the drawing or from the Windows registry, and it can write itself
' back to the registry. Construction by name always goes through LoadPropertyFromLayername, which
' falls back to fixed defaults when GetLayerInfo reports failure. There are two registry layouts:
' one uses fixed value names in an open RegistryKey, and the other uses a key path with value
' names that can carry an identifier prefix, so several layers can share one key. Lock and frozen
' are stored as 1 or 0, and colour as a method plus an ACI index.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports norroTec.SYVAVIA.WelviDorlib

Namespace Acadlib

Public Class LayerMinimumProperty
    Private m_szLayername As String
    Private m_oColor As Color
    ''' <summary>
    ''' The linetype is held as an object id in the drawing, not as a name; ltypename and the
    ''' registry methods turn it into a name when needed.
    ''' </summary>
    Private m_oLTypeId As ObjectId
    Private m_eLWeight As LineWeight
    Private m_bLock As Boolean
    Private m_bFrozen As Boolean

#Region "Properties"

    ''' <summary>
    ''' An empty default name still runs the layer lookup, so a new instance gets either the named
    ''' layer's settings or the fixed defaults from LoadPropertyFromLayername.
    ''' </summary>
    Public Sub New(Optional ByVal layerName As String = "")
        LoadPropertyFromLayername(layerName)
    End Sub

    ''' <summary>
    ''' Copies each of the six field values from src, which must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal src As LayerMinimumProperty)
        m_szLayername = src.layername
        m_oColor = src.color
        m_oLTypeId = src.ltypeId
        m_eLWeight = src.lweight
        m_bLock = src.lock
        m_bFrozen = src.frozen
    End Sub

    Public Property layername() As String
        Get
            layername = m_szLayername
        End Get
        Set(ByVal value As String)
            m_szLayername = value
        End Set
    End Property

    Public Property color() As Color
        Get
            color = m_oColor
        End Get
        Set(ByVal value As Color)
            m_oColor = value
        End Set
    End Property

    Public Property ltypeId() As ObjectId
        Get
            ltypeId = m_oLTypeId
        End Get
        Set(ByVal value As ObjectId)
            m_oLTypeId = value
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

    Public Property lock() As Boolean
        Get
            lock = m_bLock
        End Get
        Set(ByVal value As Boolean)
            m_bLock = value
        End Set
    End Property

    Public Property frozen() As Boolean
        Get
            frozen = m_bFrozen
        End Get
        Set(ByVal value As Boolean)
            m_bFrozen = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the linetype name for display, with "?" standing in when no linetype id is set or
    ''' when GetLTypeName gives an empty name.
    ''' </summary>
    Public Function ltypename() As String
        Dim szLTypeName As String = String.Empty

        If Not m_oLTypeId.IsNull Then
            szLTypeName = GetLTypeName(m_oLTypeId)
        End If

        If String.IsNullOrEmpty(szLTypeName) Then
            szLTypeName = "?"
        End If

        ltypename = szLTypeName

    End Function

    ''' <summary>
    ''' Follows the same pattern as ltypename: returns the string from GetLWeightString, or "?" when
    ''' that string is empty.
    ''' </summary>
    Public Function lweightname() As String
        Dim szLWName As String = String.Empty

        szLWName = GetLWeightString(m_eLWeight)

        If String.IsNullOrEmpty(szLWName) Then
            szLWName = "?"
        End If

        lweightname = szLWName

    End Function
#End Region

#Region "Methods"
    ''' <summary>
    ''' Stores the name first, then calls GetLayerInfo for that name, passing the fields themselves
    ''' as its arguments; the layer id passed alongside them is not kept. If GetLayerInfo returns
    ''' False, every field except the name is reset: ACI colour 7, the linetype named by the
    ''' default-linetype resource, the default lineweight, unlocked and unfrozen.
    ''' </summary>
    Public Sub LoadPropertyFromLayername(ByVal szLayername As String)
        Dim idLayer As ObjectId

        layername = szLayername
        If GetLayerInfo(idLayer, m_oColor, m_oLTypeId, m_eLWeight, m_bLock, m_bFrozen, layername) = False Then
            color = Color.FromColorIndex(ColorMethod.ByAci, 7)
            ltypeId = GetLTypeId(My.Resources.IDS_DEFAULT_LTYPE_NAME)
            lweight = LineWeight.ByLineWeightDefault
            lock = False
            frozen = False
        End If
    End Sub

    ''' <summary>
    ''' Reads back the value names that RegSave(RegistryKey) writes under the same open key. Missing
    ''' values fall back to the ACI method, colour index 7, unlocked and unfrozen. A missing or
    ''' empty linetype or lineweight entry leaves the current linetype id or lineweight unchanged
    ''' instead of resetting it.
    ''' </summary>
    Public Sub RegLoad(ByVal regKey As Microsoft.Win32.RegistryKey)
        Dim iValue As Integer
        Dim szValue As String

        Try
            m_szLayername = CStr(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_NAME, Nothing))

            iValue = CInt(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_COLORMETHOD, ColorMethod.ByAci))
            Dim iColor As Integer = CInt(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_COLOR, 7))
            ' A true colour is stored as ByColor with its index only, and FromColorIndex takes no
            ' ByColor, so it loads back as that ACI index.
            If iValue = ColorMethod.ByColor Then iValue = ColorMethod.ByAci
            m_oColor = Color.FromColorIndex(iValue, CShort(iColor))

            szValue = CStr(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_LTYPE, Nothing))
            If Not String.IsNullOrEmpty(szValue) Then
                ' The field is passed to CreateLinetype along with the stored name and acad.lin,
                ' the same call SetParam makes for entities.
                CreateLinetype(m_oLTypeId, szValue, "acad.lin")
            End If

            szValue = CStr(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_LWIDTH, Nothing))
            If Not String.IsNullOrEmpty(szValue) Then
                m_eLWeight = GetLWeight(szValue)
            End If

            iValue = CInt(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_LOCK, 0))
            ' Any nonzero stored value counts as locked, which matches the 1 that RegSave writes.
            If iValue = 0 Then
                m_bLock = False
            Else
                m_bLock = True
            End If

            iValue = CInt(regKey.GetValue(My.Resources.IDS_REG_ENTRY_LAYER_FROZEN, 0))
            If iValue = 0 Then
                m_bFrozen = False
            Else
                m_bFrozen = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMsgBox("LayerMinimumProperty.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' In this key-path variant, szKey is a full registry key name. Each value name is the base
    ''' entry name, or szIdentifier plus a space plus that name when szIdentifier is not empty. For
    ''' example, with identifier "A" the layer name is read from "A " followed by the layer-name
    ''' entry.
    ''' </summary>
    Public Sub RegLoad(ByVal szKey As String, ByVal szIdentifier As String)
        Dim iValue As Integer
        Dim szValue As String = String.Empty
        Dim szRegIdentifier As String

        Try
            ' Nothing is read unless the subkey named by IDS_REG_KEY2 exists under the current
            ' user; without it, every field keeps its prior value.
            If My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2) Is Nothing Then
                Exit Sub
            End If

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_NAME
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_NAME
            End If
            ' Registry.GetValue returns the supplied default when the value is missing, but
            ' Nothing when szKey itself does not exist. In that case CStr gives Nothing and the
            ' CInt reads below give 0.
            m_szLayername = CStr(My.Computer.Registry.GetValue(szKey, szRegIdentifier, String.Empty))

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_COLORMETHOD
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_COLORMETHOD
            End If
            ' With ColorMethod.ByAci as the default, a missing method entry yields an ACI colour,
            ' and a missing colour entry yields index 7.
            iValue = CInt(My.Computer.Registry.GetValue(szKey, szRegIdentifier, ColorMethod.ByAci))

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_COLOR
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_COLOR
            End If
            Dim iColor As Integer = CInt(My.Computer.Registry.GetValue(szKey, szRegIdentifier, 7))
            ' This is the same ByColor-to-ByAci remapping as in the RegistryKey overload, applied
            ' to colours saved by the matching RegSave.
            If iValue = ColorMethod.ByColor Then iValue = ColorMethod.ByAci
            m_oColor = Color.FromColorIndex(iValue, CShort(iColor))

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_LTYPE
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_LTYPE
            End If
            szValue = CStr(My.Computer.Registry.GetValue(szKey, szRegIdentifier, Nothing))
            If Not String.IsNullOrEmpty(szValue) Then
                CreateLinetype(m_oLTypeId, szValue, "acad.lin")
            End If

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_LWIDTH
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_LWIDTH
            End If
            szValue = CStr(My.Computer.Registry.GetValue(szKey, szRegIdentifier, Nothing))
            If Not String.IsNullOrEmpty(szValue) Then
                m_eLWeight = GetLWeight(szValue)
            End If

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_LOCK
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_LOCK
            End If
            iValue = CInt(My.Computer.Registry.GetValue(szKey, szRegIdentifier, 0))
            If iValue = 0 Then
                m_bLock = False
            Else
                m_bLock = True
            End If

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_FROZEN
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_FROZEN
            End If
            iValue = CInt(My.Computer.Registry.GetValue(szKey, szRegIdentifier, 0))
            If iValue = 0 Then
                m_bFrozen = False
            Else
                m_bFrozen = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMsgBox("LayerMinimumProperty.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
        Finally
            My.Computer.Registry.CurrentUser.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes every field under fixed value names into the open key, so RegLoad(RegistryKey) can
    ''' read them back; the key must be opened writable. Colour goes out as the method's integer and
    ''' the ACI index, linetype as its name, lineweight as its string, and lock and frozen as 1 or
    ''' 0.
    ''' </summary>
    Public Sub RegSave(ByVal regKey As Microsoft.Win32.RegistryKey)
        Dim iValue As Integer
        Dim szValue As String

        Try
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_NAME, m_szLayername)

            iValue = CInt(m_oColor.ColorMethod)
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_COLORMETHOD, iValue)
            ' Only the index is kept, not the RGB components, which is why a true colour reloads
            ' as an ACI colour.
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_COLOR, m_oColor.ColorIndex)

            szValue = GetLTypeName(m_oLTypeId)
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_LTYPE, szValue)

            szValue = GetLWeightString(m_eLWeight)
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_LWIDTH, szValue)

            If m_bLock = True Then
                iValue = 1
            Else
                iValue = 0
            End If
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_LOCK, iValue)

            If m_bFrozen = True Then
                iValue = 1
            Else
                iValue = 0
            End If
            regKey.SetValue(My.Resources.IDS_REG_ENTRY_LAYER_FROZEN, iValue)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMsgBox("LayerMinimumProperty.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Counterpart of RegLoad(szKey, szIdentifier), using the same identifier-prefixed value names.
    ''' An empty layer name, linetype name or lineweight string is not written, so any value stored
    ''' earlier under that name stays in the registry and is read back by RegLoad. Registry.SetValue
    ''' creates szKey if it does not exist yet.
    ''' </summary>
    Public Sub RegSave(ByVal szKey As String, ByVal szIdentifier As String)
        Dim iValue As Integer
        Dim szValue As String
        Dim szRegIdentifier As String

        Try
            If Not String.IsNullOrEmpty(m_szLayername) Then
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_NAME
                Else
                    szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_NAME
                End If
                My.Computer.Registry.SetValue(szKey, szRegIdentifier, m_szLayername)
            End If

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_COLORMETHOD
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_COLORMETHOD
            End If
            iValue = CInt(m_oColor.ColorMethod)
            My.Computer.Registry.SetValue(szKey, szRegIdentifier, iValue)

            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_COLOR
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_COLOR
            End If
            My.Computer.Registry.SetValue(szKey, szRegIdentifier, m_oColor.ColorIndex)

            szValue = GetLTypeName(m_oLTypeId)
            If Not String.IsNullOrEmpty(szValue) Then
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_LTYPE
                Else
                    szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_LTYPE
                End If
                My.Computer.Registry.SetValue(szKey, szRegIdentifier, szValue)
            End If

            szValue = GetLWeightString(m_eLWeight)
            ' The lineweight is stored in its string form, which RegLoad turns back into a
            ' LineWeight through GetLWeight.
            If Not String.IsNullOrEmpty(szValue) Then
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_LWIDTH
                Else
                    szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_LWIDTH
                End If
                My.Computer.Registry.SetValue(szKey, szRegIdentifier, szValue)
            End If

            If m_bLock = True Then
                iValue = 1
            Else
                iValue = 0
            End If
            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_LOCK
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_LOCK
            End If
            My.Computer.Registry.SetValue(szKey, szRegIdentifier, iValue)

            If m_bFrozen = True Then
                iValue = 1
            Else
                iValue = 0
            End If
            If Not String.IsNullOrEmpty(szIdentifier) Then
                szRegIdentifier = szIdentifier & " " & My.Resources.IDS_REG_ENTRY_LAYER_FROZEN
            Else
                szRegIdentifier = My.Resources.IDS_REG_ENTRY_LAYER_FROZEN
            End If
            My.Computer.Registry.SetValue(szKey, szRegIdentifier, iValue)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMsgBox("LayerMinimumProperty.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
        End Try
    End Sub
#End Region

End Class

''' <summary>
''' シェープのレイヤ設定：0=作成、1=メニュー指定のレイヤ、2=式に従う
''' </summary>
Public Enum LAYERSETTING_STATUS
    LROP_CURRENT_XLS = 1
    LROP_CUSTOM = 2
End Enum

''' <summary>
''' シェープの色設定：0=シェープデータ、1=メニュー指定の色、2=式に従う
''' </summary>
Public Enum COLORSETTING_STATUS
    COL_CURRENT_XLS = 1
    COL_CUSTOM = 2
End Enum

End Namespace
