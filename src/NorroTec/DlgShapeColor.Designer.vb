Namespace NorroTec
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgShapeColor
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.m_GBoxAttrib = New System.Windows.Forms.GroupBox
        Me.m_LabelAttribType2 = New System.Windows.Forms.Label
        Me.m_CmbAttrib = New System.Windows.Forms.ComboBox
        Me.m_LabelAttribType = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.m_BtnEditMethod = New System.Windows.Forms.Button
        Me.m_RadioColor1 = New System.Windows.Forms.RadioButton
        Me.m_LabelColorNum = New System.Windows.Forms.Label
        Me.m_BtnUp = New System.Windows.Forms.Button
        Me.m_SpinColorNum = New System.Windows.Forms.NumericUpDown
        Me.m_BtnDown = New System.Windows.Forms.Button
        Me.m_BtnRemoveMethod = New System.Windows.Forms.Button
        Me.m_BtnAddMethod = New System.Windows.Forms.Button
        Me.m_GBoxMethod = New System.Windows.Forms.GroupBox
        Me.m_RadioMethod1 = New System.Windows.Forms.RadioButton
        Me.m_RadioMethod2 = New System.Windows.Forms.RadioButton
        Me.m_ListVwMethod = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.m_BtnSingleColor = New System.Windows.Forms.Button
        Me.m_LabelSingleColor = New System.Windows.Forms.Label
        Me.m_RadioColor2 = New System.Windows.Forms.RadioButton
        Me.m_PBoxColor = New System.Windows.Forms.PictureBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.m_GBoxAttrib.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.m_SpinColorNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.m_GBoxMethod.SuspendLayout()
        CType(Me.m_PBoxColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(275, 430)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'm_GBoxAttrib
        '
        Me.m_GBoxAttrib.Controls.Add(Me.m_LabelAttribType2)
        Me.m_GBoxAttrib.Controls.Add(Me.m_CmbAttrib)
        Me.m_GBoxAttrib.Controls.Add(Me.m_LabelAttribType)
        Me.m_GBoxAttrib.Location = New System.Drawing.Point(23, 100)
        Me.m_GBoxAttrib.Name = "m_GBoxAttrib"
        Me.m_GBoxAttrib.Size = New System.Drawing.Size(393, 48)
        Me.m_GBoxAttrib.TabIndex = 4
        Me.m_GBoxAttrib.TabStop = False
        Me.m_GBoxAttrib.Text = "属性"
        '
        'm_LabelAttribType2
        '
        Me.m_LabelAttribType2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelAttribType2.Location = New System.Drawing.Point(299, 21)
        Me.m_LabelAttribType2.Name = "m_LabelAttribType2"
        Me.m_LabelAttribType2.Size = New System.Drawing.Size(75, 12)
        Me.m_LabelAttribType2.TabIndex = 2
        '
        'm_CmbAttrib
        '
        Me.m_CmbAttrib.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CmbAttrib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbAttrib.FormattingEnabled = True
        Me.m_CmbAttrib.Location = New System.Drawing.Point(6, 18)
        Me.m_CmbAttrib.Name = "m_CmbAttrib"
        Me.m_CmbAttrib.Size = New System.Drawing.Size(241, 20)
        Me.m_CmbAttrib.Sorted = True
        Me.m_CmbAttrib.TabIndex = 0
        '
        'm_LabelAttribType
        '
        Me.m_LabelAttribType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LabelAttribType.AutoSize = True
        Me.m_LabelAttribType.Location = New System.Drawing.Point(258, 21)
        Me.m_LabelAttribType.Margin = New System.Windows.Forms.Padding(3)
        Me.m_LabelAttribType.Name = "m_LabelAttribType"
        Me.m_LabelAttribType.Size = New System.Drawing.Size(35, 12)
        Me.m_LabelAttribType.TabIndex = 1
        Me.m_LabelAttribType.Text = "種類："
        Me.m_LabelAttribType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(12, 61)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(403, 1)
        Me.PictureBox1.TabIndex = 31
        Me.PictureBox1.TabStop = False
        '
        'm_BtnEditMethod
        '
        Me.m_BtnEditMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnEditMethod.Location = New System.Drawing.Point(343, 208)
        Me.m_BtnEditMethod.Name = "m_BtnEditMethod"
        Me.m_BtnEditMethod.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnEditMethod.TabIndex = 7
        Me.m_BtnEditMethod.Text = "編集(&H)..."
        Me.m_BtnEditMethod.UseVisualStyleBackColor = True
        '
        'm_RadioColor1
        '
        Me.m_RadioColor1.AutoSize = True
        Me.m_RadioColor1.Location = New System.Drawing.Point(12, 12)
        Me.m_RadioColor1.Name = "m_RadioColor1"
        Me.m_RadioColor1.Size = New System.Drawing.Size(83, 16)
        Me.m_RadioColor1.TabIndex = 0
        Me.m_RadioColor1.TabStop = True
        Me.m_RadioColor1.Text = "単一の色(&1)"
        Me.m_RadioColor1.UseVisualStyleBackColor = True
        '
        'm_LabelColorNum
        '
        Me.m_LabelColorNum.AutoSize = True
        Me.m_LabelColorNum.Location = New System.Drawing.Point(184, 20)
        Me.m_LabelColorNum.Name = "m_LabelColorNum"
        Me.m_LabelColorNum.Size = New System.Drawing.Size(51, 12)
        Me.m_LabelColorNum.TabIndex = 2
        Me.m_LabelColorNum.Text = "色数(&N)："
        Me.m_LabelColorNum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_BtnUp
        '
        Me.m_BtnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnUp.Location = New System.Drawing.Point(343, 356)
        Me.m_BtnUp.Name = "m_BtnUp"
        Me.m_BtnUp.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnUp.TabIndex = 10
        Me.m_BtnUp.Text = "上へ(&U)"
        Me.m_BtnUp.UseVisualStyleBackColor = True
        '
        'm_SpinColorNum
        '
        Me.m_SpinColorNum.Location = New System.Drawing.Point(241, 18)
        Me.m_SpinColorNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.m_SpinColorNum.Name = "m_SpinColorNum"
        Me.m_SpinColorNum.Size = New System.Drawing.Size(44, 19)
        Me.m_SpinColorNum.TabIndex = 3
        Me.m_SpinColorNum.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'm_BtnDown
        '
        Me.m_BtnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnDown.Location = New System.Drawing.Point(343, 389)
        Me.m_BtnDown.Name = "m_BtnDown"
        Me.m_BtnDown.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnDown.TabIndex = 11
        Me.m_BtnDown.Text = "下へ(&D)"
        Me.m_BtnDown.UseVisualStyleBackColor = True
        '
        'm_BtnRemoveMethod
        '
        Me.m_BtnRemoveMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnRemoveMethod.Location = New System.Drawing.Point(343, 274)
        Me.m_BtnRemoveMethod.Name = "m_BtnRemoveMethod"
        Me.m_BtnRemoveMethod.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnRemoveMethod.TabIndex = 9
        Me.m_BtnRemoveMethod.Text = "削除(&R)"
        Me.m_BtnRemoveMethod.UseVisualStyleBackColor = True
        '
        'm_BtnAddMethod
        '
        Me.m_BtnAddMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnAddMethod.Location = New System.Drawing.Point(343, 241)
        Me.m_BtnAddMethod.Name = "m_BtnAddMethod"
        Me.m_BtnAddMethod.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnAddMethod.TabIndex = 8
        Me.m_BtnAddMethod.Text = "追加(&A)..."
        Me.m_BtnAddMethod.UseVisualStyleBackColor = True
        '
        'm_GBoxMethod
        '
        Me.m_GBoxMethod.Controls.Add(Me.m_SpinColorNum)
        Me.m_GBoxMethod.Controls.Add(Me.m_LabelColorNum)
        Me.m_GBoxMethod.Controls.Add(Me.m_RadioMethod1)
        Me.m_GBoxMethod.Controls.Add(Me.m_RadioMethod2)
        Me.m_GBoxMethod.Location = New System.Drawing.Point(23, 154)
        Me.m_GBoxMethod.Name = "m_GBoxMethod"
        Me.m_GBoxMethod.Size = New System.Drawing.Size(314, 48)
        Me.m_GBoxMethod.TabIndex = 5
        Me.m_GBoxMethod.TabStop = False
        Me.m_GBoxMethod.Text = "振り分け方法"
        '
        'm_RadioMethod1
        '
        Me.m_RadioMethod1.AutoSize = True
        Me.m_RadioMethod1.Location = New System.Drawing.Point(22, 18)
        Me.m_RadioMethod1.Name = "m_RadioMethod1"
        Me.m_RadioMethod1.Size = New System.Drawing.Size(74, 16)
        Me.m_RadioMethod1.TabIndex = 0
        Me.m_RadioMethod1.TabStop = True
        Me.m_RadioMethod1.Text = "固有値(&S)"
        Me.m_RadioMethod1.UseVisualStyleBackColor = True
        '
        'm_RadioMethod2
        '
        Me.m_RadioMethod2.AutoSize = True
        Me.m_RadioMethod2.Location = New System.Drawing.Point(103, 18)
        Me.m_RadioMethod2.Name = "m_RadioMethod2"
        Me.m_RadioMethod2.Size = New System.Drawing.Size(75, 16)
        Me.m_RadioMethod2.TabIndex = 1
        Me.m_RadioMethod2.TabStop = True
        Me.m_RadioMethod2.Text = "条件式(&C)"
        Me.m_RadioMethod2.UseVisualStyleBackColor = True
        '
        'm_ListVwMethod
        '
        Me.m_ListVwMethod.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_ListVwMethod.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.m_ListVwMethod.FullRowSelect = True
        Me.m_ListVwMethod.GridLines = True
        Me.m_ListVwMethod.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.m_ListVwMethod.HideSelection = False
        Me.m_ListVwMethod.Location = New System.Drawing.Point(23, 208)
        Me.m_ListVwMethod.MultiSelect = False
        Me.m_ListVwMethod.Name = "m_ListVwMethod"
        Me.m_ListVwMethod.Size = New System.Drawing.Size(314, 208)
        Me.m_ListVwMethod.TabIndex = 6
        Me.m_ListVwMethod.UseCompatibleStateImageBehavior = False
        Me.m_ListVwMethod.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "色"
        Me.ColumnHeader1.Width = 56
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "条件"
        Me.ColumnHeader2.Width = 250
        '
        'm_BtnSingleColor
        '
        Me.m_BtnSingleColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnSingleColor.Location = New System.Drawing.Point(136, 29)
        Me.m_BtnSingleColor.Name = "m_BtnSingleColor"
        Me.m_BtnSingleColor.Size = New System.Drawing.Size(70, 22)
        Me.m_BtnSingleColor.TabIndex = 2
        Me.m_BtnSingleColor.Text = "変更(&W)..."
        Me.m_BtnSingleColor.UseVisualStyleBackColor = True
        '
        'm_LabelSingleColor
        '
        Me.m_LabelSingleColor.AutoSize = True
        Me.m_LabelSingleColor.Location = New System.Drawing.Point(29, 34)
        Me.m_LabelSingleColor.Margin = New System.Windows.Forms.Padding(3)
        Me.m_LabelSingleColor.Name = "m_LabelSingleColor"
        Me.m_LabelSingleColor.Size = New System.Drawing.Size(37, 12)
        Me.m_LabelSingleColor.TabIndex = 1
        Me.m_LabelSingleColor.Text = "色(&L)："
        Me.m_LabelSingleColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_RadioColor2
        '
        Me.m_RadioColor2.AutoSize = True
        Me.m_RadioColor2.Location = New System.Drawing.Point(12, 78)
        Me.m_RadioColor2.Name = "m_RadioColor2"
        Me.m_RadioColor2.Size = New System.Drawing.Size(134, 16)
        Me.m_RadioColor2.TabIndex = 3
        Me.m_RadioColor2.TabStop = True
        Me.m_RadioColor2.Text = "属性値で振り分ける(&2)"
        Me.m_RadioColor2.UseVisualStyleBackColor = True
        '
        'm_PBoxColor
        '
        Me.m_PBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.m_PBoxColor.Location = New System.Drawing.Point(72, 31)
        Me.m_PBoxColor.Name = "m_PBoxColor"
        Me.m_PBoxColor.Size = New System.Drawing.Size(58, 18)
        Me.m_PBoxColor.TabIndex = 32
        Me.m_PBoxColor.TabStop = False
        '
        'DlgShapeColor
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(433, 470)
        Me.Controls.Add(Me.m_PBoxColor)
        Me.Controls.Add(Me.m_GBoxAttrib)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.m_BtnEditMethod)
        Me.Controls.Add(Me.m_RadioColor1)
        Me.Controls.Add(Me.m_BtnUp)
        Me.Controls.Add(Me.m_BtnDown)
        Me.Controls.Add(Me.m_BtnRemoveMethod)
        Me.Controls.Add(Me.m_BtnAddMethod)
        Me.Controls.Add(Me.m_GBoxMethod)
        Me.Controls.Add(Me.m_ListVwMethod)
        Me.Controls.Add(Me.m_BtnSingleColor)
        Me.Controls.Add(Me.m_LabelSingleColor)
        Me.Controls.Add(Me.m_RadioColor2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(439, 495)
        Me.Name = "DlgShapeColor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "図形の色設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.m_GBoxAttrib.ResumeLayout(False)
        Me.m_GBoxAttrib.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.m_SpinColorNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.m_GBoxMethod.ResumeLayout(False)
        Me.m_GBoxMethod.PerformLayout()
        CType(Me.m_PBoxColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents m_GBoxAttrib As System.Windows.Forms.GroupBox
    Friend WithEvents m_LabelAttribType2 As System.Windows.Forms.Label
    Friend WithEvents m_CmbAttrib As System.Windows.Forms.ComboBox
    Friend WithEvents m_LabelAttribType As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents m_BtnEditMethod As System.Windows.Forms.Button
    Friend WithEvents m_RadioColor1 As System.Windows.Forms.RadioButton
    Friend WithEvents m_LabelColorNum As System.Windows.Forms.Label
    Friend WithEvents m_BtnUp As System.Windows.Forms.Button
    Friend WithEvents m_SpinColorNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents m_BtnDown As System.Windows.Forms.Button
    Friend WithEvents m_BtnRemoveMethod As System.Windows.Forms.Button
    Friend WithEvents m_BtnAddMethod As System.Windows.Forms.Button
    Friend WithEvents m_GBoxMethod As System.Windows.Forms.GroupBox
    Friend WithEvents m_RadioMethod1 As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioMethod2 As System.Windows.Forms.RadioButton
    Friend WithEvents m_ListVwMethod As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_BtnSingleColor As System.Windows.Forms.Button
    Friend WithEvents m_LabelSingleColor As System.Windows.Forms.Label
    Friend WithEvents m_RadioColor2 As System.Windows.Forms.RadioButton
    Friend WithEvents m_PBoxColor As System.Windows.Forms.PictureBox

End Class
End Namespace
