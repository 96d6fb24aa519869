' Holds one colour rule for shapefile attribute values: a DBF field, an AutoCAD colour, a low and
' a high bound kept as text, and two comparison codes. ExpValue uses the field's type to choose an
' integer, decimal or string comparison, and GetColor returns the rule's colour when a value
' matches and colour index 256 otherwise. Either RegLoad/RegSave pair persists the rule under the
' same six registry value names: one pair takes an open key, the other a key path plus an
' identifier. The registry, matching and formatting routines catch their own exceptions, report
' them through ErrMsgBox and then return their default result.
Imports Autodesk.AutoCAD.Colors
Imports norroTec.SYVAVIA.WelviDorlib.CommonModule


Namespace NorroTec

    Public Class ShapeColorExpression
        ''' <summary>
        ''' Its field.type chooses the comparison kind in ExpValue, and its field.name is the label
        ''' in GetExpString; when it is Nothing, both of those routines fall into their catch.
        ''' </summary>
        Private m_oFieldData As Shapelib.DBFFieldData
        Private m_oColor As Color
        Private m_szLowValue As String
        ''' <summary>
        ''' Lower-bound code: 0 means low &lt; value and 1 means low &lt;= value; any other number,
        ''' including the -1 set by the parameterless constructor, means equality with low, and the
        ''' high bound is then ignored.
        ''' </summary>
        Private m_nExp1 As Integer
        Private m_szHighValue As String
        ''' <summary>
        ''' Upper-bound code: 0 means value &lt; high and any other number means value &lt;= high;
        ''' it is only consulted when exp1 is 0 or 1.
        ''' </summary>
        Private m_nExp2 As Integer

        ''' <summary>
        ''' Colour index 256 is AutoCAD's ByLayer, the same colour GetColor returns when nothing
        ''' matches.
        ''' </summary>
        Public Sub New()
            m_oFieldData = Nothing
            m_oColor = Color.FromColorIndex(ColorMethod.ByAci, 256)
            m_szLowValue = String.Empty
            ' With -1 the rule tests equality when matching, but -1 is outside GetExpString's
            ' symbol table.
            m_nExp1 = -1
            m_szHighValue = String.Empty
            m_nExp2 = -1
        End Sub

        ''' <summary>
        ''' Only src's colour index is passed on, and SetData rebuilds it with ByAci, so the copy
        ''' always holds an ACI colour.
        ''' </summary>
        Public Sub New(src As ShapeColorExpression)
            SetData(src.fieldData, src.color.ColorIndex, src.low, src.high, src.exp1, src.exp2)
        End Sub

        ''' <summary>
        ''' The default codes 1 and 0 give the half-open range low &lt;= value &lt; high.
        ''' </summary>
        Public Sub New(fieldData As Shapelib.DBFFieldData, colorIndex As Integer, lowValue As String, highValue As String, Optional expValue1 As Integer = 1, Optional expValue2 As Integer = 0)
            SetData(fieldData, colorIndex, lowValue, highValue, expValue1, expValue2)
        End Sub

        Public Property fieldData As Shapelib.DBFFieldData
            Get
                Return m_oFieldData
            End Get
            Set(value As Shapelib.DBFFieldData)
                m_oFieldData = value
            End Set
        End Property

        Public Property color As Color
            Get
                Return m_oColor
            End Get
            Set(value As Color)
                m_oColor = value
            End Set
        End Property

        Public Property low As String
            Get
                Return m_szLowValue
            End Get
            Set(value As String)
                m_szLowValue = value
            End Set
        End Property

        Public Property exp1 As Integer
            Get
                Return m_nExp1
            End Get
            Set(value As Integer)
                m_nExp1 = value
            End Set
        End Property

        Public Property high As String
            Get
                Return m_szHighValue
            End Get
            Set(value As String)
                m_szHighValue = value
            End Set
        End Property

        Public Property exp2 As Integer
            Get
                Return m_nExp2
            End Get
            Set(value As Integer)
                m_nExp2 = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here is caught; CShort raises OverflowException for an index outside the Short
        ''' range.
        ''' </summary>
        Public Sub SetData(oFieldData As Shapelib.DBFFieldData, colorIndex As Integer, lowValue As String, highValue As String, Optional expValue1 As Integer = 1, Optional expValue2 As Integer = 0)
            Me.m_oFieldData = oFieldData
            Me.m_oColor = Color.FromColorIndex(ColorMethod.ByAci, CShort(colorIndex))
            Me.m_szLowValue = lowValue
            Me.m_nExp1 = expValue1
            Me.m_szHighValue = highValue
            Me.m_nExp2 = expValue2
        End Sub

        ''' <summary>
        ''' The key must already be open. A missing value gets its default: ByAci, index 7, exp1 1,
        ''' exp2 0, and Nothing for either bound. Fields assigned before a failing conversion keep
        ''' their new values.
        ''' </summary>
        Public Sub RegLoad(regKey As Microsoft.Win32.RegistryKey)
            Try
                Dim type As Integer = CType(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORMETHOD, ColorMethod.ByAci), Integer)
                Dim nACADIndex As Integer = CType(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORINDEX, 7), Integer)
                ' A true colour is stored as ByColor with its index only; it loads as that ACI index.
                If type = ColorMethod.ByColor Then type = ColorMethod.ByAci
                m_oColor = Color.FromColorIndex(CType(type, ColorMethod), CShort(nACADIndex))
                m_szLowValue = CType(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP_LOW, Nothing), String)
                m_nExp1 = CType(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP1, 1), Integer)
                m_szHighValue = CType(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP_HIGH, Nothing), String)
                m_nExp2 = CType(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP2, 0), Integer)
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.RegLoad", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        Public Sub RegLoad(szKey As String, szIdentifier As String)
            Try
                ' This only probes whether IDS_REG_KEY2 exists under HKEY_CURRENT_USER; if it does
                ' not, the method returns and every field stays as it was.
                Dim keyTest As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                If (keyTest Is Nothing) Then
                    Return
                End If
                keyTest.Close()

                ' Registry.GetValue needs a full key name, so szKey must begin with a root hive
                ' name.
                Dim szRegKey As String = szKey & "\\" & szIdentifier
                ' If the subkey is absent, Registry.GetValue returns Nothing instead of the
                ' default, so the defaults are given again for the method and the index.
                Dim type As Integer = CType(If(My.Computer.Registry.GetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORMETHOD, ColorMethod.ByAci), ColorMethod.ByAci), Integer)
                Dim nACADIndex As Integer = CType(If(My.Computer.Registry.GetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORINDEX, 7), 7), Integer)
                If type = ColorMethod.ByColor Then type = ColorMethod.ByAci
                m_oColor = Color.FromColorIndex(CType(type, ColorMethod), CShort(nACADIndex))
                m_szLowValue = CType(My.Computer.Registry.GetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_LOW, Nothing), String)
                m_nExp1 = CType(My.Computer.Registry.GetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP1, 1), Integer)
                m_szHighValue = CType(My.Computer.Registry.GetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_HIGH, Nothing), String)
                m_nExp2 = CType(My.Computer.Registry.GetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP2, 0), Integer)
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.RegLoad", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Finally
                ' Runs after the early Return as well as after a normal or failed load.
                My.Computer.Registry.CurrentUser.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the same six names that RegLoad reads, so a save followed by a load restores the
        ''' colour index, both bounds and both codes.
        ''' </summary>
        Public Sub RegSave(regKey As Microsoft.Win32.RegistryKey)
            Try
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORMETHOD, CType(m_oColor.ColorMethod, Integer))
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORINDEX, m_oColor.ColorIndex)
                ' A bound loaded as Nothing is written as an empty string, which SetValue takes.
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP_LOW, If(m_szLowValue, String.Empty))
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP1, m_nExp1)
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP_HIGH, If(m_szHighValue, String.Empty))
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP2, m_nExp2)
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.RegSave", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        Public Sub RegSave(szKey As String, szIdentifier As String)
            Try
                ' Registry.SetValue creates the key when it does not exist yet.
                Dim szRegKey As String = szKey & "\\" & szIdentifier

                My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORMETHOD, CType(m_oColor.ColorMethod, Integer))
                My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_ACADCOLORINDEX, m_oColor.ColorIndex)
                ' An empty bound is written as an empty string, so a value saved earlier under the
                ' key is cleared rather than read back by RegLoad.
                If (Not String.IsNullOrEmpty(m_szLowValue)) Then
                    My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_LOW, m_szLowValue)
                Else
                    My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_LOW, String.Empty)
                End If
                My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP1, m_nExp1)
                If (Not String.IsNullOrEmpty(m_szHighValue)) Then
                    My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_HIGH, m_szHighValue)
                Else
                    My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP_HIGH, String.Empty)
                End If
                My.Computer.Registry.SetValue(szRegKey, My.Resources.IDS_REG_ENTRY_EXP2, m_nExp2)
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.RegSave", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        ''' <summary>
        ''' Both the value and the low bound must parse as Long, or the result stays False. For
        ''' example, with low "10", exp1 0, high "20" and exp2 1, the value "20" passes 10 &lt; 20
        ''' and then 20 &lt;= 20, giving True; the value "10" fails 10 &lt; 10 and returns False.
        ''' </summary>
        Private Function ExpIntValue(szValue As String) As Boolean
            Dim bExp As Boolean = False

            Try
                Dim nValue1 As Long = 0
                If (Not Long.TryParse(szValue, nValue1)) Then Exit Try

                Dim nLow As Long = 0
                If (Not Long.TryParse(m_szLowValue, nLow)) Then Exit Try

                ' The high bound must parse unless exp1 asks only for equality, which never reads
                ' it. Otherwise the result is false before any comparison runs.
                Dim nHigh As Long = 0
                If (Not Long.TryParse(m_szHighValue, nHigh)) AndAlso (m_nExp1 = 0 OrElse m_nExp1 = 1) Then Exit Try

                ' A failed lower test leaves by Exit Try with False. The equality branch returns
                ' its own result at once, because equality has no upper part.
                If (m_nExp1 = 0) Then
                    If (nLow < nValue1) Then
                        bExp = True
                    Else
                        Exit Try
                    End If
                ElseIf (m_nExp1 = 1) Then
                    If (nLow <= nValue1) Then
                        bExp = True
                    Else
                        Exit Try
                    End If
                Else
                    If (nLow = nValue1) Then
                        bExp = True
                    End If
                    Exit Try
                End If

                ' The upper test replaces bExp, so the result is True only when both bounds hold.
                If (m_nExp2 = 0) Then
                    If (nValue1 < nHigh) Then
                        bExp = True
                    Else
                        bExp = False
                    End If
                Else
                    If (nValue1 <= nHigh) Then
                        bExp = True
                    Else
                        bExp = False
                    End If
                End If
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.ExpIntValue", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return bExp
        End Function

        ''' <summary>
        ''' Same structure as ExpIntValue, but with Decimal, whose TryParse follows the current
        ''' culture's decimal separator. For example, with low "0.5", exp1 1, high "1.5" and exp2 0,
        ''' the value "1.5" passes 0.5 &lt;= 1.5 but fails 1.5 &lt; 1.5, giving False.
        ''' </summary>
        Private Function ExpDoubleValue(szValue As String) As Boolean
            Dim bExp As Boolean = False

            Try
                Dim dValue1 As Decimal = 0
                If (Not Decimal.TryParse(szValue, dValue1)) Then Exit Try

                Dim dLow As Decimal = 0
                If (Not Decimal.TryParse(m_szLowValue, dLow)) Then Exit Try

                Dim dHigh As Decimal = 0
                If (Not Decimal.TryParse(m_szHighValue, dHigh)) AndAlso (m_nExp1 = 0 OrElse m_nExp1 = 1) Then Exit Try

                If (m_nExp1 = 0) Then
                    If (dLow < dValue1) Then
                        bExp = True
                    Else
                        Exit Try
                    End If
                ElseIf (m_nExp1 = 1) Then
                    If (dLow <= dValue1) Then
                        bExp = True
                    Else
                        Exit Try
                    End If
                Else
                    If (dLow = dValue1) Then
                        bExp = True
                    End If
                    Exit Try
                End If

                If (m_nExp2 = 0) Then
                    If (dValue1 < dHigh) Then
                        bExp = True
                    Else
                        bExp = False
                    End If
                Else
                    If (dValue1 <= dHigh) Then
                        bExp = True
                    Else
                        bExp = False
                    End If
                End If
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.ExpDoubleValue", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return bExp
        End Function
        ''' <summary>
        ''' Nothing is parsed here; VB's string operators compare the text under the project's
        ''' Option Compare setting and treat Nothing as an empty string. The order is by character,
        ''' so with low "1", exp1 0, high "5" and exp2 0, the value "10" gives True because "1" &lt;
        ''' "10" and "10" &lt; "5".
        ''' </summary>
        Private Function ExpStringValue(szValue As String) As Boolean
            Dim bExp As Boolean = False

            Try
                ' The same code meanings as the numeric versions: 0 is strict, 1 is inclusive,
                ' anything else is equality only.
                If (m_nExp1 = 0) Then
                    If (m_szLowValue < szValue) Then
                        bExp = True
                    Else
                        Exit Try
                    End If
                ElseIf (m_nExp1 = 1) Then
                    If (m_szLowValue <= szValue) Then
                        bExp = True
                    Else
                        Exit Try
                    End If
                Else
                    If (m_szLowValue = szValue) Then
                        bExp = True
                    End If
                    Exit Try
                End If

                If (m_nExp2 = 0) Then
                    If (szValue < m_szHighValue) Then
                        bExp = True
                    Else
                        bExp = False
                    End If
                Else
                    If (szValue <= m_szHighValue) Then
                        bExp = True
                    Else
                        bExp = False
                    End If
                End If
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.ExpStringValue", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return bExp
        End Function

        ''' <summary>
        ''' FTDouble goes to the Decimal comparison, FTInteger to the Long comparison, and every
        ''' other field type to the text comparison. A missing field data object is caught here and
        ''' gives False.
        ''' </summary>
        Public Function ExpValue(szValue As String) As Boolean
            Dim bExp As Boolean = False

            Try
                Select Case m_oFieldData.field.type
                    Case Shapelib.FieldType.FTDouble
                        bExp = ExpDoubleValue(szValue)
                    Case Shapelib.FieldType.FTInteger
                        bExp = ExpIntValue(szValue)
                    Case Else
                        bExp = ExpStringValue(szValue)
                End Select
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.ExpValue", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return bExp
        End Function

        ''' <summary>
        ''' Returns the stored Color only on a match; otherwise it returns a new ByLayer colour,
        ''' index 256, which is also the result after any caught error.
        ''' </summary>
        Public Function GetColor(szValue As String) As Color
            Dim oColor As Color = Color.FromColorIndex(ColorMethod.ByAci, 256)

            Try
                If (ExpValue(szValue)) Then
                    oColor = m_oColor
                End If
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.GetColor", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return oColor
        End Function

        ''' <summary>
        ''' Builds a display form of the rule, for example "10≦AREA＜20" for low "10", exp1 1, field
        ''' AREA, exp2 0 and high "20", or "AREA＝10" when exp1 is 2. An error returns an empty
        ''' string.
        ''' </summary>
        Public Function GetExpString() As String
            Dim szExpression As String = String.Empty

            Try
                ' Each code is an index into this array: 0 gives ＜, 1 gives ≦ and 2 gives ＝. Both
                ' codes are indexed before the branch, so exp2 must also be 0 to 2 even for an
                ' equality rule; otherwise IndexOutOfRangeException is reported and the result is
                ' empty.
                Dim expSymbol() As String = New String() {"＜", "≦", "＝"}
                Dim szField As String = m_oFieldData.field.name
                Dim szExpression1 As String = expSymbol(m_nExp1)
                Dim szExpression2 As String = expSymbol(m_nExp2)

                If (m_nExp1 = 2) Then
                    szExpression = szField & szExpression1 & m_szLowValue
                Else
                    szExpression = m_szLowValue & szExpression1 & szField & szExpression2 & m_szHighValue
                End If
            Catch e As Exception
                ErrMsgBox("ShapeColorExpression.GetExpString", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return szExpression
        End Function

    End Class

End Namespace
