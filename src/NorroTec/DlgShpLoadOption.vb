' Declares the designer-managed part of a Windows Forms dialog for shapefile load options. It
' releases the form's component container when the form is disposed. It declares the controls that
' other parts of the partial class can reach and handle events on. It also declares the private
' fields that carry option values, AutoCAD colors, DBF field data, extents and shape type for the
' dialog's lifetime.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports norroTec.SYVAVIA.Acadlib

Namespace NorroTec
    ''-------------------------------------------------------------------------------------------------
    '' <summary>
    '' Shapeファイル読込オプション画面
    '' </summary>
    '' <remarks></remarks>
    ''-------------------------------------------------------------------------------------------------
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class DlgShpLoadOption
        Inherits System.Windows.Forms.Form

        'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The Finally block makes the base Form disposal run even if disposing the component
            ' container throws.
            Try
                ' The container is released only on an explicit Dispose call (disposing True) and
                ' only if one was ever created. A finalizer pass, with disposing False, leaves it
                ' alone.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Windows フォーム デザイナーで必要です。
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' WithEvents lets Handles clauses elsewhere in the partial class bind to these controls.
        ''' Friend exposes them to code in the same assembly.
        ''' </summary>
        Friend WithEvents m_BtnTextPos As System.Windows.Forms.Button
        Friend WithEvents m_GBoxTextLayer As System.Windows.Forms.GroupBox
        Friend WithEvents m_EditTextLayerName As System.Windows.Forms.TextBox
        Friend WithEvents m_LabelTextLayerName As System.Windows.Forms.Label
        Friend WithEvents m_RadioTextLayer3 As System.Windows.Forms.RadioButton
        Friend WithEvents m_RadioTextLayer2 As System.Windows.Forms.RadioButton
        Friend WithEvents m_RadioTextLayer1 As System.Windows.Forms.RadioButton
        Friend WithEvents m_BtnTextLayerName As System.Windows.Forms.Button
        Friend WithEvents m_BtnTextColor As System.Windows.Forms.Button
        Friend WithEvents m_PBoxTextColor As System.Windows.Forms.PictureBox
        Friend WithEvents m_CmbTextStyle As System.Windows.Forms.ComboBox
        Friend WithEvents m_EditTextHeight As System.Windows.Forms.TextBox
        Friend WithEvents m_LabelTextHeight As System.Windows.Forms.Label
        Friend WithEvents m_LabelTextColor As System.Windows.Forms.Label
        Friend WithEvents m_LabelTextStyle As System.Windows.Forms.Label
        Friend WithEvents m_LinkLabel1 As System.Windows.Forms.LinkLabel
        Friend WithEvents m_BtnHelp As System.Windows.Forms.Button
        Friend WithEvents m_GBoxHatchScale As System.Windows.Forms.GroupBox
        Friend WithEvents m_EditHatchScale As System.Windows.Forms.TextBox
        Friend WithEvents m_CBoxHatchScaleAuto As System.Windows.Forms.CheckBox
        Friend WithEvents m_GBoxPolygon As System.Windows.Forms.GroupBox
        Friend WithEvents m_GBoxMValue As System.Windows.Forms.GroupBox
        Friend WithEvents m_LabelMValue As System.Windows.Forms.Label
        Friend WithEvents m_SpinMValue As System.Windows.Forms.NumericUpDown
        Friend WithEvents m_CmbMValue As System.Windows.Forms.ComboBox
        Friend WithEvents m_LabelMValueType As System.Windows.Forms.Label
        Friend WithEvents m_LabelProductName As System.Windows.Forms.Label

#Region "                               メンバー変数"
        Private m_oOptionValue As ShapeLoadOption
        Private m_bExistDbf As Boolean
        ''' <summary>
        ''' These Boolean flags start as False until some code in the class sets them.
        ''' </summary>
        Private m_bInitDialog As Boolean
        Private m_bSelectFileDialog As Boolean
        ''' <summary>
        ''' An ArrayList stores its items as Object, so whoever reads the DBF field data must cast
        ''' each element back to its real type.
        ''' </summary>
        Private m_arDBFFieldData As ArrayList
        ''' <summary>
        ''' Extents3d is a structure, so this field always holds a value and is never Nothing before
        ''' it is assigned.
        ''' </summary>
        Private m_shapeMinimumExtents As Extents3d
        ''' <summary>
        ''' The AutoCAD Color fields are reference types and stay Nothing until code assigns them.
        ''' </summary>
        Private m_oShapeAcadColor As Autodesk.AutoCAD.Colors.Color
        Private m_oAttdefAcadColor As Autodesk.AutoCAD.Colors.Color
        Private m_oTextAcadColor As Autodesk.AutoCAD.Colors.Color
        Private m_oTextLayer As LayerMinimumProperty
        Private m_nShapeType As Shapelib.ShapeType
#End Region

    End Class

End Namespace
