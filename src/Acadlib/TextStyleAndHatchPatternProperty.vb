' Holds the text settings that the program keeps per use: style name, height, colour and
' horizontal and vertical justification. It also holds a simple name and description pair for a
' hatch pattern. The text settings first take their values from the named text style through
' AcadApi.GetTextStyleInfo. RegLoad can then override them from the current user's registry, and
' RegSave writes them back, each under an entry name that an optional identifier prefixes.
' GetAlignString turns the two justification modes into a localized label, and the nine labels are
' also kept in a list for pickers.
Imports System
Imports System.Math
Imports System.Collections.Specialized

Imports System.Windows.Forms

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Colors

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports norroTec.SYVAVIA.WelviDorlib

Namespace Acadlib
    ''' <summary>
    ''' Default colour and justification are ACI 7 with TextCenter and TextVerticalMid.
    ''' LoadPropertyFromStylename and RegLoad both fall back to these values, so a fresh object and
    ''' one with empty registry entries agree.
    ''' </summary>
    Public Class TextStyleMinimumProperty
        Public Sub New()
            ' The nine labels go in row order top, middle, bottom, and left, centre, right within
            ' each row. The index is row * 3 + column, so index 4 is the middle-centre label and
            ' index 8 is bottom-right.
            m_arAlignString = New StringCollection()
            m_arAlignString.Add(My.Resources.IDS_ALIGN_TL)
            m_arAlignString.Add(My.Resources.IDS_ALIGN_TC)
            m_arAlignString.Add(My.Resources.IDS_ALIGN_TR)

            m_arAlignString.Add(My.Resources.IDS_ALIGN_ML)
            m_arAlignString.Add(My.Resources.IDS_ALIGN_MC)
            m_arAlignString.Add(My.Resources.IDS_ALIGN_MR)

            m_arAlignString.Add(My.Resources.IDS_ALIGN_BL)
            m_arAlignString.Add(My.Resources.IDS_ALIGN_BC)
            m_arAlignString.Add(My.Resources.IDS_ALIGN_BR)

            ' The style name must be set before the load, because LoadPropertyFromStylename looks
            ' up the height by this name.
            m_szTextStylename = "Standard"
            LoadPropertyFromStylename()
        End Sub

        ''' <summary>
        ''' Copies the values without querying the drawing again. The label collection is a
        ''' reference type, so both objects share one StringCollection, and a change to one list
        ''' shows in the other.
        ''' </summary>
        Public Sub New(ByVal src As TextStyleMinimumProperty)
            m_szTextStylename = src.stylename
            m_dTextHeight = src.height
            m_oColor = src.color
            m_eHorizontalMode = src.horizontalmode
            m_eVerticalMode = src.verticalmode
            m_arAlignString = src.alignStrings
        End Sub

        Public Property stylename() As String
            Get
                stylename = m_szTextStylename
            End Get
            Set(ByVal Value As String)
                m_szTextStylename = Value
            End Set
        End Property

        Public Property height() As Double
            Get
                height = m_dTextHeight
            End Get
            Set(ByVal Value As Double)
                m_dTextHeight = Value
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

        Public Property horizontalmode() As TextHorizontalMode
            Get
                horizontalmode = m_eHorizontalMode
            End Get
            Set(ByVal Value As TextHorizontalMode)
                m_eHorizontalMode = Value
            End Set
        End Property

        Public Property verticalmode() As TextVerticalMode
            Get
                verticalmode = m_eVerticalMode
            End Get
            Set(ByVal Value As TextVerticalMode)
                m_eVerticalMode = Value
            End Set
        End Property

        Public ReadOnly Property alignStrings() As StringCollection
            Get
                alignStrings = m_arAlignString
            End Get
        End Property


        ''' <summary>
        ''' Resets the colour and both justification modes every time it runs. Calling it after
        ''' RegLoad therefore discards the loaded colour and alignment, and keeps only the name and
        ''' a fresh height.
        ''' </summary>
        Public Sub LoadPropertyFromStylename()
            m_oColor = Color.FromColorIndex(ColorMethod.ByAci, 7)
            m_eHorizontalMode = TextHorizontalMode.TextCenter
            m_eVerticalMode = TextVerticalMode.TextVerticalMid

            Dim xFontId As ObjectId
            Dim xFontWidthScale, xFontObliquingAngle As Double
            ' m_dTextHeight is passed so the lookup can supply the style's height. The font id,
            ' obliquing angle and width scale it returns are not used. When the lookup reports
            ' failure, the height falls back to 1.0 so the text still has a usable size.
            If Not AcadApi.GetTextStyleInfo(xFontId, m_dTextHeight, xFontObliquingAngle, xFontWidthScale, m_szTextStylename) Then
                m_dTextHeight = 1.0
            End If
        End Sub

        ''' <summary>
        ''' TextAlign and TextFit are tested first, so they win whatever the vertical mode is. Plain
        ''' C, M and R labels only match the TextBase baseline. Any pair not listed gives
        ''' String.Empty, including TextLeft with TextBase. For example, TextRight with TextBottom
        ''' gives the BR label, and TextCenter with TextVerticalMid gives MC.
        ''' </summary>
        Public Function GetAlignString() As String
            GetAlignString = String.Empty

            If m_eHorizontalMode = TextHorizontalMode.TextAlign Then
                GetAlignString = My.Resources.IDS_ALIGN_A
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextFit Then
                GetAlignString = My.Resources.IDS_ALIGN_F
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextCenter And m_eVerticalMode = TextVerticalMode.TextBase Then
                GetAlignString = My.Resources.IDS_ALIGN_C
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextMid And m_eVerticalMode = TextVerticalMode.TextBase Then
                GetAlignString = My.Resources.IDS_ALIGN_M
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextRight And m_eVerticalMode = TextVerticalMode.TextBase Then
                GetAlignString = My.Resources.IDS_ALIGN_R

            ElseIf m_eHorizontalMode = TextHorizontalMode.TextLeft And m_eVerticalMode = TextVerticalMode.TextTop Then
                GetAlignString = My.Resources.IDS_ALIGN_TL
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextCenter And m_eVerticalMode = TextVerticalMode.TextTop Then
                GetAlignString = My.Resources.IDS_ALIGN_TC
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextRight And m_eVerticalMode = TextVerticalMode.TextTop Then
                GetAlignString = My.Resources.IDS_ALIGN_TR

            ElseIf m_eHorizontalMode = TextHorizontalMode.TextLeft And m_eVerticalMode = TextVerticalMode.TextVerticalMid Then
                GetAlignString = My.Resources.IDS_ALIGN_ML
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextCenter And m_eVerticalMode = TextVerticalMode.TextVerticalMid Then
                GetAlignString = My.Resources.IDS_ALIGN_MC
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextRight And m_eVerticalMode = TextVerticalMode.TextVerticalMid Then
                GetAlignString = My.Resources.IDS_ALIGN_MR

            ElseIf m_eHorizontalMode = TextHorizontalMode.TextLeft And m_eVerticalMode = TextVerticalMode.TextBottom Then
                GetAlignString = My.Resources.IDS_ALIGN_BL
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextCenter And m_eVerticalMode = TextVerticalMode.TextBottom Then
                GetAlignString = My.Resources.IDS_ALIGN_BC
            ElseIf m_eHorizontalMode = TextHorizontalMode.TextRight And m_eVerticalMode = TextVerticalMode.TextBottom Then
                GetAlignString = My.Resources.IDS_ALIGN_BR
            End If
        End Function

        ''' <summary>
        ''' Reads each setting from the full key path szKey. If szIdentifier is given, each entry is
        ''' named "identifier entryname", otherwise just the entry name. The same naming lets
        ''' several setting sets share one key.
        ''' </summary>
        Public Sub RegLoad(ByVal szKey As String, ByVal szIdentifier As String)
            Try
                Dim keyIO As Microsoft.Win32.RegistryKey
                Dim szEntry As String
                Dim nColorMethod, nColorIndex As Integer
                ' The sub-key is opened only to test that it exists. If it is absent, the method
                ' returns early and keeps every current value.
                keyIO = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                If keyIO Is Nothing Then Exit Sub
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_NAME
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_NAME
                End If
                ' A missing entry keeps the current style name.
                m_szTextStylename = CStr(My.Computer.Registry.GetValue(szKey, szEntry, m_szTextStylename))

                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HEIGHT
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HEIGHT
                End If
                ' A missing height entry keeps the current height, the style's by default.
                m_dTextHeight = CDbl(My.Computer.Registry.GetValue(szKey, szEntry, m_dTextHeight))
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLORMETHOD
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLORMETHOD
                End If
                ' Missing colour entries default to ByAci and index 7, the same values
                ' LoadPropertyFromStylename uses.
                nColorMethod = CInt(My.Computer.Registry.GetValue(szKey, szEntry, ColorMethod.ByAci))
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLOR
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLOR
                End If
                nColorIndex = CInt(My.Computer.Registry.GetValue(szKey, szEntry, 7))
                ' A true colour is stored as ByColor with its index only; it loads as that ACI index.
                If nColorMethod = ColorMethod.ByColor Then nColorMethod = ColorMethod.ByAci
                m_oColor = Color.FromColorIndex(CType(nColorMethod, ColorMethod), CShort(nColorIndex))
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HORIZONTAL_MODE
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HORIZONTAL_MODE
                End If
                ' The modes are stored as integers and cast straight back to the enum types.
                ' Missing entries fall back to centre/middle justification.
                m_eHorizontalMode = CType(CInt(My.Computer.Registry.GetValue(szKey, szEntry, TextHorizontalMode.TextCenter)), TextHorizontalMode)
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_VERTICAL_MODE
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_VERTICAL_MODE
                End If
                m_eVerticalMode = CType(CInt(My.Computer.Registry.GetValue(szKey, szEntry, TextVerticalMode.TextVerticalMid)), TextVerticalMode)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMsgBox("TextStyleMinimumProperty.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Finally
                My.Computer.Registry.CurrentUser.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Writes the settings under the same entry names that RegLoad reads, so one szIdentifier
        ''' pairs a save with its later load.
        ''' </summary>
        Public Sub RegSave(ByVal szKey As String, ByVal szIdentifier As String)
            Try
                Dim szEntry As String
                ' An empty style name is not written, so the name stored earlier stays in the
                ' registry.
                If Not String.IsNullOrEmpty(m_szTextStylename) Then
                    If Not String.IsNullOrEmpty(szIdentifier) Then
                        szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_NAME
                    Else
                        szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_NAME
                    End If
                    My.Computer.Registry.SetValue(szKey, szEntry, m_szTextStylename)
                End If
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HEIGHT
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HEIGHT
                End If
                ' A Double is not a registry integer type, so it is stored in its string form, and
                ' RegLoad converts it back with CDbl.
                My.Computer.Registry.SetValue(szKey, szEntry, m_dTextHeight)
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLORMETHOD
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLORMETHOD
                End If
                ' The colour method and the justification modes are cast to Integer so they are
                ' stored as DWORD values that RegLoad can read with CInt.
                My.Computer.Registry.SetValue(szKey, szEntry, CInt(m_oColor.ColorMethod))
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLOR
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_COLOR
                End If
                My.Computer.Registry.SetValue(szKey, szEntry, m_oColor.ColorIndex)
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HORIZONTAL_MODE
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_HORIZONTAL_MODE
                End If
                My.Computer.Registry.SetValue(szKey, szEntry, CInt(m_eHorizontalMode))
                If Not String.IsNullOrEmpty(szIdentifier) Then
                    szEntry = szIdentifier + " " + My.Resources.IDS_REG_ENTRY_TEXT_STYLE_VERTICAL_MODE
                Else
                    szEntry = My.Resources.IDS_REG_ENTRY_TEXT_STYLE_VERTICAL_MODE
                End If
                My.Computer.Registry.SetValue(szKey, szEntry, CInt(m_eVerticalMode))
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMsgBox("TextStyleMinimumProperty.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
                    MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        Private m_szTextStylename As String
        Private m_dTextHeight As Double
        Private m_oColor As Color
        Private m_eHorizontalMode As TextHorizontalMode
        Private m_eVerticalMode As TextVerticalMode
        Private m_arAlignString As StringCollection
    End Class

    ''' <summary>
    ''' Holds a hatch pattern name and its description with no behaviour of its own. Both strings
    ''' are Nothing until they are set.
    ''' </summary>
    Public Class HatchPatternMinimumProperty
        Public Property name() As String
            Get
                Return m_szHatchName
            End Get
            Set(ByVal Value As String)
                m_szHatchName = Value
            End Set
        End Property
        Public Property description() As String
            Get
                Return m_szDescription
            End Get
            Set(ByVal Value As String)
                m_szDescription = Value
            End Set
        End Property

        Private m_szHatchName As String
        Private m_szDescription As String
    End Class

End Namespace
