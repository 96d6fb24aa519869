' Handles the events of the shapefile load options dialog, moving settings between the
' m_oOptionValue object and the controls. Loading fills the lists from the recent-file list, the
' acad.pat hatch patterns and the text styles from AcadApi.GetTextStyleInfo. It then copies each
' option into its control. Choosing another file resets file-bound options, proposes sizes from
' the file's extents and calls Update_AllPages. While controls are set by code, m_bInitDialog or
' m_bSelectFileDialog is True, so the checkbox handlers skip their enable logic. Sub-dialogs for
' layers, colours and text position write their values back only when they end with OK, and the OK
' button saves the pages, the window geometry and the selected tab.
Imports norroTec.SYVAVIA.WelviDorlib
Imports norroTec.SYVAVIA.Acadlib
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace NorroTec
Partial Public Class DlgShpLoadOption
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs as the form loads, and the order matters: the combo lists must be filled before the
	''' saved texts and indexes are assigned, and Init_AllPages runs before any option is copied in.
	''' </summary>
	Private Sub DlgShpLoadOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles MyBase.Load
		Dim position As String
		Dim labelTabIndex As Integer
		Dim hatchList As New Collection
		Dim textStyleList As New Collection
		Dim hatchPatternMinimumProperty As New HatchPatternMinimumProperty
		Dim textPositionProperty As New TextPositionProperty
		Dim textStyleMinimumProperty As New TextStyleMinimumProperty
		Dim regform As New FormPosition

		Try
			' While True, the CheckedChanged and SelectedIndexChanged handlers fired by the
			' assignments below skip their work; the Finally block clears it on every exit,
			' including the early Exit Sub and an exception.
			m_bInitDialog = True
			regform.RegLoad("form")
			' A width or height of zero or less skips the restore and keeps the designer size and
			' position: -1 when the entry is missing, 0 when no settings key exists yet.
			If (0 < regform.width And 0 < regform.height) Then
				Me.Height = regform.height
				Me.Width = regform.width
				Me.Left = regform.left
				Me.Top = regform.top
			End If

			' The shape layer and colour buttons are hidden and the text-creation tab is removed;
			' IndexOf gives -1 when the page is already gone, so the guard keeps RemoveAt from
			' failing.
			m_BtnLayer.Visible = False
			m_BtnColor.Visible = False
			labelTabIndex = TabControl1.TabPages.IndexOf(m_TabPageCreateText)
			If (0 <= labelTabIndex) Then
				TabControl1.TabPages.RemoveAt(labelTabIndex)
			End If
			TabControl1.SelectedIndex = 0

			Init_AllPages()
			'Collection -> Combobox
			For Each item As String In m_oOptionValue.mru
				If IsValidShp(item) Then
					m_CmbPath.Items.Add(item)
				End If
			Next
			' Each pattern name from acad.pat feeds the hatch list; each text style name goes to
			' both the attribute and the text style lists, and each alignment string goes to both
			' position lists.
			Call AcadApi.GetHatchPatternInfo(hatchList, "acad.pat")
			For Each hatchPatternMinimumProperty In hatchList
				m_CmbHatch.Items.Add(hatchPatternMinimumProperty.name)
			Next
			Call AcadApi.GetTextStyleInfo(textStyleList)
			For Each textStyleMinimumProperty In textStyleList
				m_CmbAttdefStyle.Items.Add(textStyleMinimumProperty.stylename)
				m_CmbTextStyle.Items.Add(textStyleMinimumProperty.stylename)
			Next
			'TextPositionProperty.alignStrings -> ComboBox
			For Each position In textPositionProperty.alignStrings
				m_CmbAttdefPos.Items.Add(position)
				m_CmbTextPos.Items.Add(position)
			Next

			' A saved file name that isn't in the filtered list is replaced by the first listed
			' entry. Contains compares exact strings, so a saved "c:\a.shp" against a listed
			' "C:\a.shp" is replaced too. With an empty list the name is kept as saved.
			If (0 < m_CmbPath.Items.Count And Not String.IsNullOrEmpty(m_oOptionValue.shpfilename) AndAlso _
				Not m_CmbPath.Items.Contains(m_oOptionValue.shpfilename)) Then
				'filename not found in mru
				m_oOptionValue.shpfilename = CStr(m_CmbPath.Items.Item(0))
			End If
			m_CmbPath.Text = m_oOptionValue.shpfilename
			m_CBoxMValue.Checked = m_oOptionValue.IsLoadMValueAsAttrib
			' Index 2 stands for double, 1 for integer and 0 for any other field type; the
			' index-changed handler enables the spinner only at index 2.
			Select Case m_oOptionValue.mvalueFieldType
				Case Shapelib.FieldType.FTDouble
					m_CmbMValue.SelectedIndex = 2
				Case Shapelib.FieldType.FTInteger
					m_CmbMValue.SelectedIndex = 1
				Case Else
					m_CmbMValue.SelectedIndex = 0
			End Select
			m_SpinMValue.Value = CType(m_oOptionValue.mvalueDec, Decimal)
			' An empty saved pattern falls back to the first pattern in the list.
			If Not String.IsNullOrEmpty(m_oOptionValue.hatchPattern) Then
				m_CmbHatch.Text = m_oOptionValue.hatchPattern
			Else
				m_CmbHatch.SelectedIndex = 0
			End If
			m_CBoxHatchScaleAuto.Checked = m_oOptionValue.IsHatchScaleAuto
			m_EditHatchScale.Text = m_oOptionValue.hatchScale.ToString()

			m_CBoxLoadAttrib.Checked = m_oOptionValue.IsLoadAttrib
			' Mode 1 checks the second button, 2 the third, and any other value, including 0, the
			' first.
			Select Case m_oOptionValue.attribMode
				Case 1
					m_RadioAttrib2.Checked = True
				Case 2
					m_RadioAttrib3.Checked = True
				Case Else
					m_RadioAttrib1.Checked = True
			End Select
			m_CmbAttdefStyle.Text = m_oOptionValue.attdefStyleProperty.stylename
			m_EditAttdefHeight.Text = m_oOptionValue.attdefStyleProperty.height.ToString()
			' The swatch shows only the colour's ColorValue; the AutoCAD colour itself is kept in
			' m_oAttdefAcadColor, which the colour button reads and replaces.
			m_PBoxAttdefColor.BackColor = m_oOptionValue.attdefStyleProperty.color.ColorValue
			m_oAttdefAcadColor = m_oOptionValue.attdefStyleProperty.color
			m_CBoxAttdefColor.Checked = m_oOptionValue.IsAttdefColorSameAsShape
			' One TextPositionProperty converts both stored positions: its position is set, then
			' GetAlignString gives the text shown in the matching list.
			textPositionProperty.position = m_oOptionValue.attdefPosition
			m_CmbAttdefPos.Text = textPositionProperty.GetAlignString()

			m_CBoxCreateText.Checked = m_oOptionValue.IsCreateText
			m_CmbTextStyle.Text = m_oOptionValue.textStyleProperty.stylename
			m_EditTextHeight.Text = m_oOptionValue.textStyleProperty.height.ToString()
			m_PBoxTextColor.BackColor = m_oOptionValue.textStyleProperty.color.ColorValue
			m_oTextAcadColor = m_oOptionValue.textStyleProperty.color
			m_CBoxTextColor.Checked = m_oOptionValue.IsTextColorSameAsShape
			textPositionProperty.position = m_oOptionValue.textPosition
			m_CmbTextPos.Text = textPositionProperty.GetAlignString()

			' This uses the same mapping as the attribute mode; only the third button enables the
			' layer name controls, through RadioTextLayer3_CheckedChanged.
			Select Case m_oOptionValue.textLayerMode
				Case 1
					m_RadioTextLayer2.Checked = True
				Case 2
					m_RadioTextLayer3.Checked = True
				Case Else
					m_RadioTextLayer1.Checked = True
			End Select
			m_EditTextLayerName.Text = m_oOptionValue.textLayerProperty.layername
			' m_oTextLayer is what the layer name button opens and replaces.
			m_oTextLayer = m_oOptionValue.textLayerProperty

			m_LinkLabel1.Links(0).LinkData = "http://www.shapetools.example/"
			m_LabelProductName.Text = My.Resources.IDS_PRODUCT_NAME_FREE
			' Pages are refreshed for the saved file with False, whereas the path handlers pass
			' True after a new pick; a False result ends the load early, still passing through
			' Finally.
			If Not String.IsNullOrEmpty(m_oOptionValue.shpfilename) _
			AndAlso Not Update_AllPages(m_oOptionValue.shpfilename, False) Then
				Exit Sub
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("DlgShpLoadOption_Load", ex.Message, _
			My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

		Finally
			m_bInitDialog = False
		End Try
	End Sub

	Private Sub TabControl1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles TabControl1.SizeChanged
		' Repaints the whole tab control after a resize.
		TabControl1.Refresh()
	End Sub

	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles OK_Button.Click
		Dim regform As New FormPosition
		' Save_AllPages runs before the dialog closes with OK. The window size and position are
		' stored under "form", which the load handler reads back, and the selected tab index goes
		' into the registry.
		Call Save_AllPages()
		regform.height = Me.Height
		regform.width = Me.Width
		regform.left = Me.Left
		regform.top = Me.Top
		Call regform.RegSave("form")
		My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_TAB_INDEX, TabControl1.SelectedIndex)
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles Cancel_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub BtnFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_BtnPath.Click
		Dim path As String
		Dim path_new As String
		Dim path_old As String
		Dim minimumSize As Double
		Dim textHeight As Double
		Dim minimumHeight As Double
		Dim minimumWidth As Double

		Try
			' Stays set for the whole pick, including Update_AllPages, so the checkbox handlers
			' skip their enable logic while the pages are refreshed; Finally clears it.
			m_bSelectFileDialog = True

			' The file dialog starts from the current file name; an empty result, as on cancel,
			' leaves everything as it was.
			path = AcadApi.SelectFileUsingAcadDialog(m_oOptionValue.shpfilename, "shp", My.Resources.IDS_OPENDLG_CAPTION, _
			"SHPOPENDLG")
			If Not String.IsNullOrEmpty(path) Then
				' Paths are compared as full, lower-cased paths, so "C:\Data\A.shp" and
				' "c:\data\a.SHP" count as the same file and skip the reset below; Update_AllPages
				' still runs.
				path_new = System.IO.Path.GetFullPath(path).ToLower()
				If Not String.IsNullOrEmpty(m_oOptionValue.shpfilename) Then
					path_old = System.IO.Path.GetFullPath(m_oOptionValue.shpfilename).ToLower()
				Else
					path_old = String.Empty
				End If
				If Not path_new = path_old Then
					m_oOptionValue.shpfilename = path
					' For a different file, ClearExp is called and both shape modes go back to 0,
					' so settings made for the previous file don't carry over.
					m_oOptionValue.ClearExp()
					m_oOptionValue.shapeLayerMode = 0
					m_oOptionValue.shapeColorMode = 0
					' When GetMinimumExtents succeeds, m_shapeMinimumExtents holds the box from
					' which the hatch scale and text heights are proposed.
					If (CommonModule.GetMinimumExtents(path, m_shapeMinimumExtents)) Then
						minimumWidth = m_shapeMinimumExtents.MaxPoint.X - m_shapeMinimumExtents.MinPoint.X
						minimumHeight = m_shapeMinimumExtents.MaxPoint.Y - m_shapeMinimumExtents.MinPoint.Y
						' A zero side, as of a level or upright line, is left out, as the auto hatch
						' scale leaves it out, so neither the scale nor a height becomes 0.
						If minimumWidth <= 0 Then minimumWidth = minimumHeight
						If minimumHeight <= 0 Then minimumHeight = minimumWidth
						' The hatch scale is a fifth of the shorter side and both text heights are
						' a fifth of the height. Extents 30 wide and 100 high give a scale of 6
						' and heights of 20. Values show with up to six decimals, so one third
						' prints as 0.333333.
						minimumSize = Math.Min(minimumWidth, minimumHeight) / 5.0#
						m_EditHatchScale.Text = String.Format("{0:0.######}", minimumSize)
						textHeight = minimumHeight / 5.0#
						m_EditAttdefHeight.Text = String.Format("{0:0.######}", textHeight)
						m_EditTextHeight.Text = String.Format("{0:0.######}", textHeight)
					End If
				End If

				' Called with True after each pick, whether or not the file changed; a False
				' result only ends the handler.
				If Not Update_AllPages(path, True) _
				Then
					Exit Sub
				End If
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("BtnFilename_Click", ex.Message, _
			My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		Finally
			m_bSelectFileDialog = False
		End Try
	End Sub

	Private Sub CBoxLoadAttrib_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_CBoxLoadAttrib.CheckedChanged
		Try
			' Skipped while either flag is set, so control states set by code aren't redone here.
			If Not m_bInitDialog And Not m_bSelectFileDialog Then
				EnableCtrls_AttribPage(m_CBoxLoadAttrib.Checked, False)
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("CBoxLoadAttrib_CheckedChanged", ex.Message, _
			My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

		End Try
	End Sub

	Private Sub CmbPath_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_CmbPath.SelectionChangeCommitted
		Dim minimumSize As Double
		Dim textHeight As Double
		Dim minimumHeight As Double
		Dim minimumWidth As Double
		Dim path As String
		Dim path_new As String
		Dim path_old As String
		Dim index As Integer

		Try
			path = m_CmbPath.Text
			' Only text found in the list is acted on. The chosen entry moves to the top, which is
			' the entry the load handler falls back to.
			If m_CmbPath.Items.Contains(path) Then
				index = m_CmbPath.Items.IndexOf(path)
				m_CmbPath.Items.RemoveAt(index)
				m_CmbPath.Items.Insert(0, path)
				m_CmbPath.Text = path

				' Uses the same full, lower-cased comparison and per-file reset as
				' BtnFilename_Click; equal paths only refresh the pages.
				path_new = System.IO.Path.GetFullPath(m_CmbPath.Text).ToLower()
				If Not String.IsNullOrEmpty(m_oOptionValue.shpfilename) Then
					path_old = System.IO.Path.GetFullPath(m_oOptionValue.shpfilename).ToLower()
				Else
					path_old = String.Empty
				End If
				If Not (path_new = path_old) Then
					m_oOptionValue.shpfilename = m_CmbPath.Text
					m_oOptionValue.ClearExp()
					m_oOptionValue.shapeLayerMode = 0
					m_oOptionValue.shapeColorMode = 0
					' Uses the same sizing as for a picked file: extents 30 wide and 0 high take
					' the width as the height, giving a scale of 6 and heights of 6.
					If (CommonModule.GetMinimumExtents(m_CmbPath.Text, m_shapeMinimumExtents)) Then
						minimumWidth = m_shapeMinimumExtents.MaxPoint.X - m_shapeMinimumExtents.MinPoint.X
						minimumHeight = m_shapeMinimumExtents.MaxPoint.Y - m_shapeMinimumExtents.MinPoint.Y
						' A zero side, as of a level or upright line, is left out, as the auto hatch
						' scale leaves it out, so neither the scale nor a height becomes 0.
						If minimumWidth <= 0 Then minimumWidth = minimumHeight
						If minimumHeight <= 0 Then minimumHeight = minimumWidth
						minimumSize = Math.Min(minimumWidth, minimumHeight) / 5.0#
						m_EditHatchScale.Text = String.Format("{0:0.######}", minimumSize)
						textHeight = minimumHeight / 5.0#
						m_EditAttdefHeight.Text = String.Format("{0:0.######}", textHeight)
						m_EditTextHeight.Text = String.Format("{0:0.######}", textHeight)
					End If
				End If
				If Not Update_AllPages(m_CmbPath.Text, True) _
				Then
					Exit Sub
				End If
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("CmbPath_SelectionChangeCommitted", ex.Message, _
			My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

		End Try
	End Sub

	Private Sub RadioAttrib1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles m_RadioAttrib1.CheckedChanged
		' The attribute definition properties apply only to the first attribute mode.
		m_GBoxAttdefProperty.Enabled = m_RadioAttrib1.Checked
	End Sub

	Private Sub RadioTextLayer3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles m_RadioTextLayer3.CheckedChanged
		m_LabelTextLayerName.Enabled = m_RadioTextLayer3.Checked
		m_EditTextLayerName.Enabled = m_RadioTextLayer3.Checked
		m_BtnTextLayerName.Enabled = m_RadioTextLayer3.Checked
	End Sub

	Private Sub CBoxAttdefColor_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles m_CBoxAttdefColor.CheckStateChanged
		' With the same-as-shape box checked, the fixed colour controls are disabled; unchecked,
		' they can be edited.
		m_LabelAttdefColor.Enabled = Not m_CBoxAttdefColor.Checked
		m_PBoxAttdefColor.Enabled = Not m_CBoxAttdefColor.Checked
		m_BtnAttdefColor.Enabled = Not m_CBoxAttdefColor.Checked
	End Sub

	Private Sub CBoxTextColor_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles m_CBoxTextColor.CheckStateChanged
		' Mirrors the attribute colour handler for the text colour controls.
		m_LabelTextColor.Enabled = Not m_CBoxTextColor.Checked
		m_PBoxTextColor.Enabled = Not m_CBoxTextColor.Checked
		m_BtnTextColor.Enabled = Not m_CBoxTextColor.Checked
	End Sub

	Private Sub CBoxCreateText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_CBoxCreateText.CheckedChanged
		Try
			If Not m_bInitDialog And Not m_bSelectFileDialog Then
				' Skipped while either flag is set, as in CBoxLoadAttrib_CheckedChanged.
				EnableCtrls_LabelPage(m_CBoxCreateText.Checked, False)
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("CBoxCreateText_CheckedChanged", ex.Message, _
			My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub BtnTextLayerName_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles m_BtnTextLayerName.Click
		Try
			Dim dlg As DlgLayer
			Dim layername_old As String
			Dim layername_new As String
			' Names are compared lower-cased. Only a typed name that really differs, such as
			' "Walls" against a stored "Roads", reloads the layer from that name before the dialog
			' opens. "WALLS" against "walls" keeps the stored properties.
			layername_old = m_oTextLayer.layername.ToLower()
			layername_new = m_EditTextLayerName.Text.ToLower()
			If Not String.Compare(layername_old, layername_new) = 0 Then
				m_oTextLayer.LoadPropertyFromLayername(m_EditTextLayerName.Text)
			End If
			dlg = New DlgLayer(m_oTextLayer)
			If (dlg.ShowDialog = DialogResult.OK) Then
				' The layer changes only on OK, and the name box then shows the dialog's name.
				m_oTextLayer = dlg.layerproperty
				m_EditTextLayerName.Text = m_oTextLayer.layername
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("BtnTextLayerName_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	''' <summary>
	''' The dialogs use 0 for one layer or colour and 1 for rules by attribute, where the options use
	''' 1 and 2. They get their own rule list, so rules rebuilt in a cancelled dialog stay out of the
	''' options.
	''' </summary>
	Private Sub BtnShapeLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_BtnLayer.Click
		Try
			Dim dlg As New DlgShapeLayer
			dlg.existDbf = m_bExistDbf
			dlg.fieldData = m_arDBFFieldData
			dlg.layerproperty = New LayerMinimumProperty(m_oOptionValue.shapeLayerProperty)
			dlg.layerMode = If(m_oOptionValue.shapeLayerMode = LAYERSETTING_STATUS.LROP_CUSTOM, 1, 0)
			dlg.layerMethod = m_oOptionValue.shapeLayerMethod
			' The layer and colour dialogs both start from and write back the same
			' currentFieldName, so OK in one changes the field the other opens with.
			dlg.currentField = m_oOptionValue.currentFieldName
			dlg.expressions = New ArrayList(m_oOptionValue.shapeLayerExp)
			If (dlg.ShowDialog() = DialogResult.OK) Then
				m_oOptionValue.shapeLayerProperty = dlg.layerproperty
				m_oOptionValue.shapeLayerMode = dlg.layerMode + 1
				m_oOptionValue.shapeLayerMethod = dlg.layerMethod
				m_oOptionValue.currentFieldName = dlg.currentField
				m_oOptionValue.shapeLayerExp = dlg.expressions
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("BtnShapeLayer_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub BtnShapeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_BtnColor.Click
		Try
			Dim dlg As New DlgShapeColor
			dlg.existDbf = m_bExistDbf
			dlg.fieldData = m_arDBFFieldData
			dlg.color = m_oOptionValue.shapeColor
			dlg.colorMode = If(m_oOptionValue.shapeColorMode = COLORSETTING_STATUS.COL_CUSTOM, 1, 0)
			dlg.colorMethod = m_oOptionValue.shapeColorMethod
			dlg.currentField = m_oOptionValue.currentFieldName
			dlg.expressions = New ArrayList(m_oOptionValue.shapeColorExp)
			If (dlg.ShowDialog() = DialogResult.OK) Then
				m_oOptionValue.shapeColor = dlg.color
				m_oOptionValue.shapeColorMode = dlg.colorMode + 1
				m_oOptionValue.shapeColorMethod = dlg.colorMethod
				m_oOptionValue.currentFieldName = dlg.currentField
				m_oOptionValue.shapeColorExp = dlg.expressions
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("BtnShapeColor_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub BtnColor_Click(ByVal sender As System.Object,  _
	 ByVal e As System.EventArgs) _
	 Handles m_BtnAttdefColor.Click, m_BtnTextColor.Click
		Try
			Dim dlgColor As New Autodesk.AutoCAD.Windows.ColorDialog

			' One handler serves both colour buttons. The sender picks which stored colour the
			' dialog starts from, and which colour and swatch take the result.
			If (sender Is m_BtnAttdefColor) Then
				dlgColor.Color = m_oAttdefAcadColor
			ElseIf (sender Is m_BtnTextColor) Then
				dlgColor.Color = m_oTextAcadColor
			End If

			' ByBlock and ByLayer are left out of the dialog, so the result is a fixed colour the
			' swatch can show.
			dlgColor.IncludeByBlockByLayer = False

			If (dlgColor.ShowDialog() = DialogResult.OK) Then
				If (sender Is m_BtnAttdefColor) Then
					m_oAttdefAcadColor = dlgColor.Color
					m_PBoxAttdefColor.BackColor = m_oAttdefAcadColor.ColorValue
				ElseIf (sender Is m_BtnTextColor) Then
					m_oTextAcadColor = dlgColor.Color
					m_PBoxTextColor.BackColor = m_oTextAcadColor.ColorValue
				End If
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("BtnColor_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try

	End Sub

	Private Sub BtnTextPosition_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles m_BtnAttribPos.Click, m_BtnTextPos.Click
		Try
			Dim dlg As New DlgTextPosition
			Dim positionProperty As New TextPositionProperty
			' The dialog starts from the style's horizontal and vertical modes joined by Mode2Pos,
			' the stored stack value, and the position read back from the list text. A list entry
			' picked since load is therefore what it opens with.
			If (sender Is m_BtnAttribPos) Then
				positionProperty.justify = Mode2Pos(m_oOptionValue.attdefStyleProperty.horizontalmode, _
				m_oOptionValue.attdefStyleProperty.verticalmode)
				positionProperty.stack = m_oOptionValue.attdefStack
				positionProperty.position = TextPositionProperty.GetPositionInBoundBlock(m_CmbAttdefPos.Text)
			ElseIf (sender Is m_BtnTextPos) Then
				positionProperty.justify = Mode2Pos(m_oOptionValue.textStyleProperty.horizontalmode, _
				m_oOptionValue.textStyleProperty.verticalmode)
				positionProperty.stack = m_oOptionValue.textStack
				positionProperty.position = TextPositionProperty.GetPositionInBoundBlock(m_CmbTextPos.Text)
			End If
			dlg.text_position = positionProperty
			If (dlg.ShowDialog = DialogResult.OK) Then
				positionProperty = dlg.text_position
				' On OK the position and stack are stored. Pos2Mode is given the justification
				' along with the style's two mode fields, mirroring the Mode2Pos call above, and
				' the list shows the new alignment text.
				If (sender Is m_BtnAttribPos) Then
					m_oOptionValue.attdefPosition = positionProperty.position
					m_oOptionValue.attdefStack = positionProperty.stack
					Pos2Mode(positionProperty.justify, m_oOptionValue.attdefStyleProperty.horizontalmode, _
					m_oOptionValue.attdefStyleProperty.verticalmode)
					m_CmbAttdefPos.Text = positionProperty.GetAlignString()
				ElseIf (sender Is m_BtnTextPos) Then
					m_oOptionValue.textPosition = positionProperty.position
					m_oOptionValue.textStack = positionProperty.stack
					Pos2Mode(positionProperty.justify, m_oOptionValue.textStyleProperty.horizontalmode, _
					m_oOptionValue.textStyleProperty.verticalmode)
					m_CmbTextPos.Text = positionProperty.GetAlignString()
				End If

			End If

		Catch ex As System.Exception
			Call ErrMsgBox("BtnTextPosition_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
	Handles m_LinkLabel1.LinkClicked
		Try
			' The link is marked visited, then its LinkData is started with the "open" verb; a
			' failure to start is reported through ErrMsgBox.
			m_LinkLabel1.Links.Item(0).Visited = True
			Dim p As New Process
			p.StartInfo.Verb = "open"
			p.StartInfo.FileName = e.Link.LinkData.ToString
			p.Start()
		Catch ex As System.Exception
			Call ErrMsgBox("LinkLabel1_LinkClicked", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub BtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_BtnHelp.Click
		Dim module_ As System.Reflection.Module
		Dim modules As System.Reflection.Module()
		Dim shpioasm As System.Reflection.Assembly
		Dim fullName As String
		Dim dirName As String
		Try
			Dim theprocess As System.Diagnostics.Process
			Dim helpfilename As String
			' The help file is looked for beside the first module of the running assembly; with no
			' module, a plain message is shown and nothing starts.
			shpioasm = System.Reflection.Assembly.GetExecutingAssembly
			modules = shpioasm.GetModules
			If (0 = modules.Length) Then
				MsgBox("Error:No Module")
				Exit Sub
			End If
			module_ = modules(0)
			fullName = module_.FullyQualifiedName
			dirName = System.IO.Path.GetDirectoryName(fullName)

			helpfilename = System.IO.Path.Combine(dirName, "shapereader.chm")

			theprocess = New System.Diagnostics.Process
			theprocess.StartInfo.FileName = helpfilename
			theprocess.Start()

		Catch ex As System.Exception
			Call ErrMsgBox("BtnHelp_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub EditAttdefHeight_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
	Handles m_EditAttdefHeight.Validating
		Dim value As Double
		Try
			' Checking is skipped while ActiveControl is the box itself, Cancel or Help, so the
			' user can still cancel or open help with an invalid entry.
			If Me.ActiveControl Is m_EditAttdefHeight Or _
			Me.ActiveControl Is Cancel_Button Or Me.ActiveControl Is m_BtnHelp Then
				Exit Sub
			End If
			' Text that doesn't parse, such as "abc", and values of zero or less, such as "0" or
			' "-2", cancel leaving the box and show the same message; "0.5" passes.
			If Not Double.TryParse(m_EditAttdefHeight.Text, value) Then
				e.Cancel = True
				MsgBox(My.Resources.IDS_ERR_DOUBLE)
			ElseIf value <= 0.0# Then
				e.Cancel = True
				MsgBox(My.Resources.IDS_ERR_DOUBLE)
			End If

		Catch ex As System.Exception
			Call ErrMsgBox("EditAttdefHeight_Validating", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub EditTextHeight_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
	Handles m_EditTextHeight.Validating
		Dim value As Double
		Try
			' Applies the same checks as the attribute height, to the text height.
			If Me.ActiveControl Is m_EditTextHeight Or _
			Me.ActiveControl Is Cancel_Button Or Me.ActiveControl Is m_BtnHelp Then
				Exit Sub
			End If
			If Not Double.TryParse(m_EditTextHeight.Text, value) Then
				e.Cancel = True
				MsgBox(My.Resources.IDS_ERR_DOUBLE)
			ElseIf value <= 0.0# Then
				e.Cancel = True
				MsgBox(My.Resources.IDS_ERR_DOUBLE)
			End If

		Catch ex As System.Exception
			Call ErrMsgBox("EditTextHeight_Validating", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

	Private Sub EditHatchScale_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
	Handles m_EditHatchScale.Validating
		Dim value As Double
		Try
			' Applies the same checks again, to the typed hatch scale.
			If Me.ActiveControl Is m_EditHatchScale Or _
			Me.ActiveControl Is Cancel_Button Or Me.ActiveControl Is m_BtnHelp Then
				Exit Sub
			End If
			If Not Double.TryParse(m_EditHatchScale.Text, value) Then
				e.Cancel = True
				MsgBox(My.Resources.IDS_ERR_DOUBLE)
			ElseIf value <= 0.0# Then
				e.Cancel = True
				MsgBox(My.Resources.IDS_ERR_DOUBLE)
			End If

		Catch ex As System.Exception
			Call ErrMsgBox("EditHatchScale_Validating", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try

	End Sub

	Private Sub CBoxHatchScaleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_CBoxHatchScaleAuto.CheckedChanged
		' With the auto scale checked, the typed scale box is disabled.
		m_EditHatchScale.Enabled = Not (m_CBoxHatchScaleAuto.Checked)
	End Sub

	Private Sub CmbMValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles m_CmbMValue.SelectedIndexChanged
		Try
			' Skipped during load, so assigning the saved index doesn't run this.
			If m_bInitDialog Then
				Exit Sub
			End If

			' Indexes 0 and 1 always disable the spinner and its label. Index 2 enables them only
			' when m_CBoxMValue is checked, so the spinner, loaded from mvalueDec, is editable
			' only for the double type.
			If (m_CmbMValue.SelectedIndex < 2) Then
				m_LabelMValue.Enabled = False
				m_SpinMValue.Enabled = False
			Else
				m_LabelMValue.Enabled = m_CBoxMValue.Checked
				m_SpinMValue.Enabled = m_CBoxMValue.Checked
			End If
		Catch ex As System.Exception
			Call ErrMsgBox("CmbMValue_SelectedIndexChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, _
			MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
		End Try
	End Sub

End Class
End Namespace
