' Holds one rule that maps a DBF attribute value to a layer: a field, a layer, a low and a high
' bound kept as text, and two operator codes. ExpValue picks an integer, decimal or string
' comparison from the field's type, tests the value against low with exp1 and then against high
' with exp2. GetLayerName returns the layer's name only when that test passes. GetExpString
' renders the same rule as readable text. The RegLoad and RegSave pairs move the bounds, the codes
' and the layer's own settings to and from the registry, either through an open key or through a
' key path, and the field data must be set before testing or rendering because both read its
' field.
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.Win32
Imports norroTec.SYVAVIA.NorroTec.Shapelib
Imports norroTec.SYVAVIA.Acadlib
Imports norroTec.SYVAVIA.WelviDorlib

Namespace NorroTec
    Public Class ShapeLayerExpression
        Private m_oFieldData As DBFFieldData ' To hold fieldinfo for exptest
        Private m_oLayer As LayerMinimumProperty
        Private m_szLowValue As String
        ''' <summary>
        ''' Operator for the low side: 0 means low &lt; value, 1 means low &lt;= value, and any
        ''' other code means the value must equal low, with the high side ignored.
        ''' </summary>
        Private m_nExp1 As Integer
        Private m_szHighValue As String
        ''' <summary>
        ''' Operator for the high side, read only when exp1 is 0 or 1: 0 means value &lt; high, and
        ''' any other code means value &lt;= high.
        ''' </summary>
        Private m_nExp2 As Integer

        ''' <summary>
        ''' Leaves no field data, so ExpValue and GetExpString end in their catch blocks until
        ''' fieldData is set; the -1 codes act as an exact match in the tests but are outside the
        ''' range GetExpString can index.
        ''' </summary>
        Public Sub New()
            m_oFieldData = Nothing
            m_oLayer = New LayerMinimumProperty("")
            m_szLowValue = String.Empty
            m_nExp1 = -1
            m_szHighValue = String.Empty
            m_nExp2 = -1
        End Sub

        Public Sub New(ByVal src As ShapeLayerExpression)
            m_oFieldData = src.fieldData
            m_oLayer = New LayerMinimumProperty(src.layerproperty)
            m_szLowValue = src.low
            m_nExp1 = src.exp1
            m_szHighValue = src.high
            m_nExp2 = src.exp2
        End Sub

        ''' <summary>
        ''' With the default codes the rule is a half-open range, low &lt;= value &lt; high, so a
        ''' low of "10" and a high of "20" accept 10 through 19.
        ''' </summary>
        Public Sub New(ByVal fieldData As DBFFieldData, ByVal layerName As String, ByVal lowValue As String, ByVal highValue As String, Optional ByVal expValue1 As Integer = 1, Optional ByVal expValue2 As Integer = 0)
            SetData(fieldData, layerName, lowValue, highValue, expValue1, expValue2)
        End Sub

        Public Property fieldData() As DBFFieldData
            Get
                Return m_oFieldData
            End Get
            Set(ByVal value As DBFFieldData)
                m_oFieldData = value
            End Set
        End Property

        Public Property layerproperty() As LayerMinimumProperty
            Get
                Return m_oLayer
            End Get
            Set(ByVal value As LayerMinimumProperty)
                m_oLayer = value
            End Set
        End Property

        Public Property low() As String
            Get
                Return m_szLowValue
            End Get
            Set(ByVal value As String)
                m_szLowValue = value
            End Set
        End Property

        Public Property exp1() As Integer
            Get
                Return m_nExp1
            End Get
            Set(ByVal value As Integer)
                m_nExp1 = value
            End Set
        End Property

        Public Property high() As String
            Get
                Return m_szHighValue
            End Get
            Set(ByVal value As String)
                m_szHighValue = value
            End Set
        End Property

        Public Property exp2() As Integer
            Get
                Return m_nExp2
            End Get
            Set(ByVal value As Integer)
                m_nExp2 = value
            End Set
        End Property

        Public Sub SetData(ByVal oFieldData As DBFFieldData, ByVal layerName As String, ByVal lowValue As String, ByVal highValue As String, Optional ByVal expValue1 As Integer = 1, Optional ByVal expValue2 As Integer = 0)
            fieldData = oFieldData
            ' The layer is replaced by a new one built from the name alone, so earlier layer
            ' settings on this instance are not kept.
            layerproperty = New LayerMinimumProperty(layerName)
            low = lowValue
            exp1 = expValue1
            high = highValue
            exp2 = expValue2
        End Sub


#Region "Registry"
        ''' <summary>
        ''' Reads from a key that is already open. A missing bound comes back as Nothing and a
        ''' missing code as its default, 1 for exp1 and 0 for exp2; if a stored value cannot be
        ''' converted, the fields read before it keep their new values and the rest keep their old
        ''' ones.
        ''' </summary>
        Public Sub RegLoad(ByVal regKey As RegistryKey)
            Try
                'Load in the user settings from the registry.
                m_oLayer.RegLoad(regKey)
                m_szLowValue = CStr(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP_LOW, Nothing))
                m_nExp1 = CInt(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP1, 1))
                m_szHighValue = CStr(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP_HIGH, Nothing))
                m_nExp2 = CInt(regKey.GetValue(My.Resources.IDS_REG_ENTRY_EXP2, 0))
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.RegLoad", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        Public Sub RegLoad(ByVal szKey As String, ByVal szIdentifier As String)
            Try
                ' Loading goes ahead only when this key exists under the current user; otherwise
                ' the method returns, the Finally block still runs, and every field keeps its
                ' value.
                Dim keyTest As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                If keyTest Is Nothing Then
                    Return
                End If
                keyTest.Close()
                ' The joined path goes to My.Computer.Registry.GetValue, which needs it to start
                ' with a root key name such as HKEY_CURRENT_USER.
                Dim regKey As String = szKey + "\\" + szIdentifier

                'Load in the user settings from the registry.
                m_oLayer.RegLoad(regKey, Nothing)
                ' If the key path itself does not exist, GetValue returns Nothing instead of the
                ' given defaults, so both bounds become Nothing and CInt turns both codes into 0,
                ' the strict less-than operator.
                m_szLowValue = CStr(My.Computer.Registry.GetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP_LOW, Nothing))
                m_nExp1 = CInt(My.Computer.Registry.GetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP1, 1))
                m_szHighValue = CStr(My.Computer.Registry.GetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP_HIGH, Nothing))
                m_nExp2 = CInt(My.Computer.Registry.GetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP2, 0))
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.RegLoad", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Finally
                My.Computer.Registry.CurrentUser.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The key must be open for writing, or SetValue throws and the error is shown in the
        ''' message box. The integer codes are stored as DWORD values.
        ''' </summary>
        Public Sub RegSave(ByVal regKey As RegistryKey)
            Try
                'Save the settings to the registry for the next session.
                m_oLayer.RegSave(regKey)
                ' Unlike the string-key overload, this writes the bounds unconditionally. A bound
                ' loaded as Nothing is written as an empty string, which SetValue takes.
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP_LOW, If(m_szLowValue, String.Empty))
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP1, m_nExp1)
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP_HIGH, If(m_szHighValue, String.Empty))
                regKey.SetValue(My.Resources.IDS_REG_ENTRY_EXP2, m_nExp2)
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        Public Sub RegSave(ByVal szKey As String, ByVal szIdentifier As String)
            Try
                'Save the settings to the registry for the next session.
                Dim regKey As String = szKey + "\\" + szIdentifier
                ' My.Computer.Registry.SetValue creates the key path when it is missing, so saving
                ' needs no earlier load.
                m_oLayer.RegSave(regKey, Nothing)
                ' Nothing is never passed to the registry: an empty bound is written as an empty
                ' string, so a bound saved earlier under this key is cleared, not loaded back.
                If Not String.IsNullOrEmpty(m_szLowValue) Then
                    My.Computer.Registry.SetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP_LOW, m_szLowValue)
                Else
                    My.Computer.Registry.SetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP_LOW, String.Empty)
                End If

                My.Computer.Registry.SetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP1, m_nExp1)

                If Not String.IsNullOrEmpty(m_szHighValue) Then
                    My.Computer.Registry.SetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP_HIGH, m_szHighValue)
                Else
                    My.Computer.Registry.SetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP_HIGH, String.Empty)
                End If

                My.Computer.Registry.SetValue(regKey, My.Resources.IDS_REG_ENTRY_EXP2, m_nExp2)
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub
#End Region

#Region "Layers Test Expression"
        ''' <summary>
        ''' Every string must parse as Integer in the current culture or the test fails, except high
        ''' for an exact match, which never reads it. A value such as "3.5" never matches.
        ''' </summary>
        Private Function ExpIntValue(ByVal szValue As String) As Boolean
            Dim result As Boolean = False
            Try
                Dim nValue As Integer
                Dim nLow As Integer
                Dim nHigh As Integer
                ' Example: low "10", exp1 1, high "20", exp2 0. Value "15" passes 10 <= 15 and 15
                ' < 20, giving True; value "20" passes the low test but fails 20 < 20, giving
                ' False.
                If Integer.TryParse(szValue, nValue) = False Then
                    Return result
                End If

                If Integer.TryParse(m_szLowValue, nLow) = False Then
                    Return result
                End If

                If Integer.TryParse(m_szHighValue, nHigh) = False AndAlso (m_nExp1 = 0 OrElse m_nExp1 = 1) Then
                    Return result
                End If

                If m_nExp1 = 0 Then '<
                    If nLow < nValue Then
                        result = True
                    Else
                        Return result
                    End If
                ElseIf m_nExp1 = 1 Then '<= 
                    If nLow <= nValue Then
                        result = True
                    Else
                        Return result
                    End If
                Else '=
                    If nLow = nValue Then
                        result = True
                    End If
                    Return result
                End If

                'if lowest is True execute checking against highest
                If m_nExp2 = 0 Then '<
                    If nValue < nHigh Then
                        result = True
                    Else
                        result = False
                    End If
                Else '<= 
                    If nValue <= nHigh Then
                        result = True
                    Else
                        result = False
                    End If
                End If

            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.ExpIntValue", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Decimal gives exact comparisons of decimal text, so "0.1" equals "0.10". As in
        ''' ExpIntValue, the strings must parse or the result is False.
        ''' </summary>
        Private Function ExpDoubleValue(ByVal szValue As String) As Boolean
            Dim result As Boolean = False
            Try
                Dim dValue As Decimal
                Dim dLow As Decimal
                Dim dHigh As Decimal
                ' Example: low "0.5", exp1 0, high "1.5", exp2 1. Value "1.5" passes 0.5 < 1.5 and
                ' 1.5 <= 1.5, giving True; value "0.5" fails the strict low test and returns
                ' False.
                If Decimal.TryParse(szValue, dValue) = False Then
                    Return result
                End If

                If Decimal.TryParse(m_szLowValue, dLow) = False Then
                    Return result
                End If

                If Decimal.TryParse(m_szHighValue, dHigh) = False AndAlso (m_nExp1 = 0 OrElse m_nExp1 = 1) Then
                    Return result
                End If

                If m_nExp1 = 0 Then '<
                    If dLow < dValue Then
                        result = True
                    Else
                        Return result
                    End If
                ElseIf m_nExp1 = 1 Then '<=
                    If dLow <= dValue Then
                        result = True
                    Else
                        Return result
                    End If
                Else '=
                    If dLow = dValue Then
                        result = True
                    End If
                    Return result
                End If

                'if lowest is True execute checking against highest
                If m_nExp2 = 0 Then '<
                    If dValue < dHigh Then
                        result = True
                    Else
                        result = False
                    End If
                Else '<=
                    If dValue <= dHigh Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.ExpDoubleValue", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Compares the text with VB string operators, where a Nothing bound counts as an empty
        ''' string, so this test never fails on parsing. Example: low "A", exp1 1, high "M", exp2 0
        ''' accepts "Apple" because "A" &lt;= "Apple" and "Apple" &lt; "M".
        ''' </summary>
        Private Function ExpStringValue(ByVal szValue As String) As Boolean
            Dim result As Boolean = False
            Try
                If m_nExp1 = 0 Then '<
                    If m_szLowValue < szValue Then
                        result = True
                    Else
                        Return result
                    End If
                ElseIf m_nExp1 = 1 Then '<=
                    If m_szLowValue <= szValue Then
                        result = True
                    Else
                        Return result
                    End If
                Else '=
                    ' Any exp1 other than 0 or 1 lands here, including the -1 set by the
                    ' parameterless constructor.
                    If m_szLowValue = szValue Then
                        result = True
                    End If
                    Return result
                End If

                'if lowest is True execute checking against highest
                If m_nExp2 = 0 Then '<
                    If szValue < m_szHighValue Then
                        result = True
                    Else
                        result = False
                    End If
                Else '<=
                    If szValue <= m_szHighValue Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.ExpStringValue", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Only FTDouble and FTInteger get numeric tests; every other field type is compared as
        ''' text. With no field data set, the type lookup throws, and the catch shows the error and
        ''' returns False.
        ''' </summary>
        Public Function ExpValue(ByVal szValue As String) As Boolean
            Dim result As Boolean = False
            Try
                Select Case m_oFieldData.field.type
                    Case FieldType.FTDouble
                        result = ExpDoubleValue(szValue)
                    Case FieldType.FTInteger
                        result = ExpIntValue(szValue)
                    Case Else
                        result = ExpStringValue(szValue)
                End Select
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.ExpValue", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return result
        End Function

        Public Function GetLayerName(ByVal szValue As String) As String
            Dim layerName As String = String.Empty
            Try
                ' An empty return means the value did not match or the test itself failed.
                If ExpValue(szValue) Then
                    'Found a match. Get the layer name.
                    layerName = m_oLayer.layername
                End If
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.GetLayerName", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return layerName
        End Function

        Public Function GetExpString() As String
            Dim expString As String = String.Empty
            Try
                ' Both codes index this array, so each must be 0, 1 or 2 even when exp2 goes
                ' unused; a code outside that range throws, the catch shows the error and an empty
                ' string is returned.
                Dim expList As String() = New String() {"＜", "≦", "＝"}
                Dim fieldName As String = m_oFieldData.field.name
                Dim exp1 As String = expList(m_nExp1)
                Dim exp2 As String = expList(m_nExp2)

                ' Example: field "POP", low "10", high "20", exp1 1, exp2 0 gives "10≦POP＜20";
                ' with exp1 2 and low "7" it gives "POP＝7".
                If m_nExp1 = 2 Then
                    expString = fieldName & exp1 & m_szLowValue
                Else
                    expString = String.Concat(m_szLowValue, exp1, fieldName, exp2, m_szHighValue)
                End If
            Catch ex As Exception
                ErrMsgBox("ShapeLayerExpression.GetExpString", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return expString
        End Function

#End Region
    End Class
End Namespace
