Namespace NorroTec
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgTextPosition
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.m_RadioVertical = New System.Windows.Forms.RadioButton()
        Me.m_RadioHorizontal = New System.Windows.Forms.RadioButton()
        Me.m_RadioVAbove = New System.Windows.Forms.RadioButton()
        Me.m_RadioVMiddle = New System.Windows.Forms.RadioButton()
        Me.m_RadioVBelow = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.m_RadioHRight = New System.Windows.Forms.RadioButton()
        Me.m_RadioHCenter = New System.Windows.Forms.RadioButton()
        Me.m_RadioHLeft = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.m_RadioBelowRight = New System.Windows.Forms.RadioButton()
        Me.m_RadioBelowCenter = New System.Windows.Forms.RadioButton()
        Me.m_RadioBelowLeft = New System.Windows.Forms.RadioButton()
        Me.m_RadioMiddleRight = New System.Windows.Forms.RadioButton()
        Me.m_RadioMiddleCenter = New System.Windows.Forms.RadioButton()
        Me.m_RadioMiddleLeft = New System.Windows.Forms.RadioButton()
        Me.m_RadioTopRight = New System.Windows.Forms.RadioButton()
        Me.m_RadioTopCenter = New System.Windows.Forms.RadioButton()
        Me.m_RadioTopLeft = New System.Windows.Forms.RadioButton()
        Me.m_PBoxTextPos = New System.Windows.Forms.PictureBox()
        Me.m_LabelSample1 = New System.Windows.Forms.Label()
        Me.m_LabelSample2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.m_PBoxTextPos, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(502, 309)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 6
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.m_RadioVertical)
        Me.GroupBox2.Controls.Add(Me.m_RadioHorizontal)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 241)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(255, 50)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "複数文字の配置方法"
        '
        'm_RadioVertical
        '
        Me.m_RadioVertical.AutoSize = True
        Me.m_RadioVertical.Location = New System.Drawing.Point(94, 21)
        Me.m_RadioVertical.Name = "m_RadioVertical"
        Me.m_RadioVertical.Size = New System.Drawing.Size(63, 16)
        Me.m_RadioVertical.TabIndex = 1
        Me.m_RadioVertical.TabStop = True
        Me.m_RadioVertical.Text = "垂直(&V)"
        Me.m_RadioVertical.UseVisualStyleBackColor = True
        '
        'm_RadioHorizontal
        '
        Me.m_RadioHorizontal.AutoSize = True
        Me.m_RadioHorizontal.Location = New System.Drawing.Point(15, 21)
        Me.m_RadioHorizontal.Name = "m_RadioHorizontal"
        Me.m_RadioHorizontal.Size = New System.Drawing.Size(63, 16)
        Me.m_RadioHorizontal.TabIndex = 0
        Me.m_RadioHorizontal.TabStop = True
        Me.m_RadioHorizontal.Text = "水平(&H)"
        Me.m_RadioHorizontal.UseVisualStyleBackColor = True
        '
        'm_RadioVAbove
        '
        Me.m_RadioVAbove.AutoSize = True
        Me.m_RadioVAbove.Location = New System.Drawing.Point(15, 18)
        Me.m_RadioVAbove.Name = "m_RadioVAbove"
        Me.m_RadioVAbove.Size = New System.Drawing.Size(51, 16)
        Me.m_RadioVAbove.TabIndex = 0
        Me.m_RadioVAbove.TabStop = True
        Me.m_RadioVAbove.Text = "上(&A)"
        Me.m_RadioVAbove.UseVisualStyleBackColor = True
        '
        'm_RadioVMiddle
        '
        Me.m_RadioVMiddle.AutoSize = True
        Me.m_RadioVMiddle.Location = New System.Drawing.Point(94, 18)
        Me.m_RadioVMiddle.Name = "m_RadioVMiddle"
        Me.m_RadioVMiddle.Size = New System.Drawing.Size(64, 16)
        Me.m_RadioVMiddle.TabIndex = 1
        Me.m_RadioVMiddle.TabStop = True
        Me.m_RadioVMiddle.Text = "中央(&M)"
        Me.m_RadioVMiddle.UseVisualStyleBackColor = True
        '
        'm_RadioVBelow
        '
        Me.m_RadioVBelow.AutoSize = True
        Me.m_RadioVBelow.Location = New System.Drawing.Point(173, 18)
        Me.m_RadioVBelow.Name = "m_RadioVBelow"
        Me.m_RadioVBelow.Size = New System.Drawing.Size(51, 16)
        Me.m_RadioVBelow.TabIndex = 2
        Me.m_RadioVBelow.TabStop = True
        Me.m_RadioVBelow.Text = "下(&B)"
        Me.m_RadioVBelow.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.m_RadioVBelow)
        Me.GroupBox3.Controls.Add(Me.m_RadioVMiddle)
        Me.GroupBox3.Controls.Add(Me.m_RadioVAbove)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(255, 45)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "文字列の垂直位置合わせ"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.m_RadioHRight)
        Me.GroupBox4.Controls.Add(Me.m_RadioHCenter)
        Me.GroupBox4.Controls.Add(Me.m_RadioHLeft)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 63)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(255, 45)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "文字列の水平位置合わせ"
        '
        'm_RadioHRight
        '
        Me.m_RadioHRight.AutoSize = True
        Me.m_RadioHRight.Location = New System.Drawing.Point(173, 18)
        Me.m_RadioHRight.Name = "m_RadioHRight"
        Me.m_RadioHRight.Size = New System.Drawing.Size(51, 16)
        Me.m_RadioHRight.TabIndex = 2
        Me.m_RadioHRight.TabStop = True
        Me.m_RadioHRight.Text = "右(&R)"
        Me.m_RadioHRight.UseVisualStyleBackColor = True
        '
        'm_RadioHCenter
        '
        Me.m_RadioHCenter.AutoSize = True
        Me.m_RadioHCenter.Location = New System.Drawing.Point(94, 18)
        Me.m_RadioHCenter.Name = "m_RadioHCenter"
        Me.m_RadioHCenter.Size = New System.Drawing.Size(63, 16)
        Me.m_RadioHCenter.TabIndex = 1
        Me.m_RadioHCenter.TabStop = True
        Me.m_RadioHCenter.Text = "中心(&C)"
        Me.m_RadioHCenter.UseVisualStyleBackColor = True
        '
        'm_RadioHLeft
        '
        Me.m_RadioHLeft.AutoSize = True
        Me.m_RadioHLeft.Location = New System.Drawing.Point(15, 18)
        Me.m_RadioHLeft.Name = "m_RadioHLeft"
        Me.m_RadioHLeft.Size = New System.Drawing.Size(49, 16)
        Me.m_RadioHLeft.TabIndex = 0
        Me.m_RadioHLeft.TabStop = True
        Me.m_RadioHLeft.Text = "左(&L)"
        Me.m_RadioHLeft.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.m_RadioBelowRight)
        Me.GroupBox5.Controls.Add(Me.m_RadioBelowCenter)
        Me.GroupBox5.Controls.Add(Me.m_RadioBelowLeft)
        Me.GroupBox5.Controls.Add(Me.m_RadioMiddleRight)
        Me.GroupBox5.Controls.Add(Me.m_RadioMiddleCenter)
        Me.GroupBox5.Controls.Add(Me.m_RadioMiddleLeft)
        Me.GroupBox5.Controls.Add(Me.m_RadioTopRight)
        Me.GroupBox5.Controls.Add(Me.m_RadioTopCenter)
        Me.GroupBox5.Controls.Add(Me.m_RadioTopLeft)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 114)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(255, 121)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "図形の存在領域内での文字位置"
        '
        'm_RadioBelowRight
        '
        Me.m_RadioBelowRight.AutoSize = True
        Me.m_RadioBelowRight.Location = New System.Drawing.Point(173, 89)
        Me.m_RadioBelowRight.Name = "m_RadioBelowRight"
        Me.m_RadioBelowRight.Size = New System.Drawing.Size(61, 16)
        Me.m_RadioBelowRight.TabIndex = 8
        Me.m_RadioBelowRight.TabStop = True
        Me.m_RadioBelowRight.Text = "右下(&9)"
        Me.m_RadioBelowRight.UseVisualStyleBackColor = True
        '
        'm_RadioBelowCenter
        '
        Me.m_RadioBelowCenter.AutoSize = True
        Me.m_RadioBelowCenter.Location = New System.Drawing.Point(94, 89)
        Me.m_RadioBelowCenter.Name = "m_RadioBelowCenter"
        Me.m_RadioBelowCenter.Size = New System.Drawing.Size(73, 16)
        Me.m_RadioBelowCenter.TabIndex = 7
        Me.m_RadioBelowCenter.TabStop = True
        Me.m_RadioBelowCenter.Text = "下中心(&8)"
        Me.m_RadioBelowCenter.UseVisualStyleBackColor = True
        '
        'm_RadioBelowLeft
        '
        Me.m_RadioBelowLeft.AutoSize = True
        Me.m_RadioBelowLeft.Location = New System.Drawing.Point(15, 89)
        Me.m_RadioBelowLeft.Name = "m_RadioBelowLeft"
        Me.m_RadioBelowLeft.Size = New System.Drawing.Size(61, 16)
        Me.m_RadioBelowLeft.TabIndex = 6
        Me.m_RadioBelowLeft.TabStop = True
        Me.m_RadioBelowLeft.Text = "左下(&7)"
        Me.m_RadioBelowLeft.UseVisualStyleBackColor = True
        '
        'm_RadioMiddleRight
        '
        Me.m_RadioMiddleRight.AutoSize = True
        Me.m_RadioMiddleRight.Location = New System.Drawing.Point(173, 57)
        Me.m_RadioMiddleRight.Name = "m_RadioMiddleRight"
        Me.m_RadioMiddleRight.Size = New System.Drawing.Size(73, 16)
        Me.m_RadioMiddleRight.TabIndex = 5
        Me.m_RadioMiddleRight.TabStop = True
        Me.m_RadioMiddleRight.Text = "右中央(&6)"
        Me.m_RadioMiddleRight.UseVisualStyleBackColor = True
        '
        'm_RadioMiddleCenter
        '
        Me.m_RadioMiddleCenter.AutoSize = True
        Me.m_RadioMiddleCenter.Location = New System.Drawing.Point(94, 57)
        Me.m_RadioMiddleCenter.Name = "m_RadioMiddleCenter"
        Me.m_RadioMiddleCenter.Size = New System.Drawing.Size(61, 16)
        Me.m_RadioMiddleCenter.TabIndex = 4
        Me.m_RadioMiddleCenter.TabStop = True
        Me.m_RadioMiddleCenter.Text = "中央(&5)"
        Me.m_RadioMiddleCenter.UseVisualStyleBackColor = True
        '
        'm_RadioMiddleLeft
        '
        Me.m_RadioMiddleLeft.AutoSize = True
        Me.m_RadioMiddleLeft.Location = New System.Drawing.Point(15, 57)
        Me.m_RadioMiddleLeft.Name = "m_RadioMiddleLeft"
        Me.m_RadioMiddleLeft.Size = New System.Drawing.Size(73, 16)
        Me.m_RadioMiddleLeft.TabIndex = 3
        Me.m_RadioMiddleLeft.TabStop = True
        Me.m_RadioMiddleLeft.Text = "左中央(&4)"
        Me.m_RadioMiddleLeft.UseVisualStyleBackColor = True
        '
        'm_RadioTopRight
        '
        Me.m_RadioTopRight.AutoSize = True
        Me.m_RadioTopRight.Location = New System.Drawing.Point(173, 25)
        Me.m_RadioTopRight.Name = "m_RadioTopRight"
        Me.m_RadioTopRight.Size = New System.Drawing.Size(61, 16)
        Me.m_RadioTopRight.TabIndex = 2
        Me.m_RadioTopRight.TabStop = True
        Me.m_RadioTopRight.Text = "右上(&3)"
        Me.m_RadioTopRight.UseVisualStyleBackColor = True
        '
        'm_RadioTopCenter
        '
        Me.m_RadioTopCenter.AutoSize = True
        Me.m_RadioTopCenter.Location = New System.Drawing.Point(94, 25)
        Me.m_RadioTopCenter.Name = "m_RadioTopCenter"
        Me.m_RadioTopCenter.Size = New System.Drawing.Size(73, 16)
        Me.m_RadioTopCenter.TabIndex = 1
        Me.m_RadioTopCenter.TabStop = True
        Me.m_RadioTopCenter.Text = "上中心(&2)"
        Me.m_RadioTopCenter.UseVisualStyleBackColor = True
        '
        'm_RadioTopLeft
        '
        Me.m_RadioTopLeft.AutoSize = True
        Me.m_RadioTopLeft.Location = New System.Drawing.Point(15, 25)
        Me.m_RadioTopLeft.Name = "m_RadioTopLeft"
        Me.m_RadioTopLeft.Size = New System.Drawing.Size(61, 16)
        Me.m_RadioTopLeft.TabIndex = 0
        Me.m_RadioTopLeft.TabStop = True
        Me.m_RadioTopLeft.Text = "左上(&1)"
        Me.m_RadioTopLeft.UseVisualStyleBackColor = True
        '
        'm_PBoxTextPos
        '
        Me.m_PBoxTextPos.BackgroundImage = My.Resources.Resources.Image1
        Me.m_PBoxTextPos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.m_PBoxTextPos.Location = New System.Drawing.Point(365, 47)
        Me.m_PBoxTextPos.Name = "m_PBoxTextPos"
        Me.m_PBoxTextPos.Size = New System.Drawing.Size(200, 200)
        Me.m_PBoxTextPos.TabIndex = 29
        Me.m_PBoxTextPos.TabStop = False
        '
        'm_LabelSample1
        '
        Me.m_LabelSample1.AutoSize = True
        Me.m_LabelSample1.BackColor = System.Drawing.Color.White
        Me.m_LabelSample1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.m_LabelSample1.Location = New System.Drawing.Point(420, 134)
        Me.m_LabelSample1.Name = "m_LabelSample1"
        Me.m_LabelSample1.Size = New System.Drawing.Size(71, 14)
        Me.m_LabelSample1.TabIndex = 4
        Me.m_LabelSample1.Text = "属性1 属性2"
        Me.m_LabelSample1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'm_LabelSample2
        '
        Me.m_LabelSample2.AutoSize = True
        Me.m_LabelSample2.BackColor = System.Drawing.Color.White
        Me.m_LabelSample2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.m_LabelSample2.Location = New System.Drawing.Point(420, 151)
        Me.m_LabelSample2.Name = "m_LabelSample2"
        Me.m_LabelSample2.Size = New System.Drawing.Size(37, 14)
        Me.m_LabelSample2.TabIndex = 5
        Me.m_LabelSample2.Text = "属性2"
        Me.m_LabelSample2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DlgTextPosition
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(660, 347)
        Me.Controls.Add(Me.m_LabelSample2)
        Me.Controls.Add(Me.m_LabelSample1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.m_PBoxTextPos)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgTextPosition"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "文字列の位置合わせ設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.m_PBoxTextPos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents m_RadioVertical As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioHorizontal As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioVAbove As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioVMiddle As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioVBelow As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents m_RadioHRight As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioHCenter As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioHLeft As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents m_RadioBelowRight As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioBelowCenter As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioBelowLeft As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioMiddleRight As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioMiddleCenter As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioMiddleLeft As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioTopRight As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioTopCenter As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioTopLeft As System.Windows.Forms.RadioButton
    Friend WithEvents m_PBoxTextPos As System.Windows.Forms.PictureBox
    Friend WithEvents m_LabelSample1 As System.Windows.Forms.Label
    Friend WithEvents m_LabelSample2 As System.Windows.Forms.Label
End Class
End Namespace
