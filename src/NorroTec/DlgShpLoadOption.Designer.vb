Namespace NorroTec
Partial Class DlgShpLoadOption
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim Panel3 As System.Windows.Forms.Panel
        Dim Panel4 As System.Windows.Forms.Panel
        Dim PictureBox1 As System.Windows.Forms.PictureBox
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgShpLoadOption))
        Me.m_CListCreateText = New System.Windows.Forms.CheckedListBox
        Me.m_LabelCreateText = New System.Windows.Forms.Label
        Me.m_GBoxTextStyle = New System.Windows.Forms.GroupBox
        Me.m_CmbTextPos = New System.Windows.Forms.ComboBox
        Me.m_LabelTextPos = New System.Windows.Forms.Label
        Me.m_CBoxTextColor = New System.Windows.Forms.CheckBox
        Me.m_BtnTextPos = New System.Windows.Forms.Button
        Me.m_GBoxTextLayer = New System.Windows.Forms.GroupBox
        Me.m_EditTextLayerName = New System.Windows.Forms.TextBox
        Me.m_LabelTextLayerName = New System.Windows.Forms.Label
        Me.m_RadioTextLayer3 = New System.Windows.Forms.RadioButton
        Me.m_RadioTextLayer2 = New System.Windows.Forms.RadioButton
        Me.m_RadioTextLayer1 = New System.Windows.Forms.RadioButton
        Me.m_BtnTextLayerName = New System.Windows.Forms.Button
        Me.m_BtnTextColor = New System.Windows.Forms.Button
        Me.m_PBoxTextColor = New System.Windows.Forms.PictureBox
        Me.m_CmbTextStyle = New System.Windows.Forms.ComboBox
        Me.m_EditTextHeight = New System.Windows.Forms.TextBox
        Me.m_LabelTextHeight = New System.Windows.Forms.Label
        Me.m_LabelTextColor = New System.Windows.Forms.Label
        Me.m_LabelTextStyle = New System.Windows.Forms.Label
        Me.m_LabelProductName = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.m_BtnHelp = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.m_TabPageGeneral = New System.Windows.Forms.TabPage
        Me.m_GBoxMValue = New System.Windows.Forms.GroupBox
        Me.m_LabelMValue = New System.Windows.Forms.Label
        Me.m_SpinMValue = New System.Windows.Forms.NumericUpDown
        Me.m_CmbMValue = New System.Windows.Forms.ComboBox
        Me.m_LabelMValueType = New System.Windows.Forms.Label
        Me.m_CBoxMValue = New System.Windows.Forms.CheckBox
        Me.m_GBoxPolygon = New System.Windows.Forms.GroupBox
        Me.m_LabelHatch = New System.Windows.Forms.Label
        Me.m_GBoxHatchScale = New System.Windows.Forms.GroupBox
        Me.m_EditHatchScale = New System.Windows.Forms.TextBox
        Me.m_CBoxHatchScaleAuto = New System.Windows.Forms.CheckBox
        Me.m_CmbHatch = New System.Windows.Forms.ComboBox
        Me.m_BtnColor = New System.Windows.Forms.Button
        Me.m_BtnLayer = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.m_LabelRangeMax = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.m_LabelField = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.m_LabelRangeMin = New System.Windows.Forms.Label
        Me.m_LabelRecord = New System.Windows.Forms.Label
        Me.m_LabelShapeType = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.m_LabelShpFilename = New System.Windows.Forms.Label
        Me.m_CmbPath = New System.Windows.Forms.ComboBox
        Me.m_BtnPath = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.m_TabPageAttrib = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.m_LabelAttrib = New System.Windows.Forms.Label
        Me.m_CListAttrib = New System.Windows.Forms.CheckedListBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.m_GBoxAttribMode = New System.Windows.Forms.GroupBox
        Me.m_GBoxAttdefProperty = New System.Windows.Forms.GroupBox
        Me.m_CmbAttdefPos = New System.Windows.Forms.ComboBox
        Me.m_LabelAttdefLayer2 = New System.Windows.Forms.Label
        Me.m_LabelAttdefPos = New System.Windows.Forms.Label
        Me.m_LabelAttdefLayer = New System.Windows.Forms.Label
        Me.m_CBoxAttdefColor = New System.Windows.Forms.CheckBox
        Me.m_BtnAttribPos = New System.Windows.Forms.Button
        Me.m_BtnAttdefColor = New System.Windows.Forms.Button
        Me.m_PBoxAttdefColor = New System.Windows.Forms.PictureBox
        Me.m_LabelAttdefColor = New System.Windows.Forms.Label
        Me.m_CmbAttdefStyle = New System.Windows.Forms.ComboBox
        Me.m_EditAttdefHeight = New System.Windows.Forms.TextBox
        Me.m_LabelAttdefHeight = New System.Windows.Forms.Label
        Me.m_LabelAttdefStyle = New System.Windows.Forms.Label
        Me.m_RadioAttrib3 = New System.Windows.Forms.RadioButton
        Me.m_RadioAttrib2 = New System.Windows.Forms.RadioButton
        Me.m_RadioAttrib1 = New System.Windows.Forms.RadioButton
        Me.m_CBoxLoadAttrib = New System.Windows.Forms.CheckBox
        Me.m_TabPageCreateText = New System.Windows.Forms.TabPage
        Me.m_CBoxCreateText = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.m_TabPageVersion = New System.Windows.Forms.TabPage
        Me.m_LinkLabel1 = New System.Windows.Forms.LinkLabel
        Panel3 = New System.Windows.Forms.Panel
        Panel4 = New System.Windows.Forms.Panel
        PictureBox1 = New System.Windows.Forms.PictureBox
        Label2 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label
        Panel3.SuspendLayout()
        Panel4.SuspendLayout()
        Me.m_GBoxTextStyle.SuspendLayout()
        Me.m_GBoxTextLayer.SuspendLayout()
        CType(Me.m_PBoxTextColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.m_TabPageGeneral.SuspendLayout()
        Me.m_GBoxMValue.SuspendLayout()
        CType(Me.m_SpinMValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.m_GBoxPolygon.SuspendLayout()
        Me.m_GBoxHatchScale.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.m_TabPageAttrib.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.m_GBoxAttribMode.SuspendLayout()
        Me.m_GBoxAttdefProperty.SuspendLayout()
        CType(Me.m_PBoxAttdefColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.m_TabPageCreateText.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.m_TabPageVersion.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Panel3.Controls.Add(Me.m_CListCreateText)
        Panel3.Controls.Add(Me.m_LabelCreateText)
        Panel3.Location = New System.Drawing.Point(3, 3)
        Panel3.Name = "Panel3"
        Panel3.Size = New System.Drawing.Size(217, 309)
        Panel3.TabIndex = 0
        '
        'm_CListCreateText
        '
        Me.m_CListCreateText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.m_CListCreateText.CheckOnClick = True
        Me.m_CListCreateText.FormattingEnabled = True
        Me.m_CListCreateText.Location = New System.Drawing.Point(5, 21)
        Me.m_CListCreateText.Name = "m_CListCreateText"
        Me.m_CListCreateText.Size = New System.Drawing.Size(207, 284)
        Me.m_CListCreateText.TabIndex = 3
        '
        'm_LabelCreateText
        '
        Me.m_LabelCreateText.AutoSize = True
        Me.m_LabelCreateText.Location = New System.Drawing.Point(3, 3)
        Me.m_LabelCreateText.Margin = New System.Windows.Forms.Padding(3)
        Me.m_LabelCreateText.Name = "m_LabelCreateText"
        Me.m_LabelCreateText.Size = New System.Drawing.Size(123, 12)
        Me.m_LabelCreateText.TabIndex = 2
        Me.m_LabelCreateText.Text = "出力するシェープ属性(&T)"
        Me.m_LabelCreateText.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel4
        '
        Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Panel4.Controls.Add(Me.m_GBoxTextStyle)
        Panel4.Location = New System.Drawing.Point(226, 3)
        Panel4.Name = "Panel4"
        Panel4.Size = New System.Drawing.Size(304, 309)
        Panel4.TabIndex = 1
        '
        'm_GBoxTextStyle
        '
        Me.m_GBoxTextStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_CmbTextPos)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_LabelTextPos)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_CBoxTextColor)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_BtnTextPos)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_GBoxTextLayer)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_BtnTextColor)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_PBoxTextColor)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_CmbTextStyle)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_EditTextHeight)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_LabelTextHeight)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_LabelTextColor)
        Me.m_GBoxTextStyle.Controls.Add(Me.m_LabelTextStyle)
        Me.m_GBoxTextStyle.Location = New System.Drawing.Point(3, 3)
        Me.m_GBoxTextStyle.Name = "m_GBoxTextStyle"
        Me.m_GBoxTextStyle.Size = New System.Drawing.Size(296, 302)
        Me.m_GBoxTextStyle.TabIndex = 4
        Me.m_GBoxTextStyle.TabStop = False
        Me.m_GBoxTextStyle.Text = "文字スタイル"
        '
        'm_CmbTextPos
        '
        Me.m_CmbTextPos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbTextPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbTextPos.FormattingEnabled = True
        Me.m_CmbTextPos.Location = New System.Drawing.Point(98, 122)
        Me.m_CmbTextPos.Name = "m_CmbTextPos"
        Me.m_CmbTextPos.Size = New System.Drawing.Size(116, 20)
        Me.m_CmbTextPos.TabIndex = 8
        '
        'm_LabelTextPos
        '
        Me.m_LabelTextPos.AutoEllipsis = True
        Me.m_LabelTextPos.Location = New System.Drawing.Point(9, 123)
        Me.m_LabelTextPos.Name = "m_LabelTextPos"
        Me.m_LabelTextPos.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelTextPos.TabIndex = 7
        Me.m_LabelTextPos.Text = "位置(&P)："
        Me.m_LabelTextPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_CBoxTextColor
        '
        Me.m_CBoxTextColor.AutoSize = True
        Me.m_CBoxTextColor.Location = New System.Drawing.Point(98, 96)
        Me.m_CBoxTextColor.Name = "m_CBoxTextColor"
        Me.m_CBoxTextColor.Size = New System.Drawing.Size(132, 16)
        Me.m_CBoxTextColor.TabIndex = 6
        Me.m_CBoxTextColor.Text = "図形と同じ色にする(&F)"
        Me.m_CBoxTextColor.UseVisualStyleBackColor = True
        '
        'm_BtnTextPos
        '
        Me.m_BtnTextPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnTextPos.Location = New System.Drawing.Point(220, 120)
        Me.m_BtnTextPos.Name = "m_BtnTextPos"
        Me.m_BtnTextPos.Size = New System.Drawing.Size(70, 23)
        Me.m_BtnTextPos.TabIndex = 9
        Me.m_BtnTextPos.Text = "設定(&E)..."
        Me.m_BtnTextPos.UseVisualStyleBackColor = True
        '
        'm_GBoxTextLayer
        '
        Me.m_GBoxTextLayer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GBoxTextLayer.Controls.Add(Me.m_EditTextLayerName)
        Me.m_GBoxTextLayer.Controls.Add(Me.m_LabelTextLayerName)
        Me.m_GBoxTextLayer.Controls.Add(Me.m_RadioTextLayer3)
        Me.m_GBoxTextLayer.Controls.Add(Me.m_RadioTextLayer2)
        Me.m_GBoxTextLayer.Controls.Add(Me.m_RadioTextLayer1)
        Me.m_GBoxTextLayer.Controls.Add(Me.m_BtnTextLayerName)
        Me.m_GBoxTextLayer.Location = New System.Drawing.Point(6, 150)
        Me.m_GBoxTextLayer.Name = "m_GBoxTextLayer"
        Me.m_GBoxTextLayer.Size = New System.Drawing.Size(284, 137)
        Me.m_GBoxTextLayer.TabIndex = 10
        Me.m_GBoxTextLayer.TabStop = False
        Me.m_GBoxTextLayer.Text = "画層"
        '
        'm_EditTextLayerName
        '
        Me.m_EditTextLayerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EditTextLayerName.Location = New System.Drawing.Point(92, 80)
        Me.m_EditTextLayerName.Name = "m_EditTextLayerName"
        Me.m_EditTextLayerName.Size = New System.Drawing.Size(186, 19)
        Me.m_EditTextLayerName.TabIndex = 4
        '
        'm_LabelTextLayerName
        '
        Me.m_LabelTextLayerName.AutoEllipsis = True
        Me.m_LabelTextLayerName.Location = New System.Drawing.Point(3, 80)
        Me.m_LabelTextLayerName.Name = "m_LabelTextLayerName"
        Me.m_LabelTextLayerName.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelTextLayerName.TabIndex = 3
        Me.m_LabelTextLayerName.Text = "画層名(&L)："
        Me.m_LabelTextLayerName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_RadioTextLayer3
        '
        Me.m_RadioTextLayer3.AutoSize = True
        Me.m_RadioTextLayer3.Location = New System.Drawing.Point(6, 62)
        Me.m_RadioTextLayer3.Name = "m_RadioTextLayer3"
        Me.m_RadioTextLayer3.Size = New System.Drawing.Size(95, 16)
        Me.m_RadioTextLayer3.TabIndex = 2
        Me.m_RadioTextLayer3.TabStop = True
        Me.m_RadioTextLayer3.Text = "単一の画層(&3)"
        Me.m_RadioTextLayer3.UseVisualStyleBackColor = True
        '
        'm_RadioTextLayer2
        '
        Me.m_RadioTextLayer2.AutoSize = True
        Me.m_RadioTextLayer2.Location = New System.Drawing.Point(6, 40)
        Me.m_RadioTextLayer2.Name = "m_RadioTextLayer2"
        Me.m_RadioTextLayer2.Size = New System.Drawing.Size(137, 16)
        Me.m_RadioTextLayer2.TabIndex = 1
        Me.m_RadioTextLayer2.TabStop = True
        Me.m_RadioTextLayer2.Text = "属性名で画層を作る(&2)"
        Me.m_RadioTextLayer2.UseVisualStyleBackColor = True
        '
        'm_RadioTextLayer1
        '
        Me.m_RadioTextLayer1.AutoSize = True
        Me.m_RadioTextLayer1.Location = New System.Drawing.Point(6, 18)
        Me.m_RadioTextLayer1.Name = "m_RadioTextLayer1"
        Me.m_RadioTextLayer1.Size = New System.Drawing.Size(114, 16)
        Me.m_RadioTextLayer1.TabIndex = 0
        Me.m_RadioTextLayer1.TabStop = True
        Me.m_RadioTextLayer1.Text = "図形と同じ画層(&1)"
        Me.m_RadioTextLayer1.UseVisualStyleBackColor = True
        '
        'm_BtnTextLayerName
        '
        Me.m_BtnTextLayerName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnTextLayerName.Location = New System.Drawing.Point(208, 105)
        Me.m_BtnTextLayerName.Name = "m_BtnTextLayerName"
        Me.m_BtnTextLayerName.Size = New System.Drawing.Size(70, 23)
        Me.m_BtnTextLayerName.TabIndex = 5
        Me.m_BtnTextLayerName.Text = "設定(&D)..."
        Me.m_BtnTextLayerName.UseVisualStyleBackColor = True
        '
        'm_BtnTextColor
        '
        Me.m_BtnTextColor.Location = New System.Drawing.Point(146, 69)
        Me.m_BtnTextColor.Name = "m_BtnTextColor"
        Me.m_BtnTextColor.Size = New System.Drawing.Size(70, 23)
        Me.m_BtnTextColor.TabIndex = 5
        Me.m_BtnTextColor.Text = "参照(&C)..."
        Me.m_BtnTextColor.UseVisualStyleBackColor = True
        '
        'm_PBoxTextColor
        '
        Me.m_PBoxTextColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.m_PBoxTextColor.Location = New System.Drawing.Point(98, 71)
        Me.m_PBoxTextColor.Name = "m_PBoxTextColor"
        Me.m_PBoxTextColor.Size = New System.Drawing.Size(42, 19)
        Me.m_PBoxTextColor.TabIndex = 26
        Me.m_PBoxTextColor.TabStop = False
        '
        'm_CmbTextStyle
        '
        Me.m_CmbTextStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbTextStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbTextStyle.FormattingEnabled = True
        Me.m_CmbTextStyle.Location = New System.Drawing.Point(98, 18)
        Me.m_CmbTextStyle.Name = "m_CmbTextStyle"
        Me.m_CmbTextStyle.Size = New System.Drawing.Size(192, 20)
        Me.m_CmbTextStyle.TabIndex = 1
        '
        'm_EditTextHeight
        '
        Me.m_EditTextHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EditTextHeight.Location = New System.Drawing.Point(98, 43)
        Me.m_EditTextHeight.Name = "m_EditTextHeight"
        Me.m_EditTextHeight.Size = New System.Drawing.Size(192, 19)
        Me.m_EditTextHeight.TabIndex = 3
        '
        'm_LabelTextHeight
        '
        Me.m_LabelTextHeight.AutoEllipsis = True
        Me.m_LabelTextHeight.Location = New System.Drawing.Point(9, 44)
        Me.m_LabelTextHeight.Name = "m_LabelTextHeight"
        Me.m_LabelTextHeight.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelTextHeight.TabIndex = 2
        Me.m_LabelTextHeight.Text = "高さ(&H)："
        Me.m_LabelTextHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelTextColor
        '
        Me.m_LabelTextColor.AutoEllipsis = True
        Me.m_LabelTextColor.Location = New System.Drawing.Point(9, 71)
        Me.m_LabelTextColor.Name = "m_LabelTextColor"
        Me.m_LabelTextColor.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelTextColor.TabIndex = 4
        Me.m_LabelTextColor.Text = "色："
        Me.m_LabelTextColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelTextStyle
        '
        Me.m_LabelTextStyle.AutoEllipsis = True
        Me.m_LabelTextStyle.Location = New System.Drawing.Point(9, 19)
        Me.m_LabelTextStyle.Name = "m_LabelTextStyle"
        Me.m_LabelTextStyle.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelTextStyle.TabIndex = 0
        Me.m_LabelTextStyle.Text = "スタイル名(&S)："
        Me.m_LabelTextStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        PictureBox1.Image = Global.norroTec.SYVAVIA.My.Resources.Resources.shapereader
        PictureBox1.Location = New System.Drawing.Point(66, 42)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New System.Drawing.Size(32, 32)
        PictureBox1.TabIndex = 0
        PictureBox1.TabStop = False
        '
        'm_LabelProductName
        '
        Me.m_LabelProductName.AutoSize = True
        Me.m_LabelProductName.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_LabelProductName.Location = New System.Drawing.Point(104, 33)
        Me.m_LabelProductName.Name = "m_LabelProductName"
        Me.m_LabelProductName.Size = New System.Drawing.Size(181, 18)
        Me.m_LabelProductName.TabIndex = 1
        Me.m_LabelProductName.Text = "Shape Reader Ver.1.00"
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(104, 65)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(125, 12)
        Label2.TabIndex = 2
        Label2.Text = "2009 PIPE DESIGN, Inc."
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(105, 86)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(102, 12)
        Label3.TabIndex = 3
        Label3.Text = "All rights reserved."
        '
        'Label4
        '
        Label4.AutoSize = True
        Label4.Location = New System.Drawing.Point(64, 121)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(370, 12)
        Label4.TabIndex = 5
        Label4.Text = "This product includes Shapefile C Library written by Frank Warmerdam."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.m_BtnHelp, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(298, 385)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(263, 33)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.CausesValidation = False
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(182, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(74, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(95, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(74, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'm_BtnHelp
        '
        Me.m_BtnHelp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.m_BtnHelp.CausesValidation = False
        Me.m_BtnHelp.Location = New System.Drawing.Point(7, 4)
        Me.m_BtnHelp.Name = "m_BtnHelp"
        Me.m_BtnHelp.Size = New System.Drawing.Size(74, 24)
        Me.m_BtnHelp.TabIndex = 2
        Me.m_BtnHelp.Text = "ヘルプ"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.m_TabPageGeneral)
        Me.TabControl1.Controls.Add(Me.m_TabPageAttrib)
        Me.TabControl1.Controls.Add(Me.m_TabPageCreateText)
        Me.TabControl1.Controls.Add(Me.m_TabPageVersion)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(549, 371)
        Me.TabControl1.TabIndex = 1
        '
        'm_TabPageGeneral
        '
        Me.m_TabPageGeneral.Controls.Add(Me.m_GBoxMValue)
        Me.m_TabPageGeneral.Controls.Add(Me.m_GBoxPolygon)
        Me.m_TabPageGeneral.Controls.Add(Me.m_BtnColor)
        Me.m_TabPageGeneral.Controls.Add(Me.m_BtnLayer)
        Me.m_TabPageGeneral.Controls.Add(Me.GroupBox1)
        Me.m_TabPageGeneral.Controls.Add(Me.m_CmbPath)
        Me.m_TabPageGeneral.Controls.Add(Me.m_BtnPath)
        Me.m_TabPageGeneral.Controls.Add(Me.Label6)
        Me.m_TabPageGeneral.Location = New System.Drawing.Point(4, 22)
        Me.m_TabPageGeneral.Name = "m_TabPageGeneral"
        Me.m_TabPageGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.m_TabPageGeneral.Size = New System.Drawing.Size(541, 345)
        Me.m_TabPageGeneral.TabIndex = 2
        Me.m_TabPageGeneral.Text = "全般"
        Me.m_TabPageGeneral.UseVisualStyleBackColor = True
        '
        'm_GBoxMValue
        '
        Me.m_GBoxMValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GBoxMValue.Controls.Add(Me.m_LabelMValue)
        Me.m_GBoxMValue.Controls.Add(Me.m_SpinMValue)
        Me.m_GBoxMValue.Controls.Add(Me.m_CmbMValue)
        Me.m_GBoxMValue.Controls.Add(Me.m_LabelMValueType)
        Me.m_GBoxMValue.Controls.Add(Me.m_CBoxMValue)
        Me.m_GBoxMValue.Location = New System.Drawing.Point(262, 50)
        Me.m_GBoxMValue.Name = "m_GBoxMValue"
        Me.m_GBoxMValue.Size = New System.Drawing.Size(259, 115)
        Me.m_GBoxMValue.TabIndex = 4
        Me.m_GBoxMValue.TabStop = False
        Me.m_GBoxMValue.Text = "M値"
        '
        'm_LabelMValue
        '
        Me.m_LabelMValue.AutoSize = True
        Me.m_LabelMValue.Location = New System.Drawing.Point(25, 80)
        Me.m_LabelMValue.Name = "m_LabelMValue"
        Me.m_LabelMValue.Size = New System.Drawing.Size(111, 12)
        Me.m_LabelMValue.TabIndex = 3
        Me.m_LabelMValue.Text = "小数点以下桁数(&D)："
        '
        'm_SpinMValue
        '
        Me.m_SpinMValue.Location = New System.Drawing.Point(142, 78)
        Me.m_SpinMValue.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.m_SpinMValue.Name = "m_SpinMValue"
        Me.m_SpinMValue.Size = New System.Drawing.Size(94, 19)
        Me.m_SpinMValue.TabIndex = 4
        '
        'm_CmbMValue
        '
        Me.m_CmbMValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbMValue.FormattingEnabled = True
        Me.m_CmbMValue.Items.AddRange(New Object() {"文字列", "整数", "実数"})
        Me.m_CmbMValue.Location = New System.Drawing.Point(73, 44)
        Me.m_CmbMValue.Name = "m_CmbMValue"
        Me.m_CmbMValue.Size = New System.Drawing.Size(163, 20)
        Me.m_CmbMValue.TabIndex = 2
        '
        'm_LabelMValueType
        '
        Me.m_LabelMValueType.AutoSize = True
        Me.m_LabelMValueType.Location = New System.Drawing.Point(25, 47)
        Me.m_LabelMValueType.Name = "m_LabelMValueType"
        Me.m_LabelMValueType.Size = New System.Drawing.Size(42, 12)
        Me.m_LabelMValueType.TabIndex = 1
        Me.m_LabelMValueType.Text = "型((&T)："
        '
        'm_CBoxMValue
        '
        Me.m_CBoxMValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CBoxMValue.AutoSize = True
        Me.m_CBoxMValue.Location = New System.Drawing.Point(15, 18)
        Me.m_CBoxMValue.Name = "m_CBoxMValue"
        Me.m_CBoxMValue.Size = New System.Drawing.Size(134, 16)
        Me.m_CBoxMValue.TabIndex = 0
        Me.m_CBoxMValue.Text = "属性として出力する(&M)"
        Me.m_CBoxMValue.UseVisualStyleBackColor = True
        '
        'm_GBoxPolygon
        '
        Me.m_GBoxPolygon.Controls.Add(Me.m_LabelHatch)
        Me.m_GBoxPolygon.Controls.Add(Me.m_GBoxHatchScale)
        Me.m_GBoxPolygon.Controls.Add(Me.m_CmbHatch)
        Me.m_GBoxPolygon.Location = New System.Drawing.Point(15, 229)
        Me.m_GBoxPolygon.Name = "m_GBoxPolygon"
        Me.m_GBoxPolygon.Size = New System.Drawing.Size(307, 110)
        Me.m_GBoxPolygon.TabIndex = 5
        Me.m_GBoxPolygon.TabStop = False
        Me.m_GBoxPolygon.Text = "ポリゴン"
        '
        'm_LabelHatch
        '
        Me.m_LabelHatch.AutoEllipsis = True
        Me.m_LabelHatch.AutoSize = True
        Me.m_LabelHatch.Location = New System.Drawing.Point(11, 21)
        Me.m_LabelHatch.Name = "m_LabelHatch"
        Me.m_LabelHatch.Size = New System.Drawing.Size(112, 12)
        Me.m_LabelHatch.TabIndex = 0
        Me.m_LabelHatch.Text = "塗りつぶしパターン(&H)："
        Me.m_LabelHatch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_GBoxHatchScale
        '
        Me.m_GBoxHatchScale.Controls.Add(Me.m_EditHatchScale)
        Me.m_GBoxHatchScale.Controls.Add(Me.m_CBoxHatchScaleAuto)
        Me.m_GBoxHatchScale.Location = New System.Drawing.Point(8, 44)
        Me.m_GBoxHatchScale.Name = "m_GBoxHatchScale"
        Me.m_GBoxHatchScale.Size = New System.Drawing.Size(249, 53)
        Me.m_GBoxHatchScale.TabIndex = 2
        Me.m_GBoxHatchScale.TabStop = False
        Me.m_GBoxHatchScale.Text = "ハッチスケール"
        '
        'm_EditHatchScale
        '
        Me.m_EditHatchScale.Location = New System.Drawing.Point(102, 20)
        Me.m_EditHatchScale.Name = "m_EditHatchScale"
        Me.m_EditHatchScale.Size = New System.Drawing.Size(116, 19)
        Me.m_EditHatchScale.TabIndex = 1
        '
        'm_CBoxHatchScaleAuto
        '
        Me.m_CBoxHatchScaleAuto.AutoSize = True
        Me.m_CBoxHatchScaleAuto.Location = New System.Drawing.Point(32, 22)
        Me.m_CBoxHatchScaleAuto.Name = "m_CBoxHatchScaleAuto"
        Me.m_CBoxHatchScaleAuto.Size = New System.Drawing.Size(64, 16)
        Me.m_CBoxHatchScaleAuto.TabIndex = 0
        Me.m_CBoxHatchScaleAuto.Text = "自動(&A)"
        Me.m_CBoxHatchScaleAuto.UseVisualStyleBackColor = True
        '
        'm_CmbHatch
        '
        Me.m_CmbHatch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbHatch.FormattingEnabled = True
        Me.m_CmbHatch.Location = New System.Drawing.Point(129, 18)
        Me.m_CmbHatch.Name = "m_CmbHatch"
        Me.m_CmbHatch.Size = New System.Drawing.Size(164, 20)
        Me.m_CmbHatch.Sorted = True
        Me.m_CmbHatch.TabIndex = 1
        '
        'm_BtnColor
        '
        Me.m_BtnColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnColor.Location = New System.Drawing.Point(427, 220)
        Me.m_BtnColor.Name = "m_BtnColor"
        Me.m_BtnColor.Size = New System.Drawing.Size(94, 24)
        Me.m_BtnColor.TabIndex = 7
        Me.m_BtnColor.Text = "色(&C)..."
        Me.m_BtnColor.UseVisualStyleBackColor = True
        '
        'm_BtnLayer
        '
        Me.m_BtnLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnLayer.Location = New System.Drawing.Point(427, 179)
        Me.m_BtnLayer.Name = "m_BtnLayer"
        Me.m_BtnLayer.Size = New System.Drawing.Size(94, 24)
        Me.m_BtnLayer.TabIndex = 6
        Me.m_BtnLayer.Text = "画層(&L)..."
        Me.m_BtnLayer.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.m_LabelRangeMax)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.m_LabelField)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.m_LabelRangeMin)
        Me.GroupBox1.Controls.Add(Me.m_LabelRecord)
        Me.GroupBox1.Controls.Add(Me.m_LabelShapeType)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.m_LabelShpFilename)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 50)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(241, 172)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "シェープファイル情報"
        '
        'm_LabelRangeMax
        '
        Me.m_LabelRangeMax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelRangeMax.Location = New System.Drawing.Point(84, 141)
        Me.m_LabelRangeMax.Name = "m_LabelRangeMax"
        Me.m_LabelRangeMax.Size = New System.Drawing.Size(151, 12)
        Me.m_LabelRangeMax.TabIndex = 10
        Me.m_LabelRangeMax.Text = "(123,456,789)"
        Me.m_LabelRangeMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 141)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(67, 12)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "範囲(最大)："
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelField
        '
        Me.m_LabelField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelField.Location = New System.Drawing.Point(84, 93)
        Me.m_LabelField.Name = "m_LabelField"
        Me.m_LabelField.Size = New System.Drawing.Size(151, 12)
        Me.m_LabelField.TabIndex = 6
        Me.m_LabelField.Text = "99999"
        Me.m_LabelField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(31, 93)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(47, 12)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "属性数："
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelRangeMin
        '
        Me.m_LabelRangeMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelRangeMin.Location = New System.Drawing.Point(84, 116)
        Me.m_LabelRangeMin.Name = "m_LabelRangeMin"
        Me.m_LabelRangeMin.Size = New System.Drawing.Size(151, 12)
        Me.m_LabelRangeMin.TabIndex = 8
        Me.m_LabelRangeMin.Text = "(123,456,789)"
        Me.m_LabelRangeMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_LabelRecord
        '
        Me.m_LabelRecord.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelRecord.Location = New System.Drawing.Point(84, 70)
        Me.m_LabelRecord.Name = "m_LabelRecord"
        Me.m_LabelRecord.Size = New System.Drawing.Size(151, 12)
        Me.m_LabelRecord.TabIndex = 4
        Me.m_LabelRecord.Text = "99999"
        Me.m_LabelRecord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_LabelShapeType
        '
        Me.m_LabelShapeType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelShapeType.Location = New System.Drawing.Point(84, 47)
        Me.m_LabelShapeType.Name = "m_LabelShapeType"
        Me.m_LabelShapeType.Size = New System.Drawing.Size(151, 12)
        Me.m_LabelShapeType.TabIndex = 2
        Me.m_LabelShapeType.Text = "ポリライン(Z値)"
        Me.m_LabelShapeType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 116)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 12)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "範囲(最小)："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(31, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 12)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "要素数："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 12)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "図形タイプ："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelShpFilename
        '
        Me.m_LabelShpFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelShpFilename.Location = New System.Drawing.Point(43, 24)
        Me.m_LabelShpFilename.Name = "m_LabelShpFilename"
        Me.m_LabelShpFilename.Size = New System.Drawing.Size(82, 12)
        Me.m_LabelShpFilename.TabIndex = 0
        Me.m_LabelShpFilename.Text = "ファイル名"
        '
        'm_CmbPath
        '
        Me.m_CmbPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbPath.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbPath.FormattingEnabled = True
        Me.m_CmbPath.Location = New System.Drawing.Point(8, 24)
        Me.m_CmbPath.Name = "m_CmbPath"
        Me.m_CmbPath.Size = New System.Drawing.Size(450, 20)
        Me.m_CmbPath.TabIndex = 1
        '
        'm_BtnPath
        '
        Me.m_BtnPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnPath.Location = New System.Drawing.Point(464, 22)
        Me.m_BtnPath.Name = "m_BtnPath"
        Me.m_BtnPath.Size = New System.Drawing.Size(70, 22)
        Me.m_BtnPath.TabIndex = 2
        Me.m_BtnPath.Text = "参照(&B)..."
        Me.m_BtnPath.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "シェープファイル(&F)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'm_TabPageAttrib
        '
        Me.m_TabPageAttrib.Controls.Add(Me.TableLayoutPanel2)
        Me.m_TabPageAttrib.Controls.Add(Me.m_CBoxLoadAttrib)
        Me.m_TabPageAttrib.Location = New System.Drawing.Point(4, 22)
        Me.m_TabPageAttrib.Name = "m_TabPageAttrib"
        Me.m_TabPageAttrib.Padding = New System.Windows.Forms.Padding(3)
        Me.m_TabPageAttrib.Size = New System.Drawing.Size(541, 345)
        Me.m_TabPageAttrib.TabIndex = 6
        Me.m_TabPageAttrib.Text = "属性"
        Me.m_TabPageAttrib.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.99536!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 58.00464!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 26)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(533, 315)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.m_LabelAttrib)
        Me.Panel1.Controls.Add(Me.m_CListAttrib)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(217, 309)
        Me.Panel1.TabIndex = 0
        '
        'm_LabelAttrib
        '
        Me.m_LabelAttrib.AutoSize = True
        Me.m_LabelAttrib.Location = New System.Drawing.Point(3, 3)
        Me.m_LabelAttrib.Margin = New System.Windows.Forms.Padding(3)
        Me.m_LabelAttrib.Name = "m_LabelAttrib"
        Me.m_LabelAttrib.Size = New System.Drawing.Size(123, 12)
        Me.m_LabelAttrib.TabIndex = 3
        Me.m_LabelAttrib.Text = "出力するシェープ属性(&T)"
        Me.m_LabelAttrib.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'm_CListAttrib
        '
        Me.m_CListAttrib.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.m_CListAttrib.CheckOnClick = True
        Me.m_CListAttrib.FormattingEnabled = True
        Me.m_CListAttrib.Location = New System.Drawing.Point(5, 21)
        Me.m_CListAttrib.Name = "m_CListAttrib"
        Me.m_CListAttrib.Size = New System.Drawing.Size(207, 284)
        Me.m_CListAttrib.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.m_GBoxAttribMode)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(226, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(304, 309)
        Me.Panel2.TabIndex = 1
        '
        'm_GBoxAttribMode
        '
        Me.m_GBoxAttribMode.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GBoxAttribMode.Controls.Add(Me.m_GBoxAttdefProperty)
        Me.m_GBoxAttribMode.Controls.Add(Me.m_RadioAttrib3)
        Me.m_GBoxAttribMode.Controls.Add(Me.m_RadioAttrib2)
        Me.m_GBoxAttribMode.Controls.Add(Me.m_RadioAttrib1)
        Me.m_GBoxAttribMode.Location = New System.Drawing.Point(3, 3)
        Me.m_GBoxAttribMode.Name = "m_GBoxAttribMode"
        Me.m_GBoxAttribMode.Size = New System.Drawing.Size(296, 302)
        Me.m_GBoxAttribMode.TabIndex = 4
        Me.m_GBoxAttribMode.TabStop = False
        Me.m_GBoxAttribMode.Text = "シェープ属性の出力方法"
        '
        'm_GBoxAttdefProperty
        '
        Me.m_GBoxAttdefProperty.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_CmbAttdefPos)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_LabelAttdefLayer2)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_LabelAttdefPos)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_LabelAttdefLayer)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_CBoxAttdefColor)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_BtnAttribPos)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_BtnAttdefColor)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_PBoxAttdefColor)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_LabelAttdefColor)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_CmbAttdefStyle)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_EditAttdefHeight)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_LabelAttdefHeight)
        Me.m_GBoxAttdefProperty.Controls.Add(Me.m_LabelAttdefStyle)
        Me.m_GBoxAttdefProperty.Location = New System.Drawing.Point(11, 42)
        Me.m_GBoxAttdefProperty.Name = "m_GBoxAttdefProperty"
        Me.m_GBoxAttdefProperty.Size = New System.Drawing.Size(279, 179)
        Me.m_GBoxAttdefProperty.TabIndex = 1
        Me.m_GBoxAttdefProperty.TabStop = False
        Me.m_GBoxAttdefProperty.Text = "属性定義のプロパティ"
        '
        'm_CmbAttdefPos
        '
        Me.m_CmbAttdefPos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbAttdefPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbAttdefPos.FormattingEnabled = True
        Me.m_CmbAttdefPos.Location = New System.Drawing.Point(98, 120)
        Me.m_CmbAttdefPos.Name = "m_CmbAttdefPos"
        Me.m_CmbAttdefPos.Size = New System.Drawing.Size(99, 20)
        Me.m_CmbAttdefPos.TabIndex = 8
        '
        'm_LabelAttdefLayer2
        '
        Me.m_LabelAttdefLayer2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelAttdefLayer2.AutoEllipsis = True
        Me.m_LabelAttdefLayer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_LabelAttdefLayer2.Location = New System.Drawing.Point(98, 148)
        Me.m_LabelAttdefLayer2.Name = "m_LabelAttdefLayer2"
        Me.m_LabelAttdefLayer2.Size = New System.Drawing.Size(175, 19)
        Me.m_LabelAttdefLayer2.TabIndex = 11
        Me.m_LabelAttdefLayer2.Text = "図形と同じ画層を使用"
        Me.m_LabelAttdefLayer2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_LabelAttdefPos
        '
        Me.m_LabelAttdefPos.AutoEllipsis = True
        Me.m_LabelAttdefPos.Location = New System.Drawing.Point(9, 121)
        Me.m_LabelAttdefPos.Name = "m_LabelAttdefPos"
        Me.m_LabelAttdefPos.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelAttdefPos.TabIndex = 7
        Me.m_LabelAttdefPos.Text = "位置(&P)："
        Me.m_LabelAttdefPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelAttdefLayer
        '
        Me.m_LabelAttdefLayer.AutoEllipsis = True
        Me.m_LabelAttdefLayer.Location = New System.Drawing.Point(9, 148)
        Me.m_LabelAttdefLayer.Name = "m_LabelAttdefLayer"
        Me.m_LabelAttdefLayer.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelAttdefLayer.TabIndex = 10
        Me.m_LabelAttdefLayer.Text = "画層："
        Me.m_LabelAttdefLayer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_CBoxAttdefColor
        '
        Me.m_CBoxAttdefColor.AutoSize = True
        Me.m_CBoxAttdefColor.Location = New System.Drawing.Point(98, 96)
        Me.m_CBoxAttdefColor.Name = "m_CBoxAttdefColor"
        Me.m_CBoxAttdefColor.Size = New System.Drawing.Size(132, 16)
        Me.m_CBoxAttdefColor.TabIndex = 6
        Me.m_CBoxAttdefColor.Text = "図形と同じ色にする(&F)"
        Me.m_CBoxAttdefColor.UseVisualStyleBackColor = True
        '
        'm_BtnAttribPos
        '
        Me.m_BtnAttribPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnAttribPos.Location = New System.Drawing.Point(203, 118)
        Me.m_BtnAttribPos.Name = "m_BtnAttribPos"
        Me.m_BtnAttribPos.Size = New System.Drawing.Size(70, 23)
        Me.m_BtnAttribPos.TabIndex = 9
        Me.m_BtnAttribPos.Text = "設定(&E)..."
        Me.m_BtnAttribPos.UseVisualStyleBackColor = True
        '
        'm_BtnAttdefColor
        '
        Me.m_BtnAttdefColor.Location = New System.Drawing.Point(146, 69)
        Me.m_BtnAttdefColor.Name = "m_BtnAttdefColor"
        Me.m_BtnAttdefColor.Size = New System.Drawing.Size(70, 23)
        Me.m_BtnAttdefColor.TabIndex = 5
        Me.m_BtnAttdefColor.Text = "参照(&C)..."
        Me.m_BtnAttdefColor.UseVisualStyleBackColor = True
        '
        'm_PBoxAttdefColor
        '
        Me.m_PBoxAttdefColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.m_PBoxAttdefColor.Location = New System.Drawing.Point(98, 71)
        Me.m_PBoxAttdefColor.Name = "m_PBoxAttdefColor"
        Me.m_PBoxAttdefColor.Size = New System.Drawing.Size(42, 19)
        Me.m_PBoxAttdefColor.TabIndex = 26
        Me.m_PBoxAttdefColor.TabStop = False
        '
        'm_LabelAttdefColor
        '
        Me.m_LabelAttdefColor.AutoEllipsis = True
        Me.m_LabelAttdefColor.Location = New System.Drawing.Point(9, 71)
        Me.m_LabelAttdefColor.Name = "m_LabelAttdefColor"
        Me.m_LabelAttdefColor.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelAttdefColor.TabIndex = 4
        Me.m_LabelAttdefColor.Text = "色："
        Me.m_LabelAttdefColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_CmbAttdefStyle
        '
        Me.m_CmbAttdefStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbAttdefStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbAttdefStyle.FormattingEnabled = True
        Me.m_CmbAttdefStyle.Location = New System.Drawing.Point(98, 19)
        Me.m_CmbAttdefStyle.Name = "m_CmbAttdefStyle"
        Me.m_CmbAttdefStyle.Size = New System.Drawing.Size(175, 20)
        Me.m_CmbAttdefStyle.TabIndex = 1
        '
        'm_EditAttdefHeight
        '
        Me.m_EditAttdefHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EditAttdefHeight.Location = New System.Drawing.Point(98, 44)
        Me.m_EditAttdefHeight.Name = "m_EditAttdefHeight"
        Me.m_EditAttdefHeight.Size = New System.Drawing.Size(175, 19)
        Me.m_EditAttdefHeight.TabIndex = 3
        '
        'm_LabelAttdefHeight
        '
        Me.m_LabelAttdefHeight.AutoEllipsis = True
        Me.m_LabelAttdefHeight.Location = New System.Drawing.Point(9, 44)
        Me.m_LabelAttdefHeight.Name = "m_LabelAttdefHeight"
        Me.m_LabelAttdefHeight.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelAttdefHeight.TabIndex = 2
        Me.m_LabelAttdefHeight.Text = "高さ(&H)："
        Me.m_LabelAttdefHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_LabelAttdefStyle
        '
        Me.m_LabelAttdefStyle.AutoEllipsis = True
        Me.m_LabelAttdefStyle.Location = New System.Drawing.Point(9, 19)
        Me.m_LabelAttdefStyle.Name = "m_LabelAttdefStyle"
        Me.m_LabelAttdefStyle.Size = New System.Drawing.Size(83, 19)
        Me.m_LabelAttdefStyle.TabIndex = 0
        Me.m_LabelAttdefStyle.Text = "スタイル名(&S)："
        Me.m_LabelAttdefStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_RadioAttrib3
        '
        Me.m_RadioAttrib3.AutoSize = True
        Me.m_RadioAttrib3.Location = New System.Drawing.Point(11, 268)
        Me.m_RadioAttrib3.Name = "m_RadioAttrib3"
        Me.m_RadioAttrib3.Size = New System.Drawing.Size(149, 16)
        Me.m_RadioAttrib3.TabIndex = 3
        Me.m_RadioAttrib3.TabStop = True
        Me.m_RadioAttrib3.Text = "拡張レコード（X&RECORD）"
        Me.m_RadioAttrib3.UseVisualStyleBackColor = True
        '
        'm_RadioAttrib2
        '
        Me.m_RadioAttrib2.AutoSize = True
        Me.m_RadioAttrib2.Location = New System.Drawing.Point(11, 237)
        Me.m_RadioAttrib2.Name = "m_RadioAttrib2"
        Me.m_RadioAttrib2.Size = New System.Drawing.Size(125, 16)
        Me.m_RadioAttrib2.TabIndex = 2
        Me.m_RadioAttrib2.TabStop = True
        Me.m_RadioAttrib2.Text = "拡張データ（&XDATA）"
        Me.m_RadioAttrib2.UseVisualStyleBackColor = True
        '
        'm_RadioAttrib1
        '
        Me.m_RadioAttrib1.AutoSize = True
        Me.m_RadioAttrib1.Location = New System.Drawing.Point(11, 20)
        Me.m_RadioAttrib1.Name = "m_RadioAttrib1"
        Me.m_RadioAttrib1.Size = New System.Drawing.Size(127, 16)
        Me.m_RadioAttrib1.TabIndex = 0
        Me.m_RadioAttrib1.TabStop = True
        Me.m_RadioAttrib1.Text = "属性定義（ATT&DEF）"
        Me.m_RadioAttrib1.UseVisualStyleBackColor = True
        '
        'm_CBoxLoadAttrib
        '
        Me.m_CBoxLoadAttrib.AutoSize = True
        Me.m_CBoxLoadAttrib.Location = New System.Drawing.Point(6, 6)
        Me.m_CBoxLoadAttrib.Name = "m_CBoxLoadAttrib"
        Me.m_CBoxLoadAttrib.Size = New System.Drawing.Size(230, 16)
        Me.m_CBoxLoadAttrib.TabIndex = 1
        Me.m_CBoxLoadAttrib.Text = "シェープ属性を拡張データとして出力する(&A)"
        Me.m_CBoxLoadAttrib.UseVisualStyleBackColor = True
        '
        'm_TabPageCreateText
        '
        Me.m_TabPageCreateText.Controls.Add(Me.m_CBoxCreateText)
        Me.m_TabPageCreateText.Controls.Add(Me.TableLayoutPanel3)
        Me.m_TabPageCreateText.Location = New System.Drawing.Point(4, 22)
        Me.m_TabPageCreateText.Name = "m_TabPageCreateText"
        Me.m_TabPageCreateText.Padding = New System.Windows.Forms.Padding(3)
        Me.m_TabPageCreateText.Size = New System.Drawing.Size(541, 345)
        Me.m_TabPageCreateText.TabIndex = 7
        Me.m_TabPageCreateText.Text = "ラベル"
        Me.m_TabPageCreateText.UseVisualStyleBackColor = True
        '
        'm_CBoxCreateText
        '
        Me.m_CBoxCreateText.AutoSize = True
        Me.m_CBoxCreateText.Location = New System.Drawing.Point(6, 6)
        Me.m_CBoxCreateText.Name = "m_CBoxCreateText"
        Me.m_CBoxCreateText.Size = New System.Drawing.Size(278, 16)
        Me.m_CBoxCreateText.TabIndex = 1
        Me.m_CBoxCreateText.Text = "シェープ属性をテキストラベル(TEXT)として出力する(&A)"
        Me.m_CBoxCreateText.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.00463!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57.99536!))
        Me.TableLayoutPanel3.Controls.Add(Panel3, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Panel4, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 26)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(533, 315)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'm_TabPageVersion
        '
        Me.m_TabPageVersion.Controls.Add(Label4)
        Me.m_TabPageVersion.Controls.Add(Me.m_LinkLabel1)
        Me.m_TabPageVersion.Controls.Add(Label3)
        Me.m_TabPageVersion.Controls.Add(Label2)
        Me.m_TabPageVersion.Controls.Add(Me.m_LabelProductName)
        Me.m_TabPageVersion.Controls.Add(PictureBox1)
        Me.m_TabPageVersion.Location = New System.Drawing.Point(4, 22)
        Me.m_TabPageVersion.Name = "m_TabPageVersion"
        Me.m_TabPageVersion.Padding = New System.Windows.Forms.Padding(3)
        Me.m_TabPageVersion.Size = New System.Drawing.Size(541, 345)
        Me.m_TabPageVersion.TabIndex = 4
        Me.m_TabPageVersion.Text = "バージョン情報"
        Me.m_TabPageVersion.UseVisualStyleBackColor = True
        '
        'm_LinkLabel1
        '
        Me.m_LinkLabel1.AutoSize = True
        Me.m_LinkLabel1.Location = New System.Drawing.Point(252, 65)
        Me.m_LinkLabel1.Name = "m_LinkLabel1"
        Me.m_LinkLabel1.Size = New System.Drawing.Size(150, 12)
        Me.m_LinkLabel1.TabIndex = 4
        Me.m_LinkLabel1.TabStop = True
        Me.m_LinkLabel1.Text = "http://www.syvavia.co.jp/"
        '
        'DlgShpLoadOption
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(581, 430)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(589, 459)
        Me.Name = "DlgShpLoadOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SYVAVIA Shape Reader"
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        Panel4.ResumeLayout(False)
        Me.m_GBoxTextStyle.ResumeLayout(False)
        Me.m_GBoxTextStyle.PerformLayout()
        Me.m_GBoxTextLayer.ResumeLayout(False)
        Me.m_GBoxTextLayer.PerformLayout()
        CType(Me.m_PBoxTextColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.m_TabPageGeneral.ResumeLayout(False)
        Me.m_TabPageGeneral.PerformLayout()
        Me.m_GBoxMValue.ResumeLayout(False)
        Me.m_GBoxMValue.PerformLayout()
        CType(Me.m_SpinMValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.m_GBoxPolygon.ResumeLayout(False)
        Me.m_GBoxPolygon.PerformLayout()
        Me.m_GBoxHatchScale.ResumeLayout(False)
        Me.m_GBoxHatchScale.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.m_TabPageAttrib.ResumeLayout(False)
        Me.m_TabPageAttrib.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.m_GBoxAttribMode.ResumeLayout(False)
        Me.m_GBoxAttribMode.PerformLayout()
        Me.m_GBoxAttdefProperty.ResumeLayout(False)
        Me.m_GBoxAttdefProperty.PerformLayout()
        CType(Me.m_PBoxAttdefColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.m_TabPageCreateText.ResumeLayout(False)
        Me.m_TabPageCreateText.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.m_TabPageVersion.ResumeLayout(False)
        Me.m_TabPageVersion.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
