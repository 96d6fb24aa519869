' Keeps the dialog's M-value checkbox and the "M値" entry of the attribute checklist in step, and
' enables the M-value type and decimal-place controls to match. Each handler can change the
' other's control, so m_bInitDialog serves as a guard. CBoxMValue_CheckedChanged sets it around
' its own SetItemChecked call, so the ItemCheck event that call raises returns at once instead of
' setting the checkbox back.
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace NorroTec
Partial Public Class DlgShpLoadOption
    Inherits System.Windows.Forms.Form

    ' *** 変数定義 ******************************************************************************

    ' *** イベント ******************************************************************************

    '==============================================================================
    ' 機能：「Ｍ値(3値）を属性として与える」チェックボックス変更イベント
    ' 引数：sender I   :イベントソース
    '       e      I   :イベント引数
    ' 戻値：なし
    ' 備考：
    '==============================================================================
    Private Sub CBoxMValue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CBoxMValue.CheckedChanged
        Try
            ' While m_bInitDialog is set, control states are left untouched. That covers dialog
            ' setup and the guarded update at the end of this method.
            If m_bInitDialog Then Exit Sub
            ' Ｍ値の型指定の有効・無効
            m_CmbMValue.Enabled = m_CBoxMValue.Checked
            m_LabelMValueType.Enabled = m_CBoxMValue.Checked
            ' Ｍ値の小数点以下の有効・無効
            If m_CBoxMValue.Checked And 0 < m_CmbMValue.SelectedIndex Then
                m_LabelMValue.Enabled = True
                m_SpinMValue.Enabled = True
            Else
                m_LabelMValue.Enabled = False
                m_SpinMValue.Enabled = False
            End If
            ' Ｍ値をシェープデータテーブルの属性に付加する
            If 0 < m_CListAttrib.Items.Count Then
                Dim ndx As Integer = m_CListAttrib.Items.IndexOf("M値")
                If 0 <= ndx Then
                    ' Raising the guard stops CListAttrib_ItemCheck from reacting to this
                    ' programmatic tick and setting the checkbox again.
                    m_bInitDialog = True
                    m_CListAttrib.SetItemChecked(ndx, m_CBoxMValue.Checked)
                    m_bInitDialog = False
                End If
            End If
        Catch ex As Exception
            SYVAVIA.WelviDorlib.ErrMsgBox("CBoxMValue_CheckedChanged", ex.Message, _
                My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

    '==============================================================================
    ' 機能：「属性の指定」チェックボックスリストチェック状態変化イベント
    ' 引数：sender I   :イベントソース
    '       e      I   :イベント引数
    ' 戻値：なし
    ' 備考：
    '==============================================================================
    Private Sub CListAttrib_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles m_CListAttrib.ItemCheck
        Try
            If m_bInitDialog Then Exit Sub
            ' Only the four M-carrying shape types link the list entry back to the checkbox. For
            ' any other type, ticking "M値" changes nothing else.
            If m_nShapeType = Shapelib.ShapeType.SHPT_MULTIPOINTM Or _
                    m_nShapeType = Shapelib.ShapeType.SHPT_POINTM Or _
                    m_nShapeType = Shapelib.ShapeType.SHPT_POLYGONM Or _
                    m_nShapeType = Shapelib.ShapeType.SHPT_POLYLINEM Then
                Dim ndx As Integer = m_CListAttrib.Items.IndexOf("M値")
                If ndx = e.Index Then
                    ' NewValue is the state about to be applied, so any state but Unchecked,
                    ' including Indeterminate, checks the box. Checking it runs
                    ' CBoxMValue_CheckedChanged, which updates the type and decimal controls.
                    m_CBoxMValue.Checked = (e.NewValue <> CheckState.Unchecked)
                End If
            End If
        Catch ex As Exception
            SYVAVIA.WelviDorlib.ErrMsgBox("CBoxMValue_CheckedChanged", ex.Message, _
                My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

End Class
End Namespace
