' Lets the user pick how shapes are coloured: one AutoCAD color, or colors taken from the values
' of a DBF attribute field. The caller sets existDbf, fieldData, color, colorMode, colorMethod,
' currentField and expressions before showing the dialog and reads them back after OK. On load the
' dialog restores its size, position and range count from the registry, sets the radios from the
' mode and method fields, fills the field combo, and builds the rule list through UpdateListView.
' The list view rows and m_arExpression are kept index-parallel, so every edit, add, remove and
' move changes both at the same index. m_bInitDialog stops the change handlers from rebuilding the
' list while controls are set from code.
Imports norroTec.SYVAVIA.WelviDorlib

Namespace NorroTec
Public Class DlgShapeColor

    ''' <summary>
    ''' While True, the CheckedChanged, SelectedIndexChanged and ValueChanged handlers return at
    ''' once. Load clears it in its Finally block, and add and remove set it briefly around their
    ''' own spin changes.
    ''' </summary>
    Private m_bInitDialog As Boolean = True
    ''' <summary>
    ''' When False, Load forces single-color mode and disables every attribute control.
    ''' </summary>
    Private m_bExistDbf As Boolean
    ''' <summary>
    ''' Holds Shapelib.DBFFieldData items. UpdateListView takes an index into this list, not into
    ''' the combo, so handlers look the field up by name first.
    ''' </summary>
    Private m_arFieldData As ArrayList
    ''' <summary>
    ''' 0 means single color (m_RadioColor1); OK stores any other state as 1, for attribute colors.
    ''' </summary>
    Private m_nColorMode As Integer
    ''' <summary>
    ''' The single color. Load and BtnSingleColor_Click show it as transparent when it is ByLayer or
    ''' ByBlock.
    ''' </summary>
    Private m_oColor As Autodesk.AutoCAD.Colors.Color
    Private m_szCurrentField As String
    ''' <summary>
    ''' 0 means one rule per unique value (m_RadioMethod1); OK stores 1 for numeric ranges
    ''' (m_RadioMethod2).
    ''' </summary>
    Private m_nMethod As Integer
    ''' <summary>
    ''' ShapeColorExpression rules, one per list view row and in the same order. When it is empty,
    ''' UpdateListView generates new rules, so the handlers clear it to force regeneration.
    ''' </summary>
    Private m_arExpression As ArrayList
    ''' <summary>
    ''' Unique values of the current field, taken from filterValue_unique after the field is sorted.
    ''' UpdateListView reads the whole list in unique mode and its first and last entries in range
    ''' mode.
    ''' </summary>
    Private m_listValue As ArrayList
    ''' <summary>
    ''' Composite format built by UpdateListView from the field width and decimals. Range bounds go
    ''' through it before they become rule strings.
    ''' </summary>
    Private m_szFormatString As String

    '----------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_bExistDbf = False
        ' Defaults apply when the caller sets nothing: color index 256, single-color mode,
        ' unique-value method, empty lists and no field.
        m_oColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 256)
        m_arFieldData = New ArrayList
        m_nColorMode = 0
        m_nMethod = 0
        m_listValue = New ArrayList
        m_arExpression = New ArrayList
        m_szCurrentField = String.Empty
    End Sub
    '-------------------------------------------------
    WriteOnly Property existDbf() As Boolean
        Set(ByVal value As Boolean)
            ' Only Load reads this flag, so it must be set before the dialog is shown.
            m_bExistDbf = value
        End Set
    End Property
    '-------------------------------------------------
    Property color() As Autodesk.AutoCAD.Colors.Color
        Get
            ' Returns m_oColor. BtnSingleColor_Click replaces it as soon as its color dialog
            ' returns OK.
            Return m_oColor
        End Get
        Set(ByVal value As Autodesk.AutoCAD.Colors.Color)
            m_oColor = value
        End Set
    End Property
    '----------------------------------------------
    Property fieldData() As ArrayList
        Get
            ' Load and the handlers read field names, types and values from this list. The getter
            ' returns the list itself.
            Return m_arFieldData
        End Get
        Set(ByVal value As ArrayList)
            m_arFieldData = value
        End Set
    End Property
    '----------------------------------------------
    Property colorMethod() As Integer
        Get
            ' OK_Button_Click overwrites this from the method radios.
            Return m_nMethod
        End Get
        Set(ByVal value As Integer)
            m_nMethod = value
        End Set
    End Property
    '----------------------------------------------
    Property colorMode() As Integer
        Get
            ' OK_Button_Click overwrites this from the color radios.
            Return m_nColorMode
        End Get
        Set(ByVal value As Integer)
            m_nColorMode = value
        End Set
    End Property
    '----------------------------------------------
    Property expressions() As ArrayList
        Get
            ' The getter returns the live list, so the caller sees every rule the dialog added,
            ' edited, moved or removed.
            Return m_arExpression
        End Get
        Set(ByVal value As ArrayList)
            m_arExpression = value
        End Set
    End Property
    '----------------------------------------------
    Property currentField() As String
        Get
            ' OK_Button_Click replaces this with the combo text. Load uses it to preselect the
            ' field.
            Return m_szCurrentField
        End Get
        Set(ByVal value As String)
            m_szCurrentField = value
        End Set
    End Property
    '----------------------------------------------
    Private Sub UpdateListView(ByVal nCurrentIndex As Integer)
        ' Shows the rules for the field at nCurrentIndex, generating them first if m_arExpression
        ' is empty. It also sets which method controls are enabled to suit the field type. Any
        ' exception is reported and the list may be left partly filled.
        Try
            ' An out-of-range index leaves the list view as it is.
            If nCurrentIndex < 0 Or (m_arFieldData.Count - 1) < nCurrentIndex Then
                Exit Sub
            End If

            Dim oFld As Shapelib.DBFFieldData = m_arFieldData(nCurrentIndex)
            ' Keeps m_szCurrentField in step with the field being shown.
            m_szCurrentField = oFld.field.name

            Dim nWidth As Integer = oFld.field.width, nDec As Integer = oFld.field.dec
            Dim i As Integer

            ' Build a custom numeric format whose pattern is as long as the field width. Width 10
            ' with 2 decimals gives 7 '#' and ".00", so "{0:#######.00}"; width 5 with no decimals
            ' gives "{0:#####0}", whose last "0" keeps a zero bound from formatting as empty.
            nWidth = nWidth - nDec - 1
            ' One more place is taken for the decimal point when there are decimals.
            If 0 < nDec Then
                nWidth = nWidth - 1
            End If
            m_szFormatString = "{0:"
            ' The loop runs from 0 to nWidth inclusive, so it adds nWidth + 1 '#' characters.
            For i = 0 To nWidth
                m_szFormatString = m_szFormatString + "#"
            Next
            If 0 < nDec Then
                ' The decrement cancels the extra pass of the inclusive loop below, so exactly
                ' nDec zeros follow the point.
                nDec = nDec - 1
                m_szFormatString = m_szFormatString + "."
                For i = 0 To nDec
                    m_szFormatString = m_szFormatString + "0"
                Next
            Else
                m_szFormatString = m_szFormatString + "0"
            End If
            m_szFormatString = m_szFormatString + "}"
            ' Only FTInteger and FTDouble fields can be split into ranges. Any other type forces
            ' the unique-value method and disables the range radio and the count spinner.
            If oFld.field.type <> Shapelib.FieldType.FTInteger And oFld.field.type <> Shapelib.FieldType.FTDouble Then
                m_RadioMethod1.Checked = True
                m_RadioMethod2.Enabled = False
                m_LabelColorNum.Enabled = False
                m_SpinColorNum.Enabled = False
            Else
                m_RadioMethod2.Enabled = True
                ' For numeric fields the count spinner is usable only while the range method is
                ' chosen.
                m_LabelColorNum.Enabled = m_RadioMethod2.Checked
                m_SpinColorNum.Enabled = m_RadioMethod2.Checked
            End If

            ' Rows are always rebuilt from m_arExpression, so stored rules survive and only the
            ' view is refreshed.
            m_ListVwMethod.Items.Clear()

            '設定値
            If m_arExpression.Count <= 0 Then
                ' Rules are generated only when the list is empty. Rules passed in by the caller,
                ' or left by an earlier edit, are shown unchanged.
                If m_RadioMethod1.Checked = True Then
                    Dim nIndex As Integer = 1
                    Dim exp As ShapeColorExpression
                    '固有値
                    For Each value As String In m_listValue
                        ' Each unique value becomes a rule whose start and end are that value, and
                        ' the color index comes from nIndex.
                        exp = New ShapeColorExpression(oFld, nIndex, value, value, 2, 0)
                        m_arExpression.Add(exp)
                        nIndex = nIndex + 1
                        ' Color indexes cycle through 1 to 254. With 300 unique values, the 255th
                        ' value gets index 1 again.
                        If 254 < nIndex Then
                            nIndex = 1
                        End If
                    Next
                Else
                    ' Range mode uses the first and last entries of m_listValue as the bounds of
                    ' the whole span.
                    Dim nCount As Integer = m_listValue.Count - 1
                    Dim st, ed, tmpEd As String
                    Dim dStartValue, dEndValue, dStepValue As Double

                    st = m_listValue(0)
                    ed = m_listValue(nCount)
                    tmpEd = ed
                    ' These assignments convert the strings to Double implicitly. A value that is
                    ' not numeric throws, which the Catch block reports.
                    dStartValue = st
                    dEndValue = ed
                    ' Step equals span divided by the spinner count. For bounds 0 and 100 with 5
                    ' colors, the step is 20.
                    dStepValue = (dEndValue - dStartValue) / m_SpinColorNum.Value
                    dEndValue = dStartValue
                    Dim nIndex As Integer = 1
                    Dim exp As ShapeColorExpression
                    ' The loop runs count - 1 times and makes inner bounds from start plus whole
                    ' steps. For 0 to 100 with 5 colors it makes 0-20, 20-40, 40-60 and 60-80, all
                    ' formatted through m_szFormatString.
                    For i = 0 To m_SpinColorNum.Value - 2
                        dEndValue = dEndValue + dStepValue
                        ed = String.Format(m_szFormatString, dEndValue)
                        ' A bound whose formatted text matches the previous bound adds no rule,
                        ' which avoids empty ranges when steps round to the same text. st still
                        ' moves on, and nIndex advances only when a rule is added.
                        If String.Compare(st, ed) <> 0 Then
                            exp = New ShapeColorExpression(oFld, nIndex, st, ed, 1, 0)
                            m_arExpression.Add(exp)
                            nIndex = nIndex + 1
                            If 254 < nIndex Then
                                nIndex = 1
                            End If
                        End If
                        st = ed
                    Next
                    ' The last range ends at the original last value string, not at the summed
                    ' steps, so rounding cannot move the top bound. In the 0 to 100 example this
                    ' adds 80-100. Only this rule passes 1 as its final argument.
                    If String.Compare(st, tmpEd) <> 0 Then
                        exp = New ShapeColorExpression(oFld, nIndex, st, tmpEd, 1, 1)
                        m_arExpression.Add(exp)
                    End If
                End If
            End If

            Dim lt As ListViewItem
            Dim item As ShapeColorExpression
            For Each item In m_arExpression
                ' Rules with no field attached, such as ones supplied by the caller, are tied to
                ' the field now shown.
                If item.fieldData Is Nothing Then
                    item.fieldData = oFld
                End If
                lt = New ListViewItem
                ' With item styles off, the row BackColor paints only the first column, and the
                ' expression text column keeps its normal look.
                lt.UseItemStyleForSubItems = False
                lt.BackColor = item.color.ColorValue
                ' The Tag keeps a clone of the rule color, which EditListviewItem uses as the
                ' color dialog's starting value.
                lt.Tag = item.color.Clone()
                ' Subitem 1 holds the rule text. EditListviewItem rewrites it after an expression
                ' edit.
                lt.SubItems.Add(item.GetExpString)
                m_ListVwMethod.Items.Add(lt)
            Next

            ' Selecting the first row lets EnableButtons turn the edit and add buttons on right
            ' away.
            If 0 < m_ListVwMethod.Items.Count Then
                m_ListVwMethod.Items(0).Selected = True
                m_ListVwMethod.Items(0).Focused = True
            End If
            EnableButtons()
        Catch ex As System.Exception
            Call ErrMsgBox("DlgShapeColor.UpdateListView", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '--------------------------------------------
    Private Sub RegLoad()
        ' Restores the size, position and range count that RegSave wrote under the "DlgShapeColor"
        ' section. If the IDS_REG_KEY2 key is missing for the current user, nothing is restored
        ' and the designer values stay.
        Try
            Dim formPos As New WelviDorlib.FormPosition
            Dim section As String = "DlgShapeColor"
            Dim HKeyMy As Microsoft.Win32.RegistryKey
            Dim key As String

            'CurrentUserハイブのキー オブジェクトを取得する
            HKeyMy = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
            ' The opened key only serves as an existence check and is closed again at once.
            If HKeyMy Is Nothing Then
                'キーが存在しないとき
                Exit Sub
            End If
            HKeyMy.Close()

            formPos.RegLoad(section)
            ' A width or height of zero or less is ignored, while a left or top of 0 is accepted.
            If 0 < formPos.width Then
                Me.Width = formPos.width
            End If
            If 0 < formPos.height Then
                Me.Height = formPos.height
            End If
            If 0 <= formPos.left Then
                Me.Left = formPos.left
            End If
            If 0 <= formPos.top Then
                Me.Top = formPos.top
            End If

            key = section + " " + My.Resources.IDS_REG_ENTRY_SHAPE_METHOD_NUM
            ' The count defaults to 5 when the value is missing. Load runs this while
            ' m_bInitDialog is True, so the change does not rebuild the list.
            m_SpinColorNum.Value = My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, key, 5)
        Catch ex As System.Exception
            Call ErrMsgBox("DlgShapeColor.RegLoad", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally
            My.Computer.Registry.CurrentUser.Close()
        End Try
    End Sub
    '--------------------------------------------
    Private Sub RegSave()
        ' Writes what RegLoad reads back: the form bounds and the spinner count under the same
        ' section and entry name. Only OK calls it, so Cancel saves nothing.
        Try
            Dim formPos As New WelviDorlib.FormPosition
            Dim section, key As String
            section = "DlgShapeColor"

            formPos.width = Me.Width
            formPos.height = Me.Height
            formPos.left = Me.Left
            formPos.top = Me.Top
            formPos.RegSave(section)

            key = section + " " + My.Resources.IDS_REG_ENTRY_SHAPE_METHOD_NUM
            My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, key, m_SpinColorNum.Value)
        Catch ex As System.Exception
            Call ErrMsgBox("DlgShapeColor.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub EditListviewItem()
        ' Shared by the Edit button and a double-click on the list. It needs a selected row and
        ' otherwise shows a message.
        If m_ListVwMethod.SelectedIndices.Count <= 0 Then
            MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
            Exit Sub
        End If

        ' The row index is used directly in m_arExpression, which relies on the two lists being
        ' parallel.
        Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
        Dim item As ListViewItem = m_ListVwMethod.Items(nIndex)
        ' In unique-value mode only the rule color is edited. In range mode DlgShapeColorExp edits
        ' the whole rule and its text.
        If m_RadioMethod1.Checked = True Then
            Dim dlg As New Autodesk.AutoCAD.Windows.ColorDialog
            dlg.Color = item.Tag
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                m_arExpression.Item(nIndex).color = dlg.Color
                ' ByLayer and ByBlock have no fixed RGB value, so their rows are painted white.
                If (dlg.Color.IsByLayer = False) And (dlg.Color.IsByBlock = False) Then
                    item.BackColor = dlg.Color.ColorValue
                Else
                    item.BackColor = System.Drawing.Color.White
                End If
                ' The Tag is refreshed so the next edit starts from the color just chosen.
                item.Tag = dlg.Color.Clone()
            End If
        Else
            Dim dlg As New DlgShapeColorExp
            dlg.expData = m_arExpression.Item(nIndex)
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The rule returned by the dialog replaces the stored one at the same index.
                m_arExpression.Item(nIndex) = dlg.expData
                item.SubItems.Item(1).Text = dlg.expString
                If (dlg.expData.color.IsByLayer = False) And (dlg.expData.color.IsByBlock = False) Then
                    item.BackColor = dlg.expData.color.ColorValue
                Else
                    item.BackColor = System.Drawing.Color.White
                End If
                item.Tag = dlg.expData.color.Clone()
            End If
        End If
    End Sub
    '----------------------------------------------
    Private Sub EnableButtons()
        ' Every list button needs both a selected row and attribute mode. If either is missing,
        ' all five are disabled.
        Try
            If 0 < m_ListVwMethod.SelectedIndices.Count And m_RadioColor2.Checked Then
                '選択されている場合
                m_BtnEditMethod.Enabled = True

                ' Adding a rule is allowed only in range mode.
                m_BtnAddMethod.Enabled = m_RadioMethod2.Checked
                ' Remove needs at least two rows, so this button can never empty the list.
                If 1 < m_ListVwMethod.Items.Count Then
                    m_BtnRemoveMethod.Enabled = True
                Else
                    m_BtnRemoveMethod.Enabled = False
                End If
                Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
                ' Up is off on the first row and Down is off on the last, the same as in
                ' ListVwMethod_SelectedIndexChanged.
                If 0 < nIndex Then
                    m_BtnUp.Enabled = True
                Else
                    m_BtnUp.Enabled = False
                End If
                If nIndex < m_ListVwMethod.Items.Count - 1 Then
                    m_BtnDown.Enabled = True
                Else
                    m_BtnDown.Enabled = False
                End If
            Else
                m_BtnEditMethod.Enabled = False
                m_BtnAddMethod.Enabled = False
                m_BtnRemoveMethod.Enabled = False
                m_BtnUp.Enabled = False
                m_BtnDown.Enabled = False
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("EnableButtons", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub DlgShapeColor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Steps run in this order: RegLoad, radios from the mode and method fields, color swatch,
        ' field combo and rule list, then control enabling. m_bInitDialog stays True throughout,
        ' so none of these settings fire the rebuild handlers.
        Try
            m_bInitDialog = True

            ' Images 18 pixels high set the row height of the list, and the 1-pixel width keeps
            ' the image area narrow.
            Dim imageList As New ImageList
            imageList.ImageSize = New Size(1, 18)
            m_ListVwMethod.SmallImageList = imageList

            RegLoad()
            ' 0 selects the first radio and any other value selects the second, for the method
            ' here and the color mode below.
            If m_nMethod = 0 Then
                m_RadioMethod1.Checked = True
                m_RadioMethod2.Checked = False
            Else
                m_RadioMethod1.Checked = False
                m_RadioMethod2.Checked = True
            End If
            If m_nColorMode = 0 Then
                m_RadioColor1.Checked = True
                m_RadioColor2.Checked = False
            Else
                m_RadioColor1.Checked = False
                m_RadioColor2.Checked = True
            End If
            ' ByLayer and ByBlock colors show as a transparent swatch.
            If (m_oColor.IsByLayer = False) And (m_oColor.IsByBlock = False) Then
                m_PBoxColor.BackColor = m_oColor.ColorValue
            Else
                m_PBoxColor.BackColor = System.Drawing.Color.Transparent
            End If
            If m_bExistDbf Then
                For Each oData As Shapelib.DBFFieldData In m_arFieldData
                    ' Only fields with at least one value go into the combo. Combo positions can
                    ' therefore differ from m_arFieldData positions, which is why fields are found
                    ' by name.
                    If 0 < oData.value.Count Then
                        m_CmbAttrib.Items.Add(oData.field.name)
                    End If
                Next
                ' The caller's field is kept if the combo lists it. Otherwise the first listed
                ' field is chosen and recorded.
                If Not String.IsNullOrEmpty(m_szCurrentField) Then
                    If m_CmbAttrib.Items.Contains(m_szCurrentField) Then
                        m_CmbAttrib.Text = m_szCurrentField
                    Else
                        m_CmbAttrib.Text = m_CmbAttrib.Items(0)
                        m_szCurrentField = m_CmbAttrib.Text
                    End If
                Else
                    m_CmbAttrib.Text = m_CmbAttrib.Items(0)
                    m_szCurrentField = m_CmbAttrib.Text
                End If

                '選択されているフィールドの出力
                Dim nCurrentIndex As Integer = -1, oFld As Shapelib.DBFFieldData = Nothing
                ' Searches by name. oFld is reset on every non-matching pass, so it is Nothing
                ' after the loop when no field matched.
                For Each oFld In m_arFieldData
                    nCurrentIndex = nCurrentIndex + 1
                    If oFld.field.name = m_CmbAttrib.Text Then
                        Exit For
                    End If
                    oFld = Nothing
                Next

                If Not oFld Is Nothing Then
                    m_LabelAttribType2.Text = Shapelib.DBFFieldTypeName(oFld.field.type)
                    ' The field is sorted before its unique values are taken, because range mode
                    ' uses the first and last values as bounds.
                    oFld.sort(True)

                    m_listValue = oFld.filterValue_unique(False)
                    ' If the caller passed in rules, they are shown as they are and not
                    ' regenerated.
                    UpdateListView(nCurrentIndex)
                End If
            Else
                ' Without DBF data, only the single color can be chosen.
                m_RadioColor1.Checked = True
                m_RadioColor2.Checked = False
                m_RadioColor2.Enabled = False
                m_RadioMethod1.Checked = False
                m_RadioMethod1.Enabled = False
                m_RadioMethod2.Checked = False
                m_RadioMethod2.Enabled = False
            End If

            ' These lines run in both branches and derive the enabled state from the final radio
            ' states.
            m_LabelSingleColor.Enabled = m_RadioColor1.Checked
            m_PBoxColor.Enabled = m_RadioColor1.Checked
            m_BtnSingleColor.Enabled = m_RadioColor1.Checked

            m_GBoxAttrib.Enabled = m_RadioColor2.Checked
            m_GBoxMethod.Enabled = m_RadioColor2.Checked
            m_RadioMethod1.Enabled = m_RadioColor2.Checked
            m_RadioMethod2.Enabled = m_RadioColor2.Checked

            ' The count spinner is enabled only for attribute mode combined with the range method.
            If m_RadioColor2.Checked Then
                m_LabelColorNum.Enabled = m_RadioMethod2.Checked
                m_SpinColorNum.Enabled = m_RadioMethod2.Checked
            Else
                m_LabelColorNum.Enabled = False
                m_SpinColorNum.Enabled = False
            End If


            m_ListVwMethod.Enabled = m_RadioColor2.Checked
            ' Column widths are set once here and again on each resize of the list.
            Call SetupColmunWidth()
        Catch ex As System.Exception
            Call ErrMsgBox("DlgShapeLayer_Load", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally
            ' Cleared even after an error, so the handlers work once the dialog is shown.
            m_bInitDialog = False
        End Try
    End Sub

    ''----------------------------------------------
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Writes the radio states back into the fields that colorMode, colorMethod and
        ' currentField return to the caller.
        If m_RadioColor1.Checked Then
            m_nColorMode = 0
        Else
            m_nColorMode = 1
        End If
        If m_RadioMethod1.Checked Then
            m_nMethod = 0
        Else
            m_nMethod = 1
        End If

        m_szCurrentField = m_CmbAttrib.Text

        ' Settings are saved before the dialog closes with OK.
        Call RegSave()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    '----------------------------------------------
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without saving the registry and without updating the mode, method or field
        ' values.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    '----------------------------------------------
    Private Sub RadioColor1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioColor1.CheckedChanged
        ' Checking one radio of a pair also fires CheckedChanged for the one being unchecked, so
        ' each handler acts only when its own radio becomes checked.
        Try
            If m_bInitDialog Then
                Exit Sub
            End If
            If m_RadioColor1.Checked = False Then
                Exit Sub
            End If
            ' Single-color mode enables only the color swatch and its button, and it disables
            ' every attribute control. EnableButtons then turns the list buttons off.
            m_LabelSingleColor.Enabled = True
            m_PBoxColor.Enabled = True
            m_BtnSingleColor.Enabled = True
            m_GBoxAttrib.Enabled = False
            m_GBoxMethod.Enabled = False
            m_RadioMethod1.Enabled = False
            m_RadioMethod2.Enabled = False
            m_LabelColorNum.Enabled = False
            m_SpinColorNum.Enabled = False
            m_ListVwMethod.Enabled = False
            Call EnableButtons()
        Catch ex As System.Exception
            ' The caption passed here names a handler other than this one.
            Call ErrMsgBox("RadioLayer1_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub RadioColor2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioColor2.CheckedChanged
        Try
            If m_bInitDialog Then
                Exit Sub
            End If
            If m_RadioColor2.Checked = False Then
                Exit Sub
            End If
            ' Attribute mode is the reverse of single-color mode. The count spinner also follows
            ' the method radio.
            m_LabelSingleColor.Enabled = False
            m_PBoxColor.Enabled = False
            m_BtnSingleColor.Enabled = False
            m_GBoxAttrib.Enabled = True
            m_GBoxMethod.Enabled = True
            m_RadioMethod1.Enabled = True
            m_RadioMethod2.Enabled = True
            m_LabelColorNum.Enabled = m_RadioMethod2.Checked
            m_SpinColorNum.Enabled = m_RadioMethod2.Checked
            m_ListVwMethod.Enabled = True
            Call EnableButtons()
        Catch ex As System.Exception
            Call ErrMsgBox("RadioLayer2_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub RadioMethod1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioMethod1.CheckedChanged
        ' Switching to the unique-value method throws away the current rules and regenerates them
        ' for the field in the combo. Nothing happens when no field is selected.
        Try
            If m_bInitDialog Then
                Exit Sub
            End If
            If m_RadioMethod1.Checked = False Then
                Exit Sub
            End If
            If String.IsNullOrEmpty(m_CmbAttrib.Text) Then
                Exit Sub
            End If
            m_LabelColorNum.Enabled = False
            m_SpinColorNum.Enabled = False

            '選択されているフィールドの出力
            Dim nCurrentIndex As Integer = -1
            ' Finds the m_arFieldData index of the field named in the combo.
            For Each oFld As Shapelib.DBFFieldData In m_arFieldData
                nCurrentIndex = nCurrentIndex + 1
                If oFld.field.name = m_CmbAttrib.Text Then
                    Exit For
                End If
            Next
            If 0 <= nCurrentIndex And nCurrentIndex < m_arFieldData.Count Then
                ' Clearing the rules makes UpdateListView generate new ones instead of showing the
                ' old ones.
                m_arExpression.Clear()
                Call UpdateListView(nCurrentIndex)
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("RadioMethod1_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub RadioMethod2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioMethod2.CheckedChanged
        ' Works like the unique-value handler but enables the count spinner, then regenerates the
        ' rules as ranges.
        Try
            If m_bInitDialog Then
                Exit Sub
            End If
            If m_RadioMethod2.Checked = False Then
                Exit Sub
            End If
            If String.IsNullOrEmpty(m_CmbAttrib.Text) Then
                Exit Sub
            End If
            m_LabelColorNum.Enabled = True
            m_SpinColorNum.Enabled = True
            '選択されているフィールドの出力

            Dim nCurrentIndex As Integer = -1
            For Each oFld As Shapelib.DBFFieldData In m_arFieldData
                nCurrentIndex = nCurrentIndex + 1
                If oFld.field.name = m_CmbAttrib.Text Then
                    Exit For
                End If
            Next
            If 0 <= nCurrentIndex And nCurrentIndex < m_arFieldData.Count Then
                m_arExpression.Clear()
                Call UpdateListView(nCurrentIndex)
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("RadioMethod2_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub CmbAttrib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CmbAttrib.SelectedIndexChanged
        ' A new field brings new values, so the handler reloads its type label and unique values,
        ' discards the rules and rebuilds the list.
        Try
            Dim oFld As Shapelib.DBFFieldData = Nothing
            If m_bInitDialog Then
                Exit Sub
            End If

            Dim nCurrentIndex As Integer = -1
            For Each oFld In m_arFieldData
                nCurrentIndex = nCurrentIndex + 1
                If oFld.field.name = m_CmbAttrib.Text Then
                    Exit For
                End If
            Next
            If 0 <= nCurrentIndex And nCurrentIndex < m_arFieldData.Count Then
                oFld = m_arFieldData(nCurrentIndex)
                m_LabelAttribType2.Text = Shapelib.DBFFieldTypeName(oFld.field.type)
                ' The field is sorted before its unique values are taken, as in Load, so range
                ' bounds come from the ends of the sorted list.
                oFld.sort(True)
                m_listValue.Clear()
                m_listValue = oFld.filterValue_unique(False)
                m_arExpression.Clear()
                UpdateListView(nCurrentIndex)
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("CmbAttrib_SelectedIndexChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub BtnSingleColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnSingleColor.Click
        ' The AutoCAD color dialog starts from the current single color. On OK, the new color is
        ' stored at once in m_oColor, and the color property returns that value.
        Try
            Dim dlg As New Autodesk.AutoCAD.Windows.ColorDialog
            dlg.Color = m_oColor
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                m_oColor = dlg.Color
                If (m_oColor.IsByLayer = False) And (m_oColor.IsByBlock = False) Then
                    m_PBoxColor.BackColor = m_oColor.ColorValue
                Else
                    m_PBoxColor.BackColor = System.Drawing.Color.Transparent
                End If
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("BtnSingleColor_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub SetupColmunWidth()
        ' Splits the list width, less 4 pixels, into 30% and 70% for the two columns. A 304-pixel
        ' list gives 300, split into 90 and 210.
        Try
            Dim nWidthColumn1, nWidthColumn2 As Integer

            Dim nWidth As Integer = m_ListVwMethod.Width

            nWidth = nWidth - 4
            nWidthColumn1 = nWidth * 0.3
            nWidthColumn2 = nWidth * 0.7

            ' Nothing is resized unless both columns exist.
            If 2 <= m_ListVwMethod.Columns.Count Then
                m_ListVwMethod.Columns.Item(0).Width = nWidthColumn1
                m_ListVwMethod.Columns.Item(1).Width = nWidthColumn2
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("SetupColmunWidth", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub ListVwMethod_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListVwMethod.SizeChanged
        Try
            ' Keeps the 30/70 split whenever the list is resized.
            Call SetupColmunWidth()
        Catch ex As System.Exception
            Call ErrMsgBox("ListVwMethod_SizeChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub ListVwMethod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListVwMethod.SelectedIndexChanged
        Try
            ' Updates only Up and Down. A change that leaves no row selected keeps the buttons as
            ' they were.
            If m_bInitDialog Or m_ListVwMethod.SelectedIndices.Count <= 0 Then
                Exit Sub
            End If
            Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
            If 0 < nIndex Then
                m_BtnUp.Enabled = True
            Else
                m_BtnUp.Enabled = False
            End If
            If nIndex < m_ListVwMethod.Items.Count - 1 Then
                m_BtnDown.Enabled = True
            Else
                m_BtnDown.Enabled = False
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("ListVwMethod_SelectedIndexChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub SpinColorNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SpinColorNum.ValueChanged
        ' Each new count regenerates all ranges from scratch and discards any rule edits. Add and
        ' remove change the count with m_bInitDialog set, so that regeneration is skipped for
        ' them.
        Try
            Dim oFld As Shapelib.DBFFieldData = Nothing

            If m_bInitDialog Then
                Exit Sub
            End If

            Dim nCurrentIndex As Integer = -1
            For Each oFld In m_arFieldData
                nCurrentIndex = nCurrentIndex + 1
                If oFld.field.name = m_CmbAttrib.Text Then
                    Exit For
                End If
            Next
            If 0 <= nCurrentIndex And nCurrentIndex < m_arFieldData.Count Then
                m_arExpression.Clear()
                Call UpdateListView(nCurrentIndex)
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("SpinLayerNum_ValueChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub BtnEditMethod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnEditMethod.Click
        Try
            ' Does the same as a double-click on a row.
            Call EditListviewItem()
        Catch ex As System.Exception
            Call ErrMsgBox("BtnEditMethod_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub BtnAddMethod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnAddMethod.Click
        ' Starts the new rule as a copy of the selected one, made with the ShapeColorExpression
        ' copy constructor, and lets DlgShapeColorExp edit it. On OK, the rule is inserted at the
        ' selected index in both lists, above the selected row.
        Try
            Dim dlg As New DlgShapeColorExp
            If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                Exit Sub
            End If
            Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
            dlg.expData = New ShapeColorExpression(CType(m_arExpression.Item(nIndex), ShapeColorExpression))
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                m_arExpression.Insert(nIndex, dlg.expData)
                Dim item As New ListViewItem
                item.UseItemStyleForSubItems = False
                item.BackColor = dlg.expData.color.ColorValue
                item.SubItems.Add(dlg.expString)
                m_ListVwMethod.Items.Insert(nIndex, item)
                EnableButtons()
                ' The flag keeps the spinner increment from firing ValueChanged and regenerating
                ' over the new rule. Five rows become six with the spinner at 6.
                m_bInitDialog = True
                m_SpinColorNum.Value = m_SpinColorNum.Value + 1
                m_bInitDialog = False
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("BtnAddMethod_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub BtnRemoveMethod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnRemoveMethod.Click
        ' Removes the same index from the view and from the rules. Selection then moves to the row
        ' that took its place, or to the previous row when the last row was removed.
        Try
            If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                Exit Sub
            End If
            If m_ListVwMethod.Items.Count < 1 Then
                Exit Sub
            End If
            Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
            m_ListVwMethod.Items.RemoveAt(nIndex)
            m_arExpression.RemoveAt(nIndex)
            ' With three rows and index 2 removed, two rows remain, so row 1 is selected.
            If m_ListVwMethod.Items.Count = nIndex Then
                nIndex = nIndex - 1
            End If
            m_ListVwMethod.Items(nIndex).Selected = True
            m_ListVwMethod.Items(nIndex).Focused = True
            EnableButtons()
            ' In range mode the spinner drops by one to match the row count. The flag stops that
            ' change from regenerating the list.
            If m_RadioMethod2.Checked Then
                m_bInitDialog = True
                m_SpinColorNum.Value = m_SpinColorNum.Value - 1
                m_bInitDialog = False
            End If
        Catch ex As System.Exception
            Call ErrMsgBox("BtnRemoveMethod_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub BtnUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnUp.Click, m_BtnDown.Click
        ' One handler serves both buttons, and the sender decides the direction. Moves past the
        ' top or bottom return without change.
        Try
            If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                Exit Sub
            End If
            Dim nOldIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
            Dim nCount As Integer = m_ListVwMethod.Items.Count - 1
            Dim nNewIndex As Integer
            If sender Is m_BtnUp Then
                If nOldIndex <= 0 Then
                    Exit Sub
                End If
                nNewIndex = nOldIndex - 1
            ElseIf sender Is m_BtnDown Then
                If nCount <= nOldIndex Then
                    Exit Sub
                End If
                nNewIndex = nOldIndex + 1
            Else
                Exit Sub
            End If

            ' The row and its rule are removed and then reinserted at the new index. A clone of
            ' the row goes back into the view, while the same rule object goes back into the list.
            Dim oldItem As ListViewItem = m_ListVwMethod.Items(nOldIndex)
            Dim expression As Object = m_arExpression(nOldIndex)
            m_ListVwMethod.Items.RemoveAt(nOldIndex)
            m_arExpression.RemoveAt(nOldIndex)
            ' After the removal nCount is the new last index. A target beyond it is appended:
            ' moving row 1 of three down gives target 2 with nCount 1, so the row is appended.
            nCount = nCount - 1
            If nNewIndex <= nCount Then
                m_ListVwMethod.Items.Insert(nNewIndex, oldItem.Clone())
                m_arExpression.Insert(nNewIndex, expression)
            Else
                m_ListVwMethod.Items.Add(oldItem.Clone())
                m_arExpression.Add(expression)
            End If
            ' The moved row stays selected, so repeated clicks keep moving it.
            m_ListVwMethod.Items(nNewIndex).Selected = True
            m_ListVwMethod.Items(nNewIndex).Focused = True
        Catch ex As System.Exception
            Call ErrMsgBox("BtnUpDown_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub
    '----------------------------------------------
    Private Sub ListVwMethod_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_ListVwMethod.MouseDoubleClick
        Try
            ' Same edit as the Edit button. With no row selected, it shows the not-selected
            ' message.
            Call EditListviewItem()
        Catch ex As System.Exception
            Call ErrMsgBox("ListVwMethod_MouseDoubleClick", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

End Class
End Namespace
