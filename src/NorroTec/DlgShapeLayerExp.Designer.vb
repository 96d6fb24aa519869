Namespace NorroTec
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgShapeLayerExp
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.m_EditLayername = New System.Windows.Forms.TextBox
        Me.m_LabelHighValue = New System.Windows.Forms.Label
        Me.m_BtnLayername = New System.Windows.Forms.Button
        Me.m_CmbLowValue = New System.Windows.Forms.ComboBox
        Me.m_CmbHighValue = New System.Windows.Forms.ComboBox
        Me.m_LabelExp = New System.Windows.Forms.Label
        Me.m_SpinLowValue = New System.Windows.Forms.NumericUpDown
        Me.m_SpinHighValue = New System.Windows.Forms.NumericUpDown
        Dim Label1 As System.Windows.Forms.Label = New System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.m_SpinLowValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.m_SpinHighValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(61, 12)
        Label1.TabIndex = 0
        Label1.Text = "画層名(&L)："
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(10, 44)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(63, 12)
        Label2.TabIndex = 3
        Label2.Text = "下限値(&B)："
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(255, 140)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 0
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
        'm_EditLayername
        '
        Me.m_EditLayername.Location = New System.Drawing.Point(79, 6)
        Me.m_EditLayername.Name = "m_EditLayername"
        Me.m_EditLayername.Size = New System.Drawing.Size(241, 19)
        Me.m_EditLayername.TabIndex = 1
        '
        'm_LabelHighValue
        '
        Me.m_LabelHighValue.AutoSize = True
        Me.m_LabelHighValue.Location = New System.Drawing.Point(10, 79)
        Me.m_LabelHighValue.Name = "m_LabelHighValue"
        Me.m_LabelHighValue.Size = New System.Drawing.Size(63, 12)
        Me.m_LabelHighValue.TabIndex = 6
        Me.m_LabelHighValue.Text = "上限値(&U)："
        Me.m_LabelHighValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'm_BtnLayername
        '
        Me.m_BtnLayername.Location = New System.Drawing.Point(326, 5)
        Me.m_BtnLayername.Name = "m_BtnLayername"
        Me.m_BtnLayername.Size = New System.Drawing.Size(75, 21)
        Me.m_BtnLayername.TabIndex = 2
        Me.m_BtnLayername.Text = "設定(&E)..."
        Me.m_BtnLayername.UseVisualStyleBackColor = True
        '
        'm_CmbLowValue
        '
        Me.m_CmbLowValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbLowValue.FormattingEnabled = True
        Me.m_CmbLowValue.Items.AddRange(New Object() {"＜", "≦", "＝"})
        Me.m_CmbLowValue.Location = New System.Drawing.Point(262, 41)
        Me.m_CmbLowValue.Name = "m_CmbLowValue"
        Me.m_CmbLowValue.Size = New System.Drawing.Size(87, 20)
        Me.m_CmbLowValue.TabIndex = 5
        '
        'm_CmbHighValue
        '
        Me.m_CmbHighValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_CmbHighValue.FormattingEnabled = True
        Me.m_CmbHighValue.Items.AddRange(New Object() {"＜", "≦"})
        Me.m_CmbHighValue.Location = New System.Drawing.Point(79, 76)
        Me.m_CmbHighValue.Name = "m_CmbHighValue"
        Me.m_CmbHighValue.Size = New System.Drawing.Size(87, 20)
        Me.m_CmbHighValue.TabIndex = 7
        '
        'm_LabelExp
        '
        Me.m_LabelExp.Location = New System.Drawing.Point(77, 112)
        Me.m_LabelExp.Name = "m_LabelExp"
        Me.m_LabelExp.Size = New System.Drawing.Size(272, 16)
        Me.m_LabelExp.TabIndex = 9
        Me.m_LabelExp.Text = "Label4"
        '
        'm_SpinLowValue
        '
        Me.m_SpinLowValue.Location = New System.Drawing.Point(79, 42)
        Me.m_SpinLowValue.Name = "m_SpinLowValue"
        Me.m_SpinLowValue.Size = New System.Drawing.Size(177, 19)
        Me.m_SpinLowValue.TabIndex = 4
        '
        'm_SpinHighValue
        '
        Me.m_SpinHighValue.Location = New System.Drawing.Point(172, 77)
        Me.m_SpinHighValue.Name = "m_SpinHighValue"
        Me.m_SpinHighValue.Size = New System.Drawing.Size(177, 19)
        Me.m_SpinHighValue.TabIndex = 8
        '
        'DlgShapeLayerExp
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(414, 179)
        Me.Controls.Add(Me.m_SpinHighValue)
        Me.Controls.Add(Me.m_SpinLowValue)
        Me.Controls.Add(Me.m_LabelExp)
        Me.Controls.Add(Me.m_CmbHighValue)
        Me.Controls.Add(Me.m_CmbLowValue)
        Me.Controls.Add(Me.m_BtnLayername)
        Me.Controls.Add(Me.m_LabelHighValue)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.m_EditLayername)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgShapeLayerExp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "画層の条件設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.m_SpinLowValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.m_SpinHighValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents m_EditLayername As System.Windows.Forms.TextBox
    Friend WithEvents m_LabelHighValue As System.Windows.Forms.Label
    Friend WithEvents m_BtnLayername As System.Windows.Forms.Button
    Friend WithEvents m_CmbLowValue As System.Windows.Forms.ComboBox
    Friend WithEvents m_CmbHighValue As System.Windows.Forms.ComboBox
    Friend WithEvents m_LabelExp As System.Windows.Forms.Label
    Friend WithEvents m_SpinLowValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents m_SpinHighValue As System.Windows.Forms.NumericUpDown

End Class
End Namespace
