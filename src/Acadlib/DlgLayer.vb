' Shows a modal dialog for editing a layer's name, color, linetype and lineweight, keeping every
' edit in one LayerMinimumProperty. The caller builds it empty or from a source property, or
' assigns layerproperty before showing it. Load then fills the controls from that object. The
' three picker buttons open AutoCAD dialogs seeded with the current value and write back only when
' the user confirms. The name is copied in only by OK, so the caller reads layerproperty after an
' OK result.
Imports System.Windows.Forms.Form
Imports norroTec.SYVAVIA.WelviDorlib

Namespace Acadlib
Public Class DlgLayer

    'レイヤの属性
    Private m_oLayerProperty As LayerMinimumProperty

#Region "構築・破棄"

    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' An empty-named property ensures that Load and the pickers never read through Nothing.
        m_oLayerProperty = New LayerMinimumProperty("")
    End Sub

    ''' <summary>
    ''' コピーコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal src As LayerMinimumProperty)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Edits go to the object built from src, not to src, so the caller must read results back
        ' through layerproperty.
        m_oLayerProperty = New LayerMinimumProperty(src)        'コピーコンストラクタ
    End Sub
#End Region

#Region "プロパティ"

    ''' <summary>
    ''' レイヤの属性
    ''' </summary>
    ''' <remarks></remarks>
    Public Property layerproperty() As LayerMinimumProperty
        Get
            Return m_oLayerProperty
        End Get

        Set(ByVal Value As LayerMinimumProperty)
            ' Assigning after Load does not refresh the controls, and assigning Nothing makes the
            ' later handlers fail.
            m_oLayerProperty = Value
        End Set
    End Property
#End Region

    '
    ' Event Procedure
    '

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Only the name is taken here, because the picker handlers have already stored their
        ' values. Those values stay in the property even when Cancel is pressed.
        Me.m_oLayerProperty.layername = Me.EditLayername.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    ''' <summary>
    ''' 色の選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnColor.Click

        Try
            Dim dlg As New Autodesk.AutoCAD.Windows.ColorDialog
            dlg.Color = Me.m_oLayerProperty.color
            ' Hiding ByBlock/ByLayer limits the choice to a concrete color, which is needed
            ' because the layer itself is being defined.
            dlg.IncludeByBlockByLayer = False

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.m_oLayerProperty.color = dlg.Color
                ' ColorValue converts the AutoCAD color to a System.Drawing color for the swatch.
                Me.PicBoxColor.BackColor = Me.m_oLayerProperty.color.ColorValue
            End If

        Catch ex As System.Exception
            ' Any failure opening or reading the picker is reported instead of propagating out of
            ' the click handler.
            ErrMsgBox("ColorDialog::ShowDialog", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' 線種の選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnLType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLType.Click

        Try
            Dim dlg As New Autodesk.AutoCAD.Windows.LinetypeDialog
            dlg.Linetype = Me.m_oLayerProperty.ltypeId
            dlg.IncludeByBlockByLayer = False

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.m_oLayerProperty.ltypeId = dlg.Linetype
                ' The dialog returns an id, so the text box shows the name resolved from it.
                Me.EditLType.Text = Me.m_oLayerProperty.ltypename()
            End If

        Catch ex As System.Exception
            ErrMsgBox("LinetypeDialog::ShowDialog", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' 線の太さの選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnLWeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLWeight.Click

        Try
            Dim dlg As New Autodesk.AutoCAD.Windows.LineWeightDialog
            dlg.LineWeight = Me.m_oLayerProperty.lweight
            dlg.IncludeByBlockByLayer = False

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.m_oLayerProperty.lweight = dlg.LineWeight
                ' The lineweight value is rendered as display text through lweightname.
                Me.EditLWeight.Text = Me.m_oLayerProperty.lweightname()
            End If

        Catch ex As System.Exception
            ErrMsgBox("LineWeightDialog::ShowDialog", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Runs once before the form appears, after construction or any layerproperty assignment, so it
    ''' shows whichever object is current then.
    ''' </summary>
    Private Sub DlgLayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.EditLayername.Text = Me.m_oLayerProperty.layername
        Me.PicBoxColor.BackColor = Me.m_oLayerProperty.color.ColorValue
        Me.EditLType.Text = Me.m_oLayerProperty.ltypename()
        Me.EditLWeight.Text = Me.m_oLayerProperty.lweightname()
    End Sub

End Class

End Namespace
