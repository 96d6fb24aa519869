' A modal form edits one ShapeLayerExpression: its layer, and a low and high bound joined to a
' field by operators picked from two combo boxes. Load builds a numeric format string from the
' field's width and decimal count, then fills the controls from the expression. It clears
' m_bInitDialog last, so change events rebuild the preview label only after setup is done.
' OnExpressionChanged keeps the preview label and the enabled state of the high controls in step
' with the inputs. OK_Button_Click writes the formatted bounds, operator indices and layer back
' into the expression, and exposes the label text through expString for reading after OK.
Imports norroTec.SYVAVIA.Acadlib
Imports norroTec.SYVAVIA.WelviDorlib
Namespace NorroTec
Public Class DlgShapeLayerExp
    ''' <summary>
    ''' True until Load finishes; the handlers check it to ignore events raised while Load sets
    ''' control values.
    ''' </summary>
    Dim m_bInitDialog As Boolean = True
    Dim m_oExpData As ShapeLayerExpression

    Dim m_decLowMin As Decimal
    Dim m_decLowMax As Decimal
    Dim m_decHighMin As Decimal
    Dim m_decHighMax As Decimal
    Dim m_szExpString As String
    Dim m_oLayer As LayerMinimumProperty
    ''' <summary>
    ''' Composite format with one placeholder, built in Load and used by every conversion of a spin
    ''' value to text, so displayed and stored bounds share one layout.
    ''' </summary>
    Dim m_szFormatString As String

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Must be set before the form loads: Load reads fieldData, layerproperty, low, high, exp1 and
    ''' exp2 from it, and OK writes back into the same object.
    ''' </summary>
    Public Property expData() As ShapeLayerExpression
        Get
            Return m_oExpData
        End Get
        Set(ByVal value As ShapeLayerExpression)
            m_oExpData = value
        End Set
    End Property

    WriteOnly Property lowMin() As Decimal
        Set(ByVal value As Decimal)
            m_decLowMin = value
        End Set
    End Property
    WriteOnly Property lowMax() As Decimal
        Set(ByVal value As Decimal)
            m_decLowMax = value
        End Set
    End Property
    WriteOnly Property highMin() As Decimal
        Set(ByVal value As Decimal)
            m_decHighMin = value
        End Set
    End Property
    WriteOnly Property highMax() As Decimal
        Set(ByVal value As Decimal)
            m_decHighMax = value
        End Set
    End Property

    ReadOnly Property expString() As String
        Get
            Return m_szExpString
        End Get
    End Property
    Private Sub DlgShapeLayerExp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_bInitDialog = True
            Dim fieldlen As Integer = m_oExpData.fieldData.field.width
            Dim decset As Integer = m_oExpData.fieldData.field.dec
            ' With fieldlen = width - dec - 1, the loop below writes width - dec "#" characters.
            ' For example, width 8 and dec 2 give "{0:######.00}", and width 5 and dec 0 give
            ' "{0:#####0}".
            fieldlen = fieldlen - decset - 1
            If decset > 0 Then
                Me.Width = Me.Width - 1
            End If
            m_szFormatString = "{0:"
            For i As Integer = 0 To fieldlen
                m_szFormatString += "#"
            Next
            ' With no decimals, a last "0" keeps a zero value from formatting as an empty string,
            ' because "#" writes no digit for an insignificant zero.
            If decset > 0 Then
                decset = decset - 1
                m_szFormatString += "."
                For i As Integer = 0 To decset
                    m_szFormatString += "0"
                Next
            Else
                m_szFormatString += "0"
            End If
            m_szFormatString += "}"

            m_oLayer = m_oExpData.layerproperty
            m_EditLayername.Text = m_oExpData.layerproperty.layername

            m_SpinLowValue.DecimalPlaces = m_oExpData.fieldData.field.dec
            ' The step is one unit of the last decimal place, e.g. dec 2 gives 1/100 = 0.01 and
            ' dec 0 gives 1.
            m_SpinLowValue.Increment = 1 / (10 ^ m_oExpData.fieldData.field.dec)
            ' The full Decimal range lets any parsed bound be assigned, since NumericUpDown throws
            ' when Value falls outside Minimum..Maximum.
            m_SpinLowValue.Minimum = -Decimal.MaxValue
            m_SpinLowValue.Maximum = Decimal.MaxValue
            ' A low that is empty or not numeric shows as 0, so the later controls are still set.
            Dim decBound As Decimal
            Decimal.TryParse(m_oExpData.low, decBound)
            m_SpinLowValue.Value = decBound

            m_SpinHighValue.DecimalPlaces = m_oExpData.fieldData.field.dec
            m_SpinHighValue.Increment = m_SpinLowValue.Increment
            m_SpinHighValue.Minimum = -Decimal.MaxValue
            m_SpinHighValue.Maximum = Decimal.MaxValue
            ' TryParse sets decBound to 0 on failure, so a bad high does not inherit the low value
            ' left in the variable.
            Decimal.TryParse(m_oExpData.high, decBound)
            m_SpinHighValue.Value = decBound
            
            ' exp1 and exp2 are item indices; an index out of range throws, which the Catch
            ' reports while Finally still clears m_bInitDialog.
            m_CmbLowValue.Text = CStr(m_CmbLowValue.Items(m_oExpData.exp1))
            m_CmbHighValue.Text = CStr(m_CmbLowValue.Items(m_oExpData.exp2))
            ' Index 2 is the single-comparison case: only field, operator and low appear, and the
            ' high controls are disabled. Load's label uses the stored low and high strings as
            ' they are, not the formatted spin values.
            If m_oExpData.exp1 = 2 Then
                m_LabelHighValue.Enabled = False
                m_CmbHighValue.Enabled = False
                m_SpinHighValue.Enabled = False
                m_LabelExp.Text = m_oExpData.fieldData.field.name + m_CmbLowValue.Text + m_oExpData.low
            Else
                m_LabelExp.Text = m_oExpData.low + m_CmbLowValue.Text + m_oExpData.fieldData.field.name _
                                + m_CmbHighValue.Text + m_oExpData.high
            End If
        Catch ex As Exception
            ErrMsgBox("DlgShapeLayerExp_Load", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally
            ' This sits in Finally so the change handlers become active even if loading failed
            ' partway.
            m_bInitDialog = False
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim sValue1 As String, sValue2 As String

        ' Names compare case-insensitively, and properties are reloaded from the typed name only
        ' when it differs, so a layer picked through DlgLayer keeps its settings when the name is
        ' unchanged.
        sValue1 = m_oLayer.layername.ToLower
        sValue2 = m_EditLayername.Text.ToLower

        If sValue1 <> sValue2 Then
            m_oLayer.LoadPropertyFromLayername(m_EditLayername.Text)
        End If

        m_oExpData.layerproperty = m_oLayer

        ' Bounds are stored in the field's layout, e.g. width 8, dec 2 and value 3.5 give "3.50".
        ' High is written even when its controls are disabled.
        m_oExpData.low = String.Format(m_szFormatString, m_SpinLowValue.Value)
        m_oExpData.exp1 = m_CmbLowValue.SelectedIndex

        m_oExpData.high = String.Format(m_szFormatString, m_SpinHighValue.Value)
        m_oExpData.exp2 = m_CmbHighValue.SelectedIndex

        ' The returned text is whatever the preview label last showed, as built by Load or by
        ' OnExpressionChanged.
        m_szExpString = m_LabelExp.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CmbLowValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Same guard as OnExpressionChanged; past it, this only toggles the high controls for
            ' index 2 and leaves the label as it is.
            If m_bInitDialog Then
                Exit Sub
            End If
            If m_CmbLowValue.SelectedIndex = 2 Then
                m_LabelHighValue.Enabled = False
                m_CmbHighValue.Enabled = False
                m_SpinHighValue.Enabled = False
            Else
                m_LabelHighValue.Enabled = True
                m_CmbHighValue.Enabled = True
                m_SpinHighValue.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgBox("CmbLowValue_SelectionChangeCommitted", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub BtnLayername_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnLayername.Click
        Try
            Dim sValue1 As String, sValue2 As String
            Dim fmLayer As DlgLayer

            sValue1 = m_oLayer.layername.ToLower
            sValue2 = m_EditLayername.Text.ToLower

            ' Same case-insensitive check as in OK_Button_Click, so DlgLayer opens with properties
            ' matching the typed name.
            If String.Compare(sValue1, sValue2) <> 0 Then
                m_oLayer.LoadPropertyFromLayername(m_EditLayername.Text)
            End If

            fmLayer = New DlgLayer(m_oLayer)
            ' Only OK replaces m_oLayer and the edit box; a cancel keeps the current layer. The
            ' dialog is disposed either way unless an exception is thrown first.
            If fmLayer.ShowDialog = Windows.Forms.DialogResult.OK Then
                m_oLayer = fmLayer.layerproperty
                m_EditLayername.Text = m_oLayer.layername
            End If
            fmLayer.Dispose()


        Catch ex As Exception
            ErrMsgBox("BtnLayername_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both combos and both spins; it rebuilds the preview from the formatted
    ''' spin values, e.g. a low of 12.5 with dec 2 shows as "12.50" in the label.
    ''' </summary>
    Private Sub OnExpressionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CmbLowValue.SelectedIndexChanged, _
                            m_CmbHighValue.SelectedIndexChanged, m_SpinLowValue.ValueChanged, m_SpinHighValue.ValueChanged
        Try
            If m_bInitDialog Then
                Exit Sub
            End If
            Dim sFieldname As String = m_oExpData.fieldData.field.name
            Dim sLowValue As String = String.Format(m_szFormatString, m_SpinLowValue.Value)
            Dim sHighValue As String = String.Format(m_szFormatString, m_SpinHighValue.Value)
            Dim sLowExp As String = m_CmbLowValue.Text
            Dim sHighExp As String = m_CmbHighValue.Text
            ' Index 2 shows field, operator and low; any other index shows low, operator, field,
            ' operator and high as a range.
            If m_CmbLowValue.SelectedIndex = 2 Then
                m_LabelHighValue.Enabled = False
                m_CmbHighValue.Enabled = False
                m_SpinHighValue.Enabled = False
                m_LabelExp.Text = sFieldname + sLowExp + sLowValue
            Else
                m_LabelHighValue.Enabled = True
                m_CmbHighValue.Enabled = True
                m_SpinHighValue.Enabled = True
                m_LabelExp.Text = sLowValue + sLowExp + sFieldname + sHighExp + sHighValue
            End If
        Catch ex As Exception
            ErrMsgBox("OnExpressionChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

End Class
End Namespace
