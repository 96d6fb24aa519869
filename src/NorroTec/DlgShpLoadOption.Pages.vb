' Works the tab pages of the shapefile load-option form. The constructor creates an empty option
' value and default state, and the Init_ methods blank the General, Attribute and Label pages. The
' Update_ methods then fill those pages from a chosen file's header data and its DBF field list.
' Checkmarks come back from the attribute and label name collections held in the option value.
' Each page method catches its own errors and shows them with ErrMsgBox instead of passing them to
' the caller.
Imports System.IO
Imports norroTec.SYVAVIA.WelviDorlib

Namespace NorroTec
Partial Public Class DlgShpLoadOption
    Inherits System.Windows.Forms.Form

#Region "コントロール"

#End Region

#Region "メンバーフィールド"

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 設定値コレクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property optionValue() As ShapeLoadOption
        Get
            Return m_oOptionValue
        End Get
        Set(value As ShapeLoadOption)
            m_oOptionValue = value
        End Set
    End Property

    ''' <summary>
    ''' Dbf存在フラグ(get only)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property existDbf() As Boolean
        Get
            ' There is no setter, so only code inside this class can change this flag; the
            ' constructor starts it as False.
            Return m_bExistDbf
        End Get
    End Property

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        m_bInitDialog = True
        InitializeComponent()

        ' 初期設定
        m_oOptionValue = New ShapeLoadOption
        ' These defaults describe the state before any shapefile has been chosen; the field list
        ' starts empty rather than Nothing, so loops over it do nothing.
        m_bExistDbf = False
        m_bSelectFileDialog = False
        m_arDBFFieldData = New ArrayList
        ' SHPT_NULL marks that no shape type has been read yet.
        m_nShapeType = Shapelib.ShapeType.SHPT_NULL

    End Sub

#End Region

#Region "privateメソッド"

    ''' <summary>
    ''' 全てのタブページの表示を初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init_AllPages()
        ' Each page method has its own Try block, so a failure while resetting one page is
        ' reported and the next pages are still reset.
        Init_GeneralPage()
        Init_AttribPage()
        Init_LabelPage()
    End Sub

    ''' <summary>
    ''' [一般]タブページの表示を初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init_GeneralPage()

        Try
            ' Clearing the items also removes the recent-path history kept by Update_GeneralPage.
            m_CmbPath.Items.Clear()
            m_LabelShpFilename.Text = String.Empty
            m_LabelShapeType.Text = String.Empty
            m_LabelRecord.Text = String.Empty
            m_LabelField.Text = String.Empty
            m_LabelRangeMin.Text = String.Empty
            m_LabelRangeMax.Text = String.Empty
            ' The layer, color, M-value and hatch controls are left disabled here; nothing in
            ' these page methods enables them again.
            m_BtnLayer.Enabled = False
            m_BtnColor.Enabled = False
            m_GBoxMValue.Enabled = False
            m_LabelHatch.Enabled = False
            m_CmbHatch.Items.Clear()
            m_CmbHatch.Enabled = False
            m_GBoxHatchScale.Enabled = False
            m_EditHatchScale.Text = String.Empty

        Catch ex As Exception
            ErrMsgBox("Init_GeneralPage", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' [属性]タブページの表示を初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init_AttribPage()

        Try
            ' The Attribute tab starts disabled, with the first radio button as the default
            ' choice.
            m_TabPageAttrib.Enabled = False
            m_CListAttrib.Items.Clear()
            m_RadioAttrib1.Checked = True
            m_RadioAttrib2.Checked = False
            m_RadioAttrib3.Checked = False
            m_CmbAttdefStyle.Items.Clear()
            m_EditAttdefHeight.Text = String.Empty
            m_PBoxAttdefColor.BackColor = Color.Transparent
            m_CBoxAttdefColor.Checked = False
            m_CmbAttdefPos.Items.Clear()

        Catch ex As Exception
            ErrMsgBox("Init_AttribPage", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' [ラベル]タブページの表示を初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init_LabelPage()

        Try
            m_TabPageCreateText.Enabled = False
            m_CListCreateText.Items.Clear()
            m_CmbTextStyle.Items.Clear()
            m_EditTextHeight.Text = String.Empty
            ' The label page resets its color swatch, checkbox and first-radio default the same
            ' way as the Attribute page.
            m_PBoxTextColor.BackColor = Color.Transparent
            m_CBoxTextColor.Checked = False
            m_CmbTextPos.Items.Clear()
            m_RadioTextLayer1.Checked = True
            m_RadioTextLayer2.Checked = False
            m_RadioTextLayer3.Checked = False
            m_EditTextLayerName.Text = String.Empty

        Catch ex As Exception
            ErrMsgBox("Init_LabelPage", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' [一般]タブページを更新します
    ''' </summary>
    ''' <param name="szShpPath"></param>
    ''' <param name="nShapeType"></param>
    ''' <param name="szShapeTypeString"></param>
    ''' <param name="nEntities"></param>
    ''' <param name="szField"></param>
    ''' <param name="adMinBound"></param>
    ''' <param name="adMaxBound"></param>
    ''' <remarks></remarks>
    Private Sub Update_GeneralPage(ByVal szShpPath As String, ByVal nShapeType As Shapelib.ShapeType, _
                                   ByVal szShapeTypeString As String, ByVal nEntities As Integer, _
                                   ByVal szField As String, ByVal adMinBound() As Double, _
                                   ByVal adMaxBound() As Double)

        Try
            ' Pathコンボボックスに選択されたファイル名をコレクションに追加する
            Dim nFind As Integer = m_CmbPath.FindStringExact(szShpPath)
            ' FindStringExact returns a negative index when the path is absent; a new path is put
            ' at the top, while a path already in the list keeps its position and is only
            ' selected.
            If nFind < 0 Then
                m_CmbPath.Items.Insert(0, szShpPath)
                nFind = 0
            End If

            ' 選択されたファイルのコレクションインデックスを選択状態に設定する
            m_CmbPath.SelectedIndex = nFind

            ' 直過去7世代までPathコンボボックスに選択されたファイル名を残し、8世代目よりも古いファイル名を削除する
            For i As Integer = m_CmbPath.Items.Count - 1 To 7 Step -1
                m_CmbPath.Items.RemoveAt(i)
            Next

            ' SHPファイル情報を更新する
            m_LabelShpFilename.Text = Path.GetFileName(szShpPath)
            m_LabelShapeType.Text = szShapeTypeString.ToString
            ' The record count and field text are shown as given; this method does not check them.
            m_LabelRecord.Text = nEntities.ToString
            m_LabelField.Text = szField

            ' Shapeタイプが3D系の場合
            If nShapeType = Shapelib.ShapeType.SHPT_POINTZ Or _
                nShapeType = Shapelib.ShapeType.SHPT_POLYLINEZ Or _
                nShapeType = Shapelib.ShapeType.SHPT_POLYGONZ Or _
                nShapeType = Shapelib.ShapeType.SHPT_MULTIPOINTZ Then

                ' The custom "#.####" format rounds to four decimals and drops trailing zeros, so
                ' 12.34567 shows as 12.3457 and 0.5 as .5; a zero shows as an empty field, for
                ' example "(,3)".
                m_LabelRangeMin.Text = String.Format("({0:#.####},{1:#.####},{2:#.####})", adMinBound(0), adMinBound(1), adMinBound(2))
                m_LabelRangeMax.Text = String.Format("({0:#.####},{1:#.####},{2:#.####})", adMaxBound(0), adMaxBound(1), adMaxBound(2))

            Else
                ' All other types, including the M types, show only X and Y, so two elements per
                ' array are enough.
                m_LabelRangeMin.Text = String.Format("({0:#.####},{1:#.####})", adMinBound(0), adMinBound(1))
                m_LabelRangeMax.Text = String.Format("({0:#.####},{1:#.####})", adMaxBound(0), adMaxBound(1))

            End If

        Catch ex As Exception
            ErrMsgBox("Update_GeneralPage", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' [属性]タブページを更新します
    ''' </summary>
    ''' <param name="arDBFFieldData"></param>
    ''' <param name="nShapeType"></param>
    ''' <remarks></remarks>
    Private Sub Update_AttribPage(ByVal arDBFFieldData As ArrayList, ByVal nShapeType As Shapelib.ShapeType)

        Dim bCheck As Boolean

        Try
            ' The list is rebuilt from scratch on each call, so earlier checkmarks do not carry
            ' over; the checked state comes only from the option value and the M-value checkbox.
            m_CListAttrib.Items.Clear()

            ' ShapeタイプがM値を持つ場合
            If nShapeType = Shapelib.ShapeType.SHPT_MULTIPOINTM Or _
                nShapeType = Shapelib.ShapeType.SHPT_POINTM Or _
                nShapeType = Shapelib.ShapeType.SHPT_POLYGONM Or _
                nShapeType = Shapelib.ShapeType.SHPT_POLYLINEM Then

                ' M値汎用属性を[属性]リストに追加する
                m_CListAttrib.Items.Add("M値", m_CBoxMValue.Checked)
            End If

            ' DBFフィールドごとに属性名を[属性]リストに追加する
            For Each ofielddata As Shapelib.DBFFieldData In arDBFFieldData
                ' 追加する属性名を取得する
                Dim szAddAttbName As String = ofielddata.field.name
                ' 有効属性コレクションに属性名が存在するかどうか
                If m_oOptionValue.attribNames.Contains(szAddAttbName) Then
                    ' 存在する場合は、チェックする
                    bCheck = True
                Else
                    ' 存在しない場合は、チェックしない
                    bCheck = False
                End If
                ' [属性]リストに属性を追加する
                m_CListAttrib.Items.Add(szAddAttbName, bCheck)
            Next

        Catch ex As Exception
            ErrMsgBox("Update_AttribPage", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' [ラベル]タブページを更新します
    ''' </summary>
    ''' <param name="arDBFFieldData"></param>
    ''' <remarks></remarks>
    Private Sub Update_LabelPage(ByVal arDBFFieldData As ArrayList)

        Dim bCheck As Boolean

        Try
            ' This list has no M-value entry, so its indices match the order of arDBFFieldData.
            m_CListCreateText.Items.Clear()

            ' DBFフィールドごとに属性名を[ラベル]リストに追加する
            For Each ofielddata As Shapelib.DBFFieldData In arDBFFieldData
                ' 追加する属性名を取得する
                Dim szAddAttbName As String = ofielddata.field.name
                ' ラベル属性コレクションに属性名が存在するかどうか
                If m_oOptionValue.textAttribName.Contains(szAddAttbName) Then
                    ' 存在する場合は、チェックする
                    bCheck = True
                Else
                    ' 存在しない場合は、チェックしない
                    bCheck = False
                End If
                ' [ラベル]リストに属性を追加する
                m_CListCreateText.Items.Add(szAddAttbName, bCheck)
            Next

        Catch ex As Exception
            ' As in the other page methods, the error is shown with the method name and execution
            ' stops for this page only.
            ErrMsgBox("Update_LabelPage", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try

    End Sub


#End Region


End Class
End Namespace
