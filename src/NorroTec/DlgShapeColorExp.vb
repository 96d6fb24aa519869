' A modal AutoCAD dialog that edits one ShapeColorExpression: a colour and a numeric condition on
' a field, either a range with two comparison operators or a single comparison. The caller sets
' expData before showing the form. Load derives a number format from the field's width and
' decimals and fills the controls, with m_bInitDialog set so that change events are ignored while
' this happens. After that, OnExpressionChanged rebuilds the preview label on every edit. Values
' are written back only by OK, so Cancel leaves expData as it was.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports norroTec.SYVAVIA.WelviDorlib


Namespace NorroTec

Public Class DlgShapeColorExp
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Stays True while Load fills the controls, because setting Value or Text raises events that
    ''' would otherwise rebuild the label from half-set controls.
    ''' </summary>
    Private m_bInitDialog As Boolean = True
    Private m_oExpData As ShapeColorExpression
    Private m_decLowMin As Decimal
    Private m_decLowMax As Decimal
    Private m_decHighMin As Decimal
    Private m_decHighMax As Decimal
    Private m_szExpString As String
    ''' <summary>
    ''' Working copy of the colour; it is copied into expData only by OK, so a colour picked before
    ''' Cancel is dropped.
    ''' </summary>
    Private m_oColor As Color
    ''' <summary>
    ''' Built once in Load, then shared by OK and OnExpressionChanged so that the stored bounds and
    ''' the label use the same digits.
    ''' </summary>
    Private m_szFormatString As String

    ''' <summary>
    ''' Must be set before the form loads, since Load dereferences it; if it is Nothing, the error
    ''' is reported by Load's handler.
    ''' </summary>
    Public Property expData() As ShapeColorExpression
        Get
            Return m_oExpData
        End Get
        Set(value As ShapeColorExpression)
                m_oExpData = value
        End Set
    End Property

    Public WriteOnly Property lowMin As Decimal
        Set(value As Decimal)
            m_decLowMin = value
        End Set
    End Property

    Public WriteOnly Property lowMax As Decimal
        Set(value As Decimal)
            m_decLowMax = value
        End Set
    End Property

    Public WriteOnly Property highMin As Decimal
        Set(value As Decimal)
            m_decHighMin = value
        End Set
    End Property

    Public WriteOnly Property highMax As Decimal
        Set(value As Decimal)
            m_decHighMax = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the label text as it was when OK was pressed; it stays Nothing after Cancel.
    ''' </summary>
    Public ReadOnly Property expString() As String
        Get
            Return m_szExpString
        End Get
    End Property

    Private Sub DlgShapeColorExp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_bInitDialog = True
            Dim i As Integer
            Dim intWidth As Integer
            Dim intDec As Integer
            '全体の幅と小数部の幅を得る
            intWidth = m_oExpData.fieldData.field.width
            intDec = m_oExpData.fieldData.field.dec
            '整数部の幅
            intWidth = intWidth - intDec - 1
            '小数部がある場合
            If 0 < intDec Then
                Me.Width = Me.Width - 1
            End If
            '書式文字列作成
            m_szFormatString = "{0:"
            ' The loop runs intWidth + 1 times, so the count of "#" equals the integer digit
            ' count. For width 8 and dec 2: intWidth = 8 - 2 - 1 = 5, giving "{0:######.00}". For
            ' width 5 and dec 0 it gives "{0:#####0}", whose last "0" keeps a zero from formatting
            ' as an empty string.
            For i = 0 To intWidth
                m_szFormatString = m_szFormatString & "#"
            Next
            If 0 < intDec Then
                ' The decrement offsets the inclusive For, so the loop writes exactly dec zeros;
                ' with dec 2 the suffix is ".00", and OK stores 3.5 as "3.50".
                intDec = intDec - 1
                m_szFormatString = m_szFormatString & "."
                For i = 0 To intDec
                    m_szFormatString = m_szFormatString & "0"
                Next
            Else
                m_szFormatString = m_szFormatString & "0"
            End If
            m_szFormatString = m_szFormatString & "}"

            '色
            m_oColor = m_oExpData.color
            ' ByLayer and ByBlock colours have no fixed RGB of their own, so the preview box shows
            ' transparent for them.
            If (((Not m_oColor.IsByLayer) And (Not m_oColor.IsByBlock))) Then
                m_PBoxColor.BackColor = m_oColor.ColorValue
            Else
                m_PBoxColor.BackColor = System.Drawing.Color.Transparent
            End If
            'spin-button設定(下限)
            m_SpinLowValue.DecimalPlaces = m_oExpData.fieldData.field.dec
            ' A step of one unit in the last decimal place: dec 2 gives 1 / 100 = 0.01, and dec 0
            ' gives 1.
            m_SpinLowValue.Increment = CDec(1 / (10 ^ m_oExpData.fieldData.field.dec))
            ' Opening the range to the full Decimal span means assigning any parsed bound to Value
            ' cannot fall outside Minimum and Maximum.
            m_SpinLowValue.Minimum = Decimal.MinValue
            m_SpinLowValue.Maximum = Decimal.MaxValue
            ' A bound that is empty or not numeric shows as 0, so the later controls are still set.
            Dim decBound As Decimal
            Decimal.TryParse(m_oExpData.low, decBound)
            m_SpinLowValue.Value = decBound

            'spin-button設定(上限)
            m_SpinHighValue.DecimalPlaces = m_oExpData.fieldData.field.dec
            m_SpinHighValue.Increment = m_SpinLowValue.Increment
            m_SpinHighValue.Minimum = Decimal.MinValue
            m_SpinHighValue.Maximum = Decimal.MaxValue
            Decimal.TryParse(m_oExpData.high, decBound)
            m_SpinHighValue.Value = decBound
            ' exp1 and exp2 are used as item indexes; an index outside the list throws and is
            ' reported by the Catch.
            m_CmbLowValue.Text = m_CmbLowValue.Items.Item(m_oExpData.exp1)
            m_CmbHighValue.Text = m_CmbLowValue.Items.Item(m_oExpData.exp2)

            ' Index 2 selects the single-comparison form "field op low", so the upper-bound
            ' controls are disabled.
            If (2 = m_oExpData.exp1) Then
                m_LabelHighValue.Enabled = False
                m_CmbHighValue.Enabled = False
                m_SpinHighValue.Enabled = False
                ' The label here is built from the stored strings as they are; later rebuilds use
                ' the format string instead.
                m_LabelExp.Text = m_oExpData.fieldData.field.name & m_CmbLowValue.Text & m_oExpData.low
            Else
                m_LabelExp.Text = m_oExpData.low & m_CmbLowValue.Text & m_oExpData.fieldData.field.name & m_CmbHighValue.Text & m_oExpData.high
            End If

        Catch ex As System.Exception
            ErrMsgBox("DlgShapeColorExp_Load", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally
            ' Clearing the flag in Finally enables the change handlers even if loading failed
            ' partway.
            m_bInitDialog = False
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        m_oExpData.color = m_oColor
        ' The high bound and exp2 are saved even when their controls are disabled, so the previous
        ' upper values are kept for the range form.
        m_oExpData.low = String.Format(m_szFormatString, m_SpinLowValue.Value)
        m_oExpData.exp1 = m_CmbLowValue.SelectedIndex
        m_oExpData.high = String.Format(m_szFormatString, m_SpinHighValue.Value)
        m_oExpData.exp2 = m_CmbHighValue.SelectedIndex
        ' Takes the label as last shown, so expString matches what the user saw rather than being
        ' rebuilt here.
        m_szExpString = m_LabelExp.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CmbLowValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If (True = m_bInitDialog) Then
                Exit Sub
            End If
            If (2 = m_CmbLowValue.SelectedIndex) Then
                m_LabelHighValue.Enabled = False
                m_CmbHighValue.Enabled = False
                m_SpinHighValue.Enabled = False
            Else
                m_LabelHighValue.Enabled = True
                m_CmbHighValue.Enabled = True
                m_SpinHighValue.Enabled = True
            End If
        Catch ex As System.Exception
            ErrMsgBox("CmbLowValue_SelectionChangeCommitted", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub BtnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnColor.Click
        Try
            ' The AutoCAD colour picker opens on the current colour, and m_oColor changes only
            ' when the user confirms.
            Dim oColorsDlg As New Autodesk.AutoCAD.Windows.ColorDialog
            oColorsDlg.Color = m_oColor
            If oColorsDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                m_oColor = oColorsDlg.Color
                'call reset  backcolor of pictureBox
                m_PBoxColor.BackColor = m_oColor.ColorValue

                If (((Not m_oColor.IsByLayer) And (Not m_oColor.IsByBlock))) Then
                    m_PBoxColor.BackColor = m_oColor.ColorValue
                Else
                    m_PBoxColor.BackColor = System.Drawing.Color.Transparent
                End If
            End If
        Catch ex As System.Exception
            ErrMsgBox("BtnColor_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both combos and both spin boxes; it rebuilds the label from the current
    ''' control values using the format string from Load.
    ''' </summary>
    Private Sub OnExpressionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CmbLowValue.SelectedIndexChanged, m_CmbHighValue.SelectedIndexChanged, m_SpinLowValue.ValueChanged, m_SpinHighValue.ValueChanged
        Dim szFieldName As String
        Dim szLowValue As String
        Dim szHighValue As String
        Dim szLowComparison As String
        Dim szHighComparison As String

        Try
            ' Returns early during Load, because Load sets these controls and writes its own
            ' label.
            If (True = m_bInitDialog) Then
                Exit Sub
            End If

            '共通するフィールド名称
            szFieldName = m_oExpData.fieldData.field.name
            'フォーマット適用
            szLowValue = String.Format(m_szFormatString, m_SpinLowValue.Value)
            szHighValue = String.Format(m_szFormatString, m_SpinHighValue.Value)
            szLowComparison = m_CmbLowValue.Text
            szHighComparison = m_CmbHighValue.Text

            '＝は最後の一つ
            If (2 = m_CmbLowValue.SelectedIndex) Then
                m_LabelHighValue.Enabled = False
                m_CmbHighValue.Enabled = False
                m_SpinHighValue.Enabled = False
                ' Single form, for example name "H", operator "<" and low 3.5 with dec 2:
                ' "H<3.50".
                m_LabelExp.Text = szFieldName & szLowComparison & szLowValue
            Else
                m_LabelHighValue.Enabled = True
                m_CmbHighValue.Enabled = True
                m_SpinHighValue.Enabled = True
                ' Range form reads low, operator, field, operator, high; for low 1, "<", "H", "<="
                ' and high 5 with dec 0 the label is "1<H<=5".
                m_LabelExp.Text = szLowValue & szLowComparison & szFieldName & szHighComparison & szHighValue
            End If

        Catch ex As System.Exception
            ErrMsgBox("OnExpressionChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

End Class
End Namespace
