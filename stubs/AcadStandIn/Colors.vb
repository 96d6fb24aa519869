' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.Colors.
' An indexed colour (ACI 1-255, 0 = ByBlock, 256 = ByLayer) with its screen colour.

Namespace Autodesk.AutoCAD.Colors

    ''' <summary>How a colour is given. The numbers are the drawing format's colour methods.</summary>
    Public Enum ColorMethod
        ByLayer = &HC0
        ByBlock = &HC1
        ByColor = &HC2
        ByAci = &HC3
        ByPen = &HC4
        Foreground = &HC5
        LayerOff = &HC6
        LayerFrozen = &HC7
        None = &HC8
    End Enum

    ''' <summary>
    ''' An indexed colour. FromColorIndex(ByAci, 256) and FromColorIndex(ByLayer, n) give ByLayer
    ''' (index 256); FromColorIndex(ByAci, 0) and FromColorIndex(ByBlock, n) give ByBlock (index 0).
    ''' </summary>
    Public NotInheritable Class Color
        Private ReadOnly m_method As ColorMethod
        Private ReadOnly m_index As Short

        Private Sub New(ByVal method As ColorMethod, ByVal index As Short)
            m_method = method
            m_index = index
        End Sub

        ''' <summary>
        ''' The colour for an ACI index. Throws a runtime exception (InvalidInput) for an index
        ''' outside 0-256 with ByAci.
        ''' </summary>
        Public Shared Function FromColorIndex(ByVal colorMethod As ColorMethod, ByVal colorIndex As Short) As Color
            Select Case colorMethod
                Case ColorMethod.ByLayer
                    Return New Color(ColorMethod.ByLayer, 256)
                Case ColorMethod.ByBlock
                    Return New Color(ColorMethod.ByBlock, 0)
                Case ColorMethod.ByAci, ColorMethod.ByColor, ColorMethod.ByPen, ColorMethod.Foreground
                    If colorIndex < 0 OrElse colorIndex > 256 Then
                        Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput: colour index " & colorIndex)
                    End If
                    If colorIndex = 256 Then Return New Color(ColorMethod.ByLayer, 256)
                    If colorIndex = 0 Then Return New Color(ColorMethod.ByBlock, 0)
                    Return New Color(ColorMethod.ByAci, colorIndex)
                Case Else
                    Return New Color(colorMethod, colorIndex)
            End Select
        End Function

        Public ReadOnly Property ColorMethod() As ColorMethod
            Get
                Return m_method
            End Get
        End Property

        Public ReadOnly Property ColorIndex() As Short
            Get
                Return m_index
            End Get
        End Property

        Public ReadOnly Property IsByLayer() As Boolean
            Get
                Return m_method = ColorMethod.ByLayer
            End Get
        End Property

        Public ReadOnly Property IsByBlock() As Boolean
            Get
                Return m_method = ColorMethod.ByBlock
            End Get
        End Property

        Public ReadOnly Property IsByAci() As Boolean
            Get
                Return m_method = ColorMethod.ByAci
            End Get
        End Property

        ''' <summary>
        ''' The screen colour. 1-9 are the standard colours; 10-249 run through 24 hues in steps of
        ''' 15 degrees (ten entries per hue: even = full, odd = pale, darker in pairs); 250-255 are
        ''' greys. ByLayer and ByBlock show as white.
        ''' </summary>
        Public ReadOnly Property ColorValue() As System.Drawing.Color
            Get
                Return AciToRgb(m_index)
            End Get
        End Property

        Public Function Clone() As Object
            Return New Color(m_method, m_index)
        End Function

        ''' <summary>"BYLAYER", "BYBLOCK" or the index, e.g. "1".</summary>
        Public Overrides Function ToString() As String
            If IsByLayer Then Return "BYLAYER"
            If IsByBlock Then Return "BYBLOCK"
            Return m_index.ToString()
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim c As Color = TryCast(obj, Color)
            Return c IsNot Nothing AndAlso c.m_method = m_method AndAlso c.m_index = m_index
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return CInt(m_method) * 1000 + m_index
        End Function

        Private Shared Function AciToRgb(ByVal index As Integer) As System.Drawing.Color
            Select Case index
                Case 1 : Return System.Drawing.Color.FromArgb(255, 0, 0)
                Case 2 : Return System.Drawing.Color.FromArgb(255, 255, 0)
                Case 3 : Return System.Drawing.Color.FromArgb(0, 255, 0)
                Case 4 : Return System.Drawing.Color.FromArgb(0, 255, 255)
                Case 5 : Return System.Drawing.Color.FromArgb(0, 0, 255)
                Case 6 : Return System.Drawing.Color.FromArgb(255, 0, 255)
                Case 8 : Return System.Drawing.Color.FromArgb(128, 128, 128)
                Case 9 : Return System.Drawing.Color.FromArgb(192, 192, 192)
                ' Indices 10-249 are worked out here from hue, saturation and value, whereas the
                ' host reads them from its fixed 256-entry colour table, so a channel may differ
                ' slightly. For example, index 11 gives hue 0, v 1.0 and s 0.5, so g and b are 0.5
                ' × 255 = 127.5, which CInt rounds to 128, giving (255,128,128).
                Case 10 To 249
                    Dim hue As Double = ((index \ 10) - 1) * 15.0
                    Dim digit As Integer = index Mod 10
                    Dim values() As Double = {1.0, 0.65, 0.5, 0.3, 0.15}
                    Dim v As Double = values(digit \ 2)
                    Dim s As Double = If(digit Mod 2 = 0, 1.0, 0.5)
                    Return HsvToRgb(hue, s, v)
                Case 250 To 255
                    Dim g As Integer = CInt(51 + (index - 250) * 40.8)
                    Return System.Drawing.Color.FromArgb(g, g, g)
                Case Else
                    Return System.Drawing.Color.FromArgb(255, 255, 255)
            End Select
        End Function

        Private Shared Function HsvToRgb(ByVal h As Double, ByVal s As Double, ByVal v As Double) As System.Drawing.Color
            Dim c As Double = v * s
            Dim x As Double = c * (1 - Math.Abs((h / 60.0) Mod 2 - 1))
            Dim m As Double = v - c
            Dim r, g, b As Double
            Select Case CInt(Math.Floor(h / 60.0)) Mod 6
                Case 0 : r = c : g = x : b = 0
                Case 1 : r = x : g = c : b = 0
                Case 2 : r = 0 : g = c : b = x
                Case 3 : r = 0 : g = x : b = c
                Case 4 : r = x : g = 0 : b = c
                Case Else : r = c : g = 0 : b = x
            End Select
            Return System.Drawing.Color.FromArgb(CInt((r + m) * 255), CInt((g + m) * 255), CInt((b + m) * 255))
        End Function
    End Class

End Namespace
