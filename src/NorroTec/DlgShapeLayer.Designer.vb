Namespace NorroTec
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgShapeLayer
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgShapeLayer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.m_RadioLayer1 = New System.Windows.Forms.RadioButton
        Me.m_RadioLayer2 = New System.Windows.Forms.RadioButton
        Me.m_LabelSingleLayer = New System.Windows.Forms.Label
        Me.m_EditSingleLayer = New System.Windows.Forms.TextBox
        Me.m_BtnSingleLayer = New System.Windows.Forms.Button
        Me.m_ListVwMethod = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.m_RadioMethod1 = New System.Windows.Forms.RadioButton
        Me.m_RadioMethod2 = New System.Windows.Forms.RadioButton
        Me.m_CmbAttrib = New System.Windows.Forms.ComboBox
        Me.m_LabelAttribType = New System.Windows.Forms.Label
        Me.m_GBoxMethod = New System.Windows.Forms.GroupBox
        Me.m_SpinLayerNum = New System.Windows.Forms.NumericUpDown
        Me.m_LabelLayerNum = New System.Windows.Forms.Label
        Me.m_BtnEditMethod = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.m_GBoxAttrib = New System.Windows.Forms.GroupBox
        Me.m_LabelAttribType2 = New System.Windows.Forms.Label
        Me.m_BtnAddMethod = New System.Windows.Forms.Button
        Me.m_BtnRemoveMethod = New System.Windows.Forms.Button
        Me.m_BtnUp = New System.Windows.Forms.Button
        Me.m_BtnDown = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        Me.m_GBoxMethod.SuspendLayout()
        CType(Me.m_SpinLayerNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.m_GBoxAttrib.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(273, 427)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 13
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
        'm_RadioLayer1
        '
        Me.m_RadioLayer1.AutoSize = True
        Me.m_RadioLayer1.Location = New System.Drawing.Point(12, 12)
        Me.m_RadioLayer1.Name = "m_RadioLayer1"
        Me.m_RadioLayer1.Size = New System.Drawing.Size(95, 16)
        Me.m_RadioLayer1.TabIndex = 0
        Me.m_RadioLayer1.TabStop = True
        Me.m_RadioLayer1.Text = "単一の画層(&1)"
        Me.m_RadioLayer1.UseVisualStyleBackColor = True
        '
        'm_RadioLayer2
        '
        Me.m_RadioLayer2.AutoSize = True
        Me.m_RadioLayer2.Location = New System.Drawing.Point(12, 78)
        Me.m_RadioLayer2.Name = "m_RadioLayer2"
        Me.m_RadioLayer2.Size = New System.Drawing.Size(134, 16)
        Me.m_RadioLayer2.TabIndex = 4
        Me.m_RadioLayer2.TabStop = True
        Me.m_RadioLayer2.Text = "属性値で振り分ける(&2)"
        Me.m_RadioLayer2.UseVisualStyleBackColor = True
        '
        'm_LabelSingleLayer
        '
        Me.m_LabelSingleLayer.AutoSize = True
        Me.m_LabelSingleLayer.Location = New System.Drawing.Point(29, 34)
        Me.m_LabelSingleLayer.Margin = New System.Windows.Forms.Padding(3)
        Me.m_LabelSingleLayer.Name = "m_LabelSingleLayer"
        Me.m_LabelSingleLayer.Size = New System.Drawing.Size(61, 12)
        Me.m_LabelSingleLayer.TabIndex = 1
        Me.m_LabelSingleLayer.Text = "画層名(&L)："
        Me.m_LabelSingleLayer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_EditSingleLayer
        '
        Me.m_EditSingleLayer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_EditSingleLayer.Location = New System.Drawing.Point(96, 31)
        Me.m_EditSingleLayer.Name = "m_EditSingleLayer"
        Me.m_EditSingleLayer.Size = New System.Drawing.Size(241, 19)
        Me.m_EditSingleLayer.TabIndex = 2
        '
        'm_BtnSingleLayer
        '
        Me.m_BtnSingleLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnSingleLayer.Location = New System.Drawing.Point(343, 29)
        Me.m_BtnSingleLayer.Name = "m_BtnSingleLayer"
        Me.m_BtnSingleLayer.Size = New System.Drawing.Size(75, 21)
        Me.m_BtnSingleLayer.TabIndex = 3
        Me.m_BtnSingleLayer.Text = "設定(&E)..."
        Me.m_BtnSingleLayer.UseVisualStyleBackColor = True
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
        Me.m_ListVwMethod.TabIndex = 7
        Me.m_ListVwMethod.UseCompatibleStateImageBehavior = False
        Me.m_ListVwMethod.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "画層名"
        Me.ColumnHeader1.Width = 154
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "条件"
        Me.ColumnHeader2.Width = 154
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
        'm_GBoxMethod
        '
        Me.m_GBoxMethod.Controls.Add(Me.m_SpinLayerNum)
        Me.m_GBoxMethod.Controls.Add(Me.m_LabelLayerNum)
        Me.m_GBoxMethod.Controls.Add(Me.m_RadioMethod1)
        Me.m_GBoxMethod.Controls.Add(Me.m_RadioMethod2)
        Me.m_GBoxMethod.Location = New System.Drawing.Point(23, 154)
        Me.m_GBoxMethod.Name = "m_GBoxMethod"
        Me.m_GBoxMethod.Size = New System.Drawing.Size(314, 48)
        Me.m_GBoxMethod.TabIndex = 6
        Me.m_GBoxMethod.TabStop = False
        Me.m_GBoxMethod.Text = "振り分け方法"
        '
        'm_SpinLayerNum
        '
        Me.m_SpinLayerNum.Location = New System.Drawing.Point(249, 18)
        Me.m_SpinLayerNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.m_SpinLayerNum.Name = "m_SpinLayerNum"
        Me.m_SpinLayerNum.Size = New System.Drawing.Size(44, 19)
        Me.m_SpinLayerNum.TabIndex = 3
        Me.m_SpinLayerNum.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'm_LabelLayerNum
        '
        Me.m_LabelLayerNum.AutoSize = True
        Me.m_LabelLayerNum.Location = New System.Drawing.Point(184, 20)
        Me.m_LabelLayerNum.Name = "m_LabelLayerNum"
        Me.m_LabelLayerNum.Size = New System.Drawing.Size(63, 12)
        Me.m_LabelLayerNum.TabIndex = 2
        Me.m_LabelLayerNum.Text = "画層数(&N)："
        Me.m_LabelLayerNum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_BtnEditMethod
        '
        Me.m_BtnEditMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnEditMethod.Location = New System.Drawing.Point(343, 208)
        Me.m_BtnEditMethod.Name = "m_BtnEditMethod"
        Me.m_BtnEditMethod.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnEditMethod.TabIndex = 8
        Me.m_BtnEditMethod.Text = "編集(&H)..."
        Me.m_BtnEditMethod.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(12, 61)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(403, 1)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'm_GBoxAttrib
        '
        Me.m_GBoxAttrib.Controls.Add(Me.m_LabelAttribType2)
        Me.m_GBoxAttrib.Controls.Add(Me.m_CmbAttrib)
        Me.m_GBoxAttrib.Controls.Add(Me.m_LabelAttribType)
        Me.m_GBoxAttrib.Location = New System.Drawing.Point(23, 100)
        Me.m_GBoxAttrib.Name = "m_GBoxAttrib"
        Me.m_GBoxAttrib.Size = New System.Drawing.Size(393, 48)
        Me.m_GBoxAttrib.TabIndex = 5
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
        'm_BtnAddMethod
        '
        Me.m_BtnAddMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnAddMethod.Location = New System.Drawing.Point(343, 241)
        Me.m_BtnAddMethod.Name = "m_BtnAddMethod"
        Me.m_BtnAddMethod.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnAddMethod.TabIndex = 9
        Me.m_BtnAddMethod.Text = "追加(&A)..."
        Me.m_BtnAddMethod.UseVisualStyleBackColor = True
        '
        'm_BtnRemoveMethod
        '
        Me.m_BtnRemoveMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnRemoveMethod.Location = New System.Drawing.Point(343, 274)
        Me.m_BtnRemoveMethod.Name = "m_BtnRemoveMethod"
        Me.m_BtnRemoveMethod.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnRemoveMethod.TabIndex = 10
        Me.m_BtnRemoveMethod.Text = "削除(&R)"
        Me.m_BtnRemoveMethod.UseVisualStyleBackColor = True
        '
        'm_BtnUp
        '
        Me.m_BtnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnUp.Location = New System.Drawing.Point(343, 356)
        Me.m_BtnUp.Name = "m_BtnUp"
        Me.m_BtnUp.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnUp.TabIndex = 11
        Me.m_BtnUp.Text = "上へ(&U)"
        Me.m_BtnUp.UseVisualStyleBackColor = True
        '
        'm_BtnDown
        '
        Me.m_BtnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_BtnDown.Location = New System.Drawing.Point(343, 389)
        Me.m_BtnDown.Name = "m_BtnDown"
        Me.m_BtnDown.Size = New System.Drawing.Size(75, 27)
        Me.m_BtnDown.TabIndex = 12
        Me.m_BtnDown.Text = "下へ(&D)"
        Me.m_BtnDown.UseVisualStyleBackColor = True
        '
        'DlgShapeLayer
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(431, 466)
        Me.Controls.Add(Me.m_GBoxAttrib)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.m_BtnUp)
        Me.Controls.Add(Me.m_BtnDown)
        Me.Controls.Add(Me.m_BtnEditMethod)
        Me.Controls.Add(Me.m_BtnRemoveMethod)
        Me.Controls.Add(Me.m_BtnAddMethod)
        Me.Controls.Add(Me.m_GBoxMethod)
        Me.Controls.Add(Me.m_ListVwMethod)
        Me.Controls.Add(Me.m_BtnSingleLayer)
        Me.Controls.Add(Me.m_EditSingleLayer)
        Me.Controls.Add(Me.m_LabelSingleLayer)
        Me.Controls.Add(Me.m_RadioLayer2)
        Me.Controls.Add(Me.m_RadioLayer1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(439, 495)
        Me.Name = "DlgShapeLayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "図形の画層設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.m_GBoxMethod.ResumeLayout(False)
        Me.m_GBoxMethod.PerformLayout()
        CType(Me.m_SpinLayerNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.m_GBoxAttrib.ResumeLayout(False)
        Me.m_GBoxAttrib.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents m_RadioLayer1 As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioLayer2 As System.Windows.Forms.RadioButton
    Friend WithEvents m_EditSingleLayer As System.Windows.Forms.TextBox
    Friend WithEvents m_BtnSingleLayer As System.Windows.Forms.Button
    Friend WithEvents m_ListVwMethod As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_RadioMethod1 As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioMethod2 As System.Windows.Forms.RadioButton
    Friend WithEvents m_CmbAttrib As System.Windows.Forms.ComboBox
    Friend WithEvents m_LabelAttribType As System.Windows.Forms.Label
    Friend WithEvents m_GBoxMethod As System.Windows.Forms.GroupBox
    Friend WithEvents m_BtnEditMethod As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents m_LabelSingleLayer As System.Windows.Forms.Label
    Friend WithEvents m_SpinLayerNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents m_LabelLayerNum As System.Windows.Forms.Label
    Friend WithEvents m_GBoxAttrib As System.Windows.Forms.GroupBox
    Friend WithEvents m_LabelAttribType2 As System.Windows.Forms.Label
    Friend WithEvents m_BtnAddMethod As System.Windows.Forms.Button
    Friend WithEvents m_BtnRemoveMethod As System.Windows.Forms.Button
    Friend WithEvents m_BtnUp As System.Windows.Forms.Button
    Friend WithEvents m_BtnDown As System.Windows.Forms.Button
End Class
End Namespace
