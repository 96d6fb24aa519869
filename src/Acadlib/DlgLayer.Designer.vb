Namespace Acadlib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgLayer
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
        Me.BtnColor = New System.Windows.Forms.Button
        Me.EditLayername = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PicBoxColor = New System.Windows.Forms.PictureBox
        Me.EditLType = New System.Windows.Forms.TextBox
        Me.EditLWeight = New System.Windows.Forms.TextBox
        Me.BtnLType = New System.Windows.Forms.Button
        Me.BtnLWeight = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PicBoxColor, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(179, 120)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(160, 33)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(74, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(83, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(74, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'BtnColor
        '
        Me.BtnColor.Location = New System.Drawing.Point(143, 31)
        Me.BtnColor.Name = "BtnColor"
        Me.BtnColor.Size = New System.Drawing.Size(70, 22)
        Me.BtnColor.TabIndex = 3
        Me.BtnColor.Text = "変更(&1)..."
        Me.BtnColor.UseVisualStyleBackColor = True
        '
        'EditLayername
        '
        Me.EditLayername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditLayername.Location = New System.Drawing.Point(79, 6)
        Me.EditLayername.Name = "EditLayername"
        Me.EditLayername.Size = New System.Drawing.Size(257, 19)
        Me.EditLayername.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "画層名(&L)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(50, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "色："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(38, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "線種："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "線の太さ："
        '
        'PicBoxColor
        '
        Me.PicBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicBoxColor.Location = New System.Drawing.Point(79, 31)
        Me.PicBoxColor.Name = "PicBoxColor"
        Me.PicBoxColor.Size = New System.Drawing.Size(58, 22)
        Me.PicBoxColor.TabIndex = 18
        Me.PicBoxColor.TabStop = False
        '
        'EditLType
        '
        Me.EditLType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditLType.Location = New System.Drawing.Point(79, 62)
        Me.EditLType.Name = "EditLType"
        Me.EditLType.ReadOnly = True
        Me.EditLType.Size = New System.Drawing.Size(181, 19)
        Me.EditLType.TabIndex = 5
        Me.EditLType.TabStop = False
        '
        'EditLWeight
        '
        Me.EditLWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditLWeight.Location = New System.Drawing.Point(79, 90)
        Me.EditLWeight.Name = "EditLWeight"
        Me.EditLWeight.ReadOnly = True
        Me.EditLWeight.Size = New System.Drawing.Size(181, 19)
        Me.EditLWeight.TabIndex = 8
        Me.EditLWeight.TabStop = False
        '
        'BtnLType
        '
        Me.BtnLType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLType.Location = New System.Drawing.Point(266, 60)
        Me.BtnLType.Name = "BtnLType"
        Me.BtnLType.Size = New System.Drawing.Size(70, 22)
        Me.BtnLType.TabIndex = 6
        Me.BtnLType.Text = "変更(&2)..."
        Me.BtnLType.UseVisualStyleBackColor = True
        '
        'BtnLWeight
        '
        Me.BtnLWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLWeight.Location = New System.Drawing.Point(266, 88)
        Me.BtnLWeight.Name = "BtnLWeight"
        Me.BtnLWeight.Size = New System.Drawing.Size(70, 22)
        Me.BtnLWeight.TabIndex = 9
        Me.BtnLWeight.Text = "変更(&3)..."
        Me.BtnLWeight.UseVisualStyleBackColor = True
        '
        'DlgLayer
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(351, 165)
        Me.Controls.Add(Me.BtnLWeight)
        Me.Controls.Add(Me.BtnLType)
        Me.Controls.Add(Me.BtnColor)
        Me.Controls.Add(Me.EditLWeight)
        Me.Controls.Add(Me.EditLType)
        Me.Controls.Add(Me.PicBoxColor)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.EditLayername)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgLayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "画層設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PicBoxColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents BtnColor As System.Windows.Forms.Button
    Friend WithEvents EditLayername As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PicBoxColor As System.Windows.Forms.PictureBox
    Friend WithEvents EditLType As System.Windows.Forms.TextBox
    Friend WithEvents EditLWeight As System.Windows.Forms.TextBox
    Friend WithEvents BtnLType As System.Windows.Forms.Button
    Friend WithEvents BtnLWeight As System.Windows.Forms.Button

End Class
End Namespace
