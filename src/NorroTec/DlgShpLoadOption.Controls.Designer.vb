Namespace NorroTec
Partial Class DlgShpLoadOption
    Inherits System.Windows.Forms.Form

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents m_TabPageGeneral As System.Windows.Forms.TabPage
    Friend WithEvents m_BtnPath As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents m_CBoxMValue As System.Windows.Forms.CheckBox
    Friend WithEvents m_CmbPath As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents m_LabelShpFilename As System.Windows.Forms.Label
    Friend WithEvents m_LabelRangeMin As System.Windows.Forms.Label
    Friend WithEvents m_LabelRecord As System.Windows.Forms.Label
    Friend WithEvents m_LabelShapeType As System.Windows.Forms.Label
    Friend WithEvents m_TabPageVersion As System.Windows.Forms.TabPage
    Friend WithEvents m_CmbHatch As System.Windows.Forms.ComboBox
    Friend WithEvents m_LabelHatch As System.Windows.Forms.Label
    Friend WithEvents m_BtnColor As System.Windows.Forms.Button
    Friend WithEvents m_BtnLayer As System.Windows.Forms.Button
    Friend WithEvents m_LabelField As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents m_LabelRangeMax As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents m_TabPageAttrib As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents m_LabelAttrib As System.Windows.Forms.Label
    Friend WithEvents m_CListAttrib As System.Windows.Forms.CheckedListBox
    Friend WithEvents m_CBoxLoadAttrib As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents m_GBoxAttribMode As System.Windows.Forms.GroupBox
    Friend WithEvents m_GBoxAttdefProperty As System.Windows.Forms.GroupBox
    Friend WithEvents m_CmbAttdefPos As System.Windows.Forms.ComboBox
    Friend WithEvents m_LabelAttdefLayer2 As System.Windows.Forms.Label
    Friend WithEvents m_LabelAttdefPos As System.Windows.Forms.Label
    Friend WithEvents m_LabelAttdefLayer As System.Windows.Forms.Label
    Friend WithEvents m_CBoxAttdefColor As System.Windows.Forms.CheckBox
    Friend WithEvents m_BtnAttribPos As System.Windows.Forms.Button
    Friend WithEvents m_BtnAttdefColor As System.Windows.Forms.Button
    Friend WithEvents m_PBoxAttdefColor As System.Windows.Forms.PictureBox
    Friend WithEvents m_LabelAttdefColor As System.Windows.Forms.Label
    Friend WithEvents m_CmbAttdefStyle As System.Windows.Forms.ComboBox
    Friend WithEvents m_EditAttdefHeight As System.Windows.Forms.TextBox
    Friend WithEvents m_LabelAttdefHeight As System.Windows.Forms.Label
    Friend WithEvents m_LabelAttdefStyle As System.Windows.Forms.Label
    Friend WithEvents m_RadioAttrib3 As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioAttrib2 As System.Windows.Forms.RadioButton
    Friend WithEvents m_RadioAttrib1 As System.Windows.Forms.RadioButton
    Friend WithEvents m_TabPageCreateText As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents m_CBoxCreateText As System.Windows.Forms.CheckBox
    Friend WithEvents m_CListCreateText As System.Windows.Forms.CheckedListBox
    Friend WithEvents m_LabelCreateText As System.Windows.Forms.Label
    Friend WithEvents m_GBoxTextStyle As System.Windows.Forms.GroupBox
    Friend WithEvents m_CmbTextPos As System.Windows.Forms.ComboBox
    Friend WithEvents m_LabelTextPos As System.Windows.Forms.Label
    Friend WithEvents m_CBoxTextColor As System.Windows.Forms.CheckBox
End Class
End Namespace
