' Validates a chosen .shp path, reads its shape header and any .dbf field layout, then refreshes
' and enables or disables the controls on the general, attribute and label tab pages. When the
' dialog is saved, the control states are written back into m_oOptionValue. Update_AllPages stores
' the shape type in m_nShapeType, the field list in m_arDBFFieldData and the .dbf presence flag in
' m_bExistDbf, and the later enable and save routines read these fields, so it must run before
' them. Two helpers convert AutoCAD text alignment modes to a packed position byte and back.
Imports System
Imports System.IO

Imports System.Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports norroTec.SYVAVIA.Acadlib
Imports norroTec.SYVAVIA.WelviDorlib

Imports norroTec.SYVAVIA.NorroTec.Shapelib


Namespace NorroTec
Partial Public Class DlgShpLoadOption
    Inherits System.Windows.Forms.Form

    ' AutoCADの色の情報は Autodesk.AutoCAD.Colors.Color を用いて行う


    ' .shpファイルパスなどのエディットコントロールはEN_CHANGEなどのメッセージの応答に使えないので，
    ' インターフェイス上は最初の.shpパスが定まって以降，各ページを一括編集可能にしておき，有効な.shpが選択されたかどうかは
    ' この関数の戻り値で確かめる．

    ' 初期ダイアログのときは呼び出されず，一括更新されたよう感じさせているが，ここでは判定をして呼び分けている
    Private Function Update_AllPages(ByVal szShpPath As String, _
                                    Optional ByVal bDisplayMsg As Boolean = False) As Boolean

        ' The result stays False unless every check passes and control reaches the final
        ' assignment. Each rejection leaves through Exit Try, so the pages are updated only for a
        ' fully accepted file.
        Update_AllPages = False
        Try

            If True = String.IsNullOrEmpty(szShpPath) Then Exit Try 'ファイルパスなし，ファイル無し，shx無し不可

            If System.IO.File.Exists(szShpPath) = False Then Exit Try

            ' ChangeExtension swaps only the extension, so "roads.shp" becomes "roads.shx" in the
            ' same folder. A .shp without its .shx index beside it is rejected.
            Dim shxFile As String = System.IO.Path.ChangeExtension(szShpPath, "shx")


            If System.IO.File.Exists(shxFile) = False Then 'ファイルがない場合 returnでExit
                If bDisplayMsg = True Then
                    Dim szShxFileName As String = System.IO.Path.GetFileName(shxFile)
                    Dim szfmt As String = My.Resources.Resources.IDS_INFO_NOTHING_SHX
                    Dim szMsg As String = System.String.Format(szfmt, szShxFileName)
                    MsgBox(szMsg)
                End If
                Exit Try
            End If

            Dim nShapeNum As Integer 'オブジェクト数
            ' VB array bounds are upper indices, so each array has four elements (0 to 3) for
            ' ReadSHPFileHeader to fill.
            Dim xMin(3), xMax(3) As Double 'バウンディングボックス
            Dim szShapeTypeString As String
            szShapeTypeString = String.Empty

            ' Shapelibで，.shp/.shxヘッダ読み込み
            If Not ReadSHPFileHeader(szShpPath, nShapeNum, m_nShapeType, szShapeTypeString, xMin, xMax) Then Exit Try
            ' The header read has just written the type into the form field m_nShapeType, which
            ' SaveData_AttribPage reads later. NULL and MULTIPATCH files are refused here, before
            ' any field data is touched.
            If m_nShapeType = ShapeType.SHPT_NULL Then
                If bDisplayMsg = True Then
                    MsgBox(My.Resources.Resources.IDS_ERR_SHAPETYPE_NULL)
                End If
                Exit Try 'Nullの場合終了
            End If

            If m_nShapeType = ShapeType.SHPT_MULTIPATCH Then
                If bDisplayMsg = True Then
                    MsgBox(My.Resources.Resources.IDS_ERR_SHAPETYPE_MULTIPATCH)
                End If
                Exit Try
            End If

            ' Cleared before looking for the .dbf, so a file without one leaves the attribute and
            ' label pages with an empty field list.
            m_arDBFFieldData.Clear() 'フィールド初期化

            Dim szFieldNum As String 'フィールドの数

            ' Default field-count text used when no .dbf exists; it is replaced by the real count
            ' further down.
            szFieldNum = My.Resources.Resources.IDS_INFO_ZERO_FIELD
            Dim dbfFile As String = System.IO.Path.ChangeExtension(szShpPath, "dbf")

            If System.IO.File.Exists(dbfFile) = True Then ' dbfファイルがある場合
                m_bExistDbf = True
                Dim nRecordNum As Integer 'レコード数
                Dim nFieldNum As Integer 'フィールド数

                'もし存在するなら，.dbf属性構造読み込み，戻り値をフィールド構造として，これをリストコントロールに反映
                If Not ReadDBFFile(szShpPath, m_arDBFFieldData, nFieldNum, nRecordNum) Then Exit Try

                ' Each .dbf record pairs with one shape, so the counts must match. Unlike the
                ' other checks, this message is shown even when bDisplayMsg is False.
                If nRecordNum <> nShapeNum Then
                    MsgBox(My.Resources.Resources.IDS_ERR_DISCORD_NUM)
                    Exit Try
                End If

                ' Outside the initial dialog, both name lists are rebuilt from scratch and hold
                ' every field name, in the order they appear in the .dbf.
                If m_bInitDialog = False Then 'シェイプオプション以外を一括更新
                    m_oOptionValue.attribNames.Clear()
                    m_oOptionValue.textAttribName.Clear()
                    For Each fieldData As Shapelib.DBFFieldData In m_arDBFFieldData
                        m_oOptionValue.attribNames.Add(fieldData.field.name)
                        m_oOptionValue.textAttribName.Add(fieldData.field.name)
                    Next
                Else

                    ' m_oOptionValue.currentFieldNameの値で，新しい初期値をセット

                    For Each slayerexp As ShapeLayerExpression In m_oOptionValue.shapeLayerExp
                        ' During the initial dialog, only expressions with no field yet are bound,
                        ' to the first field whose name equals currentFieldName. If no field has
                        ' that name, fieldData stays Nothing.
                        If slayerexp.fieldData Is Nothing Then
                            For Each fieldData As Shapelib.DBFFieldData In m_arDBFFieldData
                                If fieldData.field.name = m_oOptionValue.currentFieldName Then
                                    slayerexp.fieldData = fieldData
                                    Exit For
                                End If
                            Next
                        End If
                    Next


                    ' Same binding rule as the layer expressions, applied to the colour
                    ' expressions.
                    For Each sColorExp As ShapeColorExpression In m_oOptionValue.shapeColorExp
                        If sColorExp.fieldData Is Nothing Then
                            For Each fieldData As Shapelib.DBFFieldData In m_arDBFFieldData
                                If fieldData.field.name = m_oOptionValue.currentFieldName Then
                                    sColorExp.fieldData = fieldData
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If

                ' The count is passed to the general page as text, for example 5 fields gives "5".
                szFieldNum = nFieldNum.ToString()
            Else
                ' A missing .dbf is not fatal. Without messages, loading continues silently with
                ' zero fields. With messages, Yes continues and No returns False.
                m_bExistDbf = False
                If bDisplayMsg = True Then
                    Dim szDbfFileName As String = System.IO.Path.GetFileName(dbfFile)
                    Dim szfmt As String = My.Resources.Resources.IDS_INFO_NOTHING_DBF
                    Dim szMsg As String = System.String.Format(szfmt, szDbfFileName)
                    If MsgBoxResult.No = MsgBox(szMsg, _
                            MsgBoxStyle.YesNo Or MsgBoxStyle.Information) Then ' NO（キャンセル）の場合終了，YES入力続行
                        Exit Try
                    End If
                End If
            End If


            ' Page contents are refreshed first and control enabling follows, so the enable
            ' routines work on the newly loaded shape type and .dbf flag.
            Update_GeneralPage(szShpPath, m_nShapeType, szShapeTypeString, nShapeNum, szFieldNum, xMin, xMax)
            Update_AttribPage(m_arDBFFieldData, m_nShapeType)
            Update_LabelPage(m_arDBFFieldData)

            ' タイプによっては無効化されるコントロールあり
            EnableCtrls_GeneralPage(m_nShapeType, m_bExistDbf)

            ' .dbfがない場合 属性関係のUI無効化
            EnableCtrls_AttribPage(m_bExistDbf)
            EnableCtrls_LabelPage(m_bExistDbf)

            Update_AllPages = True


        Catch e As System.Exception
            ' Any exception ends with a False result. The message box appears only when
            ' bDisplayMsg is set.
            If bDisplayMsg = True Then
                CommonModule.ErrMsgBox("Enable_AllPages", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End If
        Finally

        End Try

    End Function


    ' 「一般」ページにあるグループ/コントロールの有効/無効制御
    ' .shpのタイプによって決まる．何らかの条件をもとに有効/無効の変更が生じるコントロールも面倒を避けるため一度に処理する
    Private Sub EnableCtrls_GeneralPage(ByVal nShapeType As Shapelib.ShapeType, ByVal bExistDbf As Boolean)
        Try
            ' Both buttons are hidden on every call, whatever the shape type.
            m_BtnLayer.Visible = False
            m_BtnColor.Visible = False

            ' ラベルページの削除

            Dim nTabIndex As Integer = TabControl1.TabPages.IndexOf(m_TabPageCreateText)
            ' IndexOf returns -1 when the page is not in the tab control, so repeat calls do
            ' nothing. The text-label page is removed whenever it is present.
            If 0 <= nTabIndex Then TabControl1.TabPages.RemoveAt(nTabIndex)

            ' .shpタイプにより線形／M値モード選択GBX(m_GBoxMValue)の有効/無効

            If nShapeType = Shapelib.ShapeType.SHPT_POINTM Or nShapeType = Shapelib.ShapeType.SHPT_POLYLINEM _
                Or nShapeType = Shapelib.ShapeType.SHPT_POLYGONM Or nShapeType = Shapelib.ShapeType.SHPT_MULTIPOINTM Then '線形／M値表示モードGBx 有効化

                ' Only the four M-carrying types (POINTM, POLYLINEM, POLYGONM, MULTIPOINTM) enable
                ' the group; Z types do not.
                m_GBoxMValue.Enabled = True

                '表示GBx選択に伴い別のコントロール有効/無効 

                m_CmbMValue.Enabled = m_CBoxMValue.Checked ' 線形／M値表示モードコンボボックスの有効無効．チェック状態
                m_LabelMValueType.Enabled = m_CBoxMValue.Checked ' 属性タイプラベル 有効無効

                ' SaveData_GeneralPage maps index 0 to the string field type, so the
                ' decimal-places spinner and its label are disabled for it. For index 1 (integer)
                ' or 2 (double), they follow the checkbox.
                If m_CmbMValue.SelectedIndex = 0 Then
                    m_LabelMValue.Enabled = False
                    m_SpinMValue.Enabled = False
                Else
                    m_LabelMValue.Enabled = m_CBoxMValue.Checked ' コントロール有効無効．チェック状態
                    m_SpinMValue.Enabled = m_CBoxMValue.Checked  ' コントロール有効無効．チェック状態
                End If
            Else
                ' In WinForms a disabled group box also disables its children, so the inner
                ' controls need no separate change here.
                m_GBoxMValue.Enabled = False
            End If

            ' .shpタイプにより、ハッチング関係のコントロールの有効/無効

            If nShapeType = Shapelib.ShapeType.SHPT_POLYGON Or nShapeType = Shapelib.ShapeType.SHPT_POLYGONZ _
                    Or nShapeType = Shapelib.ShapeType.SHPT_POLYGONM Then 'ポリゴンの場合ハッチング選択

                ' Hatching applies only to plain, Z and M polygons.
                m_CmbHatch.Enabled = True
                m_LabelHatch.Enabled = True

                m_GBoxHatchScale.Enabled = True
                ' A scale can be typed only while automatic scaling is unchecked.
                m_EditHatchScale.Enabled = Not m_CBoxHatchScaleAuto.Checked

            Else ' ポリゴン以外の場合
                m_CmbHatch.Enabled = False
                m_LabelHatch.Enabled = False
                m_GBoxHatchScale.Enabled = False
            End If

        Catch e As System.Exception
            CommonModule.ErrMsgBox("EnableCtrls_GeneralPage", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try
    End Sub

    ' 属性ページにあるグループ/コントロールの有効/無効制御
    ' .shpとしてサポートされていないタイプの場合，その他の設定不可とする
    ' また一部無効化されていないかぎり，起動時のデフォルト設定では有効
    Private Sub EnableCtrls_AttribPage(ByVal bEnable As Boolean, Optional ByVal bTargetCheckBox As Boolean = True)
        Try
            ' The tab itself is always enabled; only its contents are switched.
            m_TabPageAttrib.Enabled = True ' とりあえずタブ自体は有効にしておく

            ' When bTargetCheckBox is False, the load checkbox is forced on even if bEnable is
            ' False.
            If bTargetCheckBox = True Then
                m_CBoxLoadAttrib.Enabled = bEnable
            Else
                m_CBoxLoadAttrib.Enabled = True ' 初期ダイアログの場合常に有効
            End If


            ' The controls below follow the checkbox as well: with a .dbf present but loading
            ' unchecked, the list and mode group are disabled.
            If bEnable = True AndAlso m_CBoxLoadAttrib.Checked = False Then bEnable = False
            ' 一番上の。Enableの制御
            m_LabelAttrib.Enabled = bEnable
            m_CListAttrib.Enabled = bEnable
            m_GBoxAttribMode.Enabled = bEnable


            ' This branch only turns sub-controls off. Nothing here sets the property group or the
            ' colour controls back to enabled.
            If bEnable Then 'チェックボックスがEnableのとき下を制御
                'ラジオボタン1はチェックが入っていない場合，属性設定グループを操作できない とする

                If Not m_RadioAttrib1.Checked Then m_GBoxAttdefProperty.Enabled = False


                ' 色情報

                If m_CBoxAttdefColor.Checked Then 'Checkされてたら色情報無効
                    ' The checkbox is saved as IsAttdefColorSameAsShape, so while it is checked
                    ' the separate colour picker is switched off.
                    m_LabelAttdefColor.Enabled = False
                    m_PBoxAttdefColor.Enabled = False
                    m_BtnAttdefColor.Enabled = False
                End If


            End If


        Catch e As System.Exception
            CommonModule.ErrMsgBox("EnableCtrls_AttribPage", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally
        End Try

    End Sub

    ' ラベルページにあるグループ/コントロールの有効/無効制御
    ' .shpとしてサポートされていないタイプの場合，その他の設定不可とする
    ' また一部無効化されていないかぎり，起動時のデフォルト設定では有効
    Private Sub EnableCtrls_LabelPage(ByVal bEnable As Boolean, Optional ByVal bTargetCheckBox As Boolean = True)

        Try
            ' とりあえずタブ自体は有効にしておく
            m_TabPageCreateText.Enabled = True

            If bTargetCheckBox = True Then
                ' Same rule as the attribute page: the checkbox follows bEnable unless
                ' bTargetCheckBox is False.
                m_CBoxCreateText.Enabled = bEnable
            Else
                ' 初期ダイアログの場合常に有効
                m_CBoxCreateText.Enabled = True
            End If


            ' As on the attribute page, an unchecked create-text box disables the list and style
            ' group even when a .dbf exists.
            If bEnable = True AndAlso m_CBoxCreateText.Checked = False Then bEnable = False

            ' 一番上の。Enableの制御

            m_LabelCreateText.Enabled = bEnable

            m_CListCreateText.Enabled = bEnable

            m_GBoxTextStyle.Enabled = bEnable


            If bEnable Then
                'チェックボックスがEnableのとき下を制御

                If m_CBoxTextColor.Checked Then 'Checkされてたら色情報無効
                    ' Checked means IsTextColorSameAsShape is saved, so the explicit text colour
                    ' controls are switched off.
                    m_LabelTextColor.Enabled = False
                    m_PBoxTextColor.Enabled = False
                    m_BtnTextColor.Enabled = False
                End If

                ' Only the third layer option (saved as textLayerMode 2) uses an explicit layer
                ' name, so the name controls are disabled for the other two.
                If m_RadioTextLayer3.Checked = False Then 'レイヤオプション3以外 レイヤ情報操作は無効
                    m_LabelTextLayerName.Enabled = False
                    m_EditTextLayerName.Enabled = False
                    m_BtnTextLayerName.Enabled = False
                End If

            End If


        Catch e As System.Exception
            CommonModule.ErrMsgBox("EnableCtrls_LabelPage", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' Each page saver catches its own exceptions, so a failure in one page still lets the
    ''' following pages save.
    ''' </summary>
    Private Sub Save_AllPages()
        SaveData_GeneralPage()
        SaveData_AttribPage()
        SaveData_LabelPage()
    End Sub

    Private Sub SaveData_GeneralPage()
        Try
            '一般

            m_oOptionValue.shpfilename = m_CmbPath.Text
            ' The MRU list is rebuilt from every entry in the path combo, not just the selected
            ' one.
            m_oOptionValue.mru.Clear()

            For Each mrupath As Object In m_CmbPath.Items ' コンボボックスの値はすべてセーブする
                m_oOptionValue.mru.Add(mrupath.ToString())
            Next


            m_oOptionValue.IsLoadMValueAsAttrib = m_CBoxMValue.Checked

            ' Index 1 gives integer, 2 gives double, and any other index, including 0 or -1, gives
            ' string.
            Select Case m_CmbMValue.SelectedIndex
                Case 1
                    m_oOptionValue.mvalueFieldType = Shapelib.FieldType.FTInteger
                Case 2
                    m_oOptionValue.mvalueFieldType = Shapelib.FieldType.FTDouble
                Case Else
                    m_oOptionValue.mvalueFieldType = Shapelib.FieldType.FTString
            End Select


            ' If the spinner value has a fractional part, Convert.ToInt32 rounds it to the nearest
            ' integer, with halves going to the even number (2.5 becomes 2).
            m_oOptionValue.mvalueDec = System.Convert.ToInt32(m_SpinMValue.Value)

            m_oOptionValue.hatchPattern = m_CmbHatch.Text
            m_oOptionValue.IsHatchScaleAuto = m_CBoxHatchScaleAuto.Checked
            ' CDbl throws on non-numeric text. The handler below then reports it, leaving
            ' hatchScale at its old value while the earlier assignments remain saved.
            m_oOptionValue.hatchScale = CDbl(m_EditHatchScale.Text)
        Catch e As System.Exception
            CommonModule.ErrMsgBox("SaveData_GeneralPage", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The shape-type check below relies on m_nShapeType, which Update_AllPages set.
    ''' </summary>
    Private Sub SaveData_AttribPage()
        Try
            m_oOptionValue.IsLoadAttrib = m_CBoxLoadAttrib.Checked


            ' M値を持つタイプの場合，リストからM値項目を除く

            If m_nShapeType = Shapelib.ShapeType.SHPT_MULTIPOINTM Or m_nShapeType = Shapelib.ShapeType.SHPT_POINTM _
                Or m_nShapeType = Shapelib.ShapeType.SHPT_POLYGONM Or m_nShapeType = Shapelib.ShapeType.SHPT_POLYLINEM Then
                Dim nItemIdx As Integer
                ' The "M値" entry is removed from the list control itself before the checked items
                ' are read. It is never saved as an attribute name and no longer appears in the
                ' list afterwards.
                nItemIdx = m_CListAttrib.Items.IndexOf("M値")
                If nItemIdx >= 0 Then
                    m_CListAttrib.Items.RemoveAt(nItemIdx)
                End If

            End If

            m_oOptionValue.attribNames.Clear()

            Dim chkItem As Object
            For Each chkItem In m_CListAttrib.CheckedItems
                m_oOptionValue.attribNames.Add(chkItem.ToString())
            Next


            ' Attribute modes are 0, 1 and 2 for radio buttons 1, 2 and 3, with button 1 as the
            ' fallback.
            If m_RadioAttrib2.Checked Then 'ラジオボタン2が選択されている場合
                m_oOptionValue.attribMode = 1
            ElseIf m_RadioAttrib3.Checked Then 'ラジオボタン3が選択されている場合
                m_oOptionValue.attribMode = 2
            Else
                m_oOptionValue.attribMode = 0
            End If


            m_oOptionValue.attdefStyleProperty.stylename = m_CmbAttdefStyle.Text

            Dim nHeight As Double
            ' Text that does not parse leaves the previously stored height unchanged instead of
            ' raising an error.
            If Double.TryParse(m_EditAttdefHeight.Text, nHeight) Then
                m_oOptionValue.attdefStyleProperty.height = nHeight
            End If

            m_oOptionValue.attdefStyleProperty.color = m_oAttdefAcadColor
            m_oOptionValue.IsAttdefColorSameAsShape = m_CBoxAttdefColor.Checked

            ' The position is the index of the first align string equal to the combo text, cast to
            ' the enum. For example, a match at the third string stores 2. With no match,
            ' attdefPosition keeps its old value.
            Dim idx As Integer = 0
            For Each alignStr As String In m_oOptionValue.attdefStyleProperty.alignStrings
                If m_CmbAttdefPos.Text = alignStr Then
                    m_oOptionValue.attdefPosition = CType(idx, TextPositionProperty.TextPositionInBoundBlock)
                    Exit For
                End If
                idx += 1
            Next

        Catch e As System.Exception
            CommonModule.ErrMsgBox("SaveData_AttribPage", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try
    End Sub

    Private Sub SaveData_LabelPage()

        Try
            '文字ラベル

            m_oOptionValue.IsCreateText = m_CBoxCreateText.Checked

            ' Only the checked fields are kept, overwriting the full field list that
            ' Update_AllPages may have stored.
            m_oOptionValue.textAttribName.Clear()

            Dim chkItem As Object
            For Each chkItem In m_CListCreateText.CheckedItems
                m_oOptionValue.textAttribName.Add(chkItem.ToString()) '値を登録
            Next


            m_oOptionValue.textStyleProperty.stylename = m_CmbTextStyle.Text

            Dim nHeight As Double
            ' As on the attribute page, an unparseable height keeps the previous value.
            If Double.TryParse(m_EditTextHeight.Text, nHeight) Then
                m_oOptionValue.textStyleProperty.height = nHeight
            End If


            m_oOptionValue.textStyleProperty.color = m_oTextAcadColor
            m_oOptionValue.IsTextColorSameAsShape = m_CBoxTextColor.Checked

            ' Layer modes are 0, 1 and 2 for options 1, 2 and 3, with option 1 as the fallback.
            If m_RadioTextLayer2.Checked Then
                m_oOptionValue.textLayerMode = 1
            ElseIf m_RadioTextLayer3.Checked Then
                m_oOptionValue.textLayerMode = 2

            Else
                m_oOptionValue.textLayerMode = 0
            End If


            '' ラベルグループのレイヤー情報を保存
            m_oOptionValue.textLayerProperty = m_oTextLayer


        Catch e As System.Exception
            CommonModule.ErrMsgBox("SaveData_LabelPage", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Builds one byte by ORing a horizontal flag with a vertical flag. Horizontal modes other than
    ''' center and right become left, and vertical modes other than middle and bottom become above.
    ''' So TextMid with TextBase gives POS_HORZ_LEFT Or POS_VERT_ABOVE, and Pos2Mode turns that back
    ''' into TextLeft and TextTop rather than the original modes.
    ''' </summary>
    Private Function Mode2Pos(ByVal hmode As Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode, _
                              ByVal vmode As Autodesk.AutoCAD.DatabaseServices.TextVerticalMode) As Byte

        Try

            Mode2Pos = 0
            Select Case hmode
                Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                    Mode2Pos = TextPositionProperty.POS_HORZ_CENTER
                Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                    Mode2Pos = TextPositionProperty.POS_HORZ_RIGHT
                Case Else
                    Mode2Pos = TextPositionProperty.POS_HORZ_LEFT
            End Select

            Select Case vmode
                Case Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
                    Mode2Pos = Mode2Pos Or TextPositionProperty.POS_VERT_MIDDLE
                Case Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
                    Mode2Pos = Mode2Pos Or TextPositionProperty.POS_VERT_BELOW
                Case Else
                    Mode2Pos = Mode2Pos Or TextPositionProperty.POS_VERT_ABOVE
            End Select

        Catch e As System.Exception
            CommonModule.ErrMsgBox("Mode2Pos", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try

    End Function


    Private Sub Pos2Mode(ByVal posFlg As Byte, ByRef hmode As Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode, _
                         ByRef vmode As Autodesk.AutoCAD.DatabaseServices.TextVerticalMode)
        Try
            ' The upper nibble holds the horizontal flag and the lower nibble the vertical flag,
            ' so each is masked out separately. Unmatched values fall back to left and top.
            Dim hflg As Integer = posFlg And &HF0

            Select Case hflg
                Case TextPositionProperty.POS_HORZ_CENTER
                    hmode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                Case TextPositionProperty.POS_HORZ_RIGHT
                    hmode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                Case Else
                    hmode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
            End Select

            Select Case posFlg And &HF
                Case TextPositionProperty.POS_VERT_MIDDLE
                    vmode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
                Case TextPositionProperty.POS_VERT_BELOW
                    vmode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
                Case Else
                    vmode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextTop
            End Select

        Catch e As System.Exception
            CommonModule.ErrMsgBox("Pos2Mode", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Runs the same path, .shp and .shx existence checks as Update_AllPages, without reading
    ''' headers and without any messages for a missing file. It returns True only when both files
    ''' exist.
    ''' </summary>
    Private Function IsValidShp(ByVal shp_filename As String) As Boolean

        IsValidShp = False

        Try
            If True = String.IsNullOrEmpty(shp_filename) Then Exit Try 'ファイルパスなし，ファイル無し，shx無し不可

            If System.IO.File.Exists(shp_filename) = False Then Exit Try


            Dim shxFile As String = System.IO.Path.ChangeExtension(shp_filename, "shx")

            If System.IO.File.Exists(shxFile) = False Then Exit Try 'ファイルがない場合 returnでExit

            IsValidShp = True

        Catch e As System.Exception
            CommonModule.ErrMsgBox("IsValidShp", e.Message, My.Resources.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        Finally

        End Try

    End Function

End Class


End Namespace
