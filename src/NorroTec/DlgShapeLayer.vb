' Runs a dialog that decides how imported shape records are assigned to drawing layers: all to one
' layer, or mapped by one attribute field, either one layer per distinct value or one layer per
' numeric range. The caller sets the properties before showing it. Load restores size and layer
' count from the registry, fills the field combo and builds the mapping list through
' UpdateListView. Later changes to the field, method or layer count clear m_arExpression and call
' UpdateListView again, while m_bInitDialog silences those handlers during Load and during
' programmatic spin changes. OK copies the radio and combo state back into the fields, saves to
' the registry and closes, so the caller reads results from the same properties.
Imports norroTec.SYVAVIA.Acadlib
Imports norroTec.SYVAVIA.WelviDorlib
Imports norroTec.SYVAVIA.NorroTec

Namespace NorroTec
    ''' <summary>
    ''' Every handler that adds, removes or moves rows changes m_ListVwMethod.Items and
    ''' m_arExpression at the same index, so a list view row index is always also an index into
    ''' m_arExpression.
    ''' </summary>
    Public Class DlgShapeLayer
        ''' <summary>
        ''' While True, the CheckedChanged, SelectedIndexChanged and ValueChanged handlers return at
        ''' once; Load sets it for its whole run, and the add and remove handlers set it around
        ''' their spin value changes.
        ''' </summary>
        Private m_bInitDialog As Boolean = True
        ''' <summary>
        ''' When False, Load forces single-layer mode and disables every mapping option, whatever
        ''' m_nLayerMode says.
        ''' </summary>
        Private m_bExistDbf As Boolean

        ''' <summary>
        ''' Its layername fills the single-layer edit box on Load; BtnSingleLayer_Click and
        ''' OK_Button_Click may replace or reload it.
        ''' </summary>
        Private m_oSingleLayer As LayerMinimumProperty
        ''' <summary>
        ''' Holds Shapelib.DBFFieldData entries; handlers find a field by scanning for its name, and
        ''' that position is the index passed to UpdateListView.
        ''' </summary>
        Private m_arFieldData As ArrayList
        ''' <summary>
        ''' 0 selects the single-layer radio button on Load; OK writes 0 for single layer and 1 for
        ''' mapping.
        ''' </summary>
        Private m_nLayerMode As Integer
        ''' <summary>
        ''' 0 selects the unique-value radio button (m_RadioMethod1) on Load; any other value
        ''' selects the range button.
        ''' </summary>
        Private m_nMethod As Integer

        ''' <summary>
        ''' Holds ShapeLayerExpression entries; when it is not empty, UpdateListView shows it as is
        ''' instead of generating new entries, which is how a list supplied through expressions
        ''' survives Load.
        ''' </summary>
        Private m_arExpression As ArrayList
        Private m_szCurrentField As String
        ''' <summary>
        ''' Distinct values of the current field as strings, from filterValue_unique; UpdateListView
        ''' generates entries from it.
        ''' </summary>
        Private m_listValue As ArrayList
        ''' <summary>
        ''' Composite format string built by UpdateListView from the field's width and decimals,
        ''' used to write range bounds.
        ''' </summary>
        Private m_szFormatString As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            m_bExistDbf = False
            ' Starts with a layer property object so that layername can be read by Load and OK
            ' even if the caller never sets layerproperty.
            m_oSingleLayer = New LayerMinimumProperty("")
            m_arFieldData = New ArrayList
            m_nLayerMode = 0
            m_nMethod = 0
            m_listValue = New ArrayList
            m_arExpression = New ArrayList
            m_szCurrentField = String.Empty
        End Sub

        ''' <summary>
        ''' 外部データがセットされているかどうかのプロパティ
        ''' </summary>
        '''<remarks></remarks>
        Public WriteOnly Property existDbf() As Boolean
            Set(ByVal bExistDbf As Boolean)
                ' Only Load reads this flag, so it must be set before the dialog is shown.
                m_bExistDbf = bExistDbf
            End Set
        End Property

        ''' <summary>
        ''' 単一画層のレイヤープロパティプロパティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property layerproperty() As LayerMinimumProperty
            Get
                Return m_oSingleLayer
            End Get
            Set(ByVal value As LayerMinimumProperty)
                ' The object is kept by reference; OK calls LoadPropertyFromLayername on it when
                ' the edit box text differs from its name.
                m_oSingleLayer = value
            End Set
        End Property

        ''' <summary>
        ''' 外部データからのフィールドデータ配列プロパティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property fieldData() As ArrayList
            Get
                Return m_arFieldData
            End Get
            Set(ByVal value As ArrayList)
                ' Kept by reference, so Load and the combo handler call sort on the caller's own
                ' entries.
                m_arFieldData = value
            End Set
        End Property

        ''' <summary>
        ''' レイヤーマッピングの方法プロパティ
        ''' </summary>
        ''' <remarks>固有値, 条件式</remarks>
        Public Property layerMethod() As Integer
            Get
                Return m_nMethod
            End Get
            Set(ByVal value As Integer)
                ' Read back after OK: 0 for unique values, 1 for ranges.
                m_nMethod = value
            End Set
        End Property

        ''' <summary>
        ''' データの分類方法プロパティ
        ''' </summary>
        ''' <remarks>単一画層, レイヤーマッピング</remarks>
        Public Property layerMode() As Integer
            Get
                Return m_nLayerMode
            End Get
            Set(ByVal value As Integer)
                ' Read back after OK: 0 for single layer, 1 for mapping.
                m_nLayerMode = value
            End Set
        End Property

        ''' <summary>
        ''' レイヤーマップ配列プロパティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property expressions() As ArrayList
            Get
                Return m_arExpression
            End Get
            Set(ByVal value As ArrayList)
                ' The caller's list is kept, not copied, so the handlers' Clear, Insert and
                ' RemoveAt calls change that same list, whether the dialog ends with OK or Cancel.
                m_arExpression = value
            End Set
        End Property

        ''' <summary>
        ''' カレントフィールド名プロパティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property currentField() As String
            Get
                Return m_szCurrentField
            End Get
            Set(ByVal value As String)
                ' Load selects this field if the combo lists it, otherwise picks the first combo
                ' item and overwrites this value.
                m_szCurrentField = value
            End Set
        End Property

        '------------------------------------------------------------------------------
        ' 関数名    : UpdateListView
        ' 機能      : リストビューの情報を編集して更新する
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub UpdateListView(ByVal nCurrentIndex As Integer)
            Try
                ' An index outside m_arFieldData leaves the list view and m_arExpression
                ' untouched.
                If nCurrentIndex < 0 Or m_arFieldData.Count - 1 < nCurrentIndex Then
                    Return
                End If

                ' An entry of another type makes DirectCast throw, which the Catch below reports.
                Dim fieldData As Shapelib.DBFFieldData = DirectCast(m_arFieldData.Item(nCurrentIndex), Shapelib.DBFFieldData)

                m_szCurrentField = fieldData.field.name

                ' Width and decimal count of the field size the format pattern built below.
                Dim nFieldLength As Integer = fieldData.field.width
                Dim nFieldDecimal As Integer = fieldData.field.dec

                ' The digit count is chosen so the pattern is as wide as the field. Width 10 with
                ' 2 decimals gives 6 here, so the loop below runs 0 To 6 for seven "#", then "."
                ' and two "0": "{0:#######.00}" holds ten characters. Width 5 with no decimals
                ' gives "{0:#####0}", whose last "0" keeps a zero bound from formatting as empty.
                nFieldLength = nFieldLength - nFieldDecimal - 1
                If 0 < nFieldDecimal Then nFieldLength = nFieldLength - 1

                ' Because this is a .NET composite format, String.Format in the range loop rounds
                ' each bound to the field's decimals; with "{0:#####0}" the value 12.4 is written
                ' as "12".
                m_szFormatString = "{0:"
                For nIndex As Integer = 0 To nFieldLength
                    m_szFormatString = m_szFormatString + "#"
                Next

                ' Each decimal place adds a "0", so trailing zeros always show: with two decimals
                ' 12.5 is written "12.50".
                If 0 < nFieldDecimal Then
                    nFieldDecimal = nFieldDecimal - 1
                    m_szFormatString = m_szFormatString + "."
                    For nIndex As Integer = 0 To nFieldDecimal
                        m_szFormatString = m_szFormatString + "0"
                    Next nIndex
                Else
                    m_szFormatString = m_szFormatString + "0"
                End If

                m_szFormatString = m_szFormatString + "}"

                ' Only FTInteger and FTDouble fields can be split into ranges; any other type
                ' forces unique-value mode and disables the range controls.
                If fieldData.field.type <> Shapelib.FieldType.FTInteger And _
                   fieldData.field.type <> Shapelib.FieldType.FTDouble Then

                    ' If this changes the button after Load, RadioMethod1_CheckedChanged runs,
                    ' clears m_arExpression and calls this method again; this call then finds the
                    ' list filled and only redisplays it.
                    m_RadioMethod1.Checked = True

                    m_RadioMethod2.Enabled = False

                    m_LabelLayerNum.Enabled = False
                    m_SpinLayerNum.Enabled = False
                Else
                    m_RadioMethod2.Enabled = True
                    ' For a numeric field the layer count controls follow whichever method button
                    ' is checked.
                    m_LabelLayerNum.Enabled = m_RadioMethod2.Checked
                    m_SpinLayerNum.Enabled = m_RadioMethod2.Checked
                End If

                ' The list view is rebuilt from m_arExpression on every call.
                m_ListVwMethod.Items.Clear()

                ' Entries are generated only for an empty list, so callers that want a fresh set
                ' clear m_arExpression first.
                If m_arExpression.Count <= 0 Then
                    If m_RadioMethod1.Checked Then
                        ' Unique mode: one entry per distinct value, with the value used as the
                        ' expression text and as both bounds.
                        For Each estring As String In m_listValue
                            Dim exp As New ShapeLayerExpression(fieldData, estring, estring, estring, 2, 0)
                            m_arExpression.Add(exp)
                        Next
                    Else
                        ' Range mode takes the first and last entries of m_listValue as lower and
                        ' upper bounds, so it relies on that list being in order.
                        Dim nCount As Integer = m_listValue.Count - 1
                        Dim selem As String = CStr(m_listValue.Item(0))
                        Dim eelem As String = CStr(m_listValue.Item(nCount))

                        Dim edata As String = eelem

                        Dim min As Double = CDbl(selem)
                        Dim max As Double = CDbl(eelem)
                        ' Example: values from 0 to 100 with a layer count of 4 give a step of 25;
                        ' the loop adds 0≦F＜25, 25≦F＜50 and 50≦F＜75, and the block after it adds
                        ' 75≦F＜100, four entries in all.
                        Dim stepValue As Double = (max - min) / m_SpinLayerNum.Value

                        ' max now serves as the running upper bound, starting from the lowest
                        ' value.
                        max = min

                        ' The loop makes one entry fewer than the layer count, and the final entry
                        ' after it brings the total to the count.
                        For nIndex As Integer = 0 To m_SpinLayerNum.Value - 2
                            max += stepValue
                            ' The formatted text, not the raw double, becomes the next lower
                            ' bound, so adjacent ranges share exactly the same bound text.
                            eelem = String.Format(m_szFormatString, max)
                            ' Bounds that format to the same text are skipped; for an integer
                            ' field from 0 to 1 with a count of 5, the bounds 0.2 and 0.4 both
                            ' format as "0" and add no entry.
                            If String.Compare(selem, eelem) <> 0 Then
                                Dim expression As String = selem + "≦" + fieldData.field.name + _
                                                                   "＜" + eelem
                                Dim exp As New ShapeLayerExpression(fieldData, expression, selem, eelem, 1, 0)
                                m_arExpression.Add(exp)
                            End If
                            ' The next range starts where this one ended, even when this range was
                            ' skipped.
                            selem = eelem
                        Next

                        ' The last range ends at the highest value's text as listed, not
                        ' reformatted, and is built with a final argument of 1 where the inner
                        ' ranges use 0.
                        If String.Compare(selem, edata) <> 0 Then
                            Dim expression As String = selem + "≦" + fieldData.field.name + _
                                                               "＜" + edata
                            Dim exp As New ShapeLayerExpression(fieldData, expression, selem, edata, 1, 1)
                            m_arExpression.Add(exp)
                        End If
                    End If
                End If

                For Each exp As ShapeLayerExpression In m_arExpression
                    ' Entries without a field get the current field attached.
                    If exp.fieldData Is Nothing Then exp.fieldData = fieldData

                    Dim szLayerName As String = exp.layerproperty.layername

                    ' A row with no layer name shows its expression text in the first column; the
                    ' second column always shows the expression text.
                    If String.IsNullOrEmpty(szLayerName) Then szLayerName = exp.GetExpString()

                    Dim lvitem As New System.Windows.Forms.ListViewItem(szLayerName)
                    lvitem.SubItems.Add(exp.GetExpString)
                    m_ListVwMethod.Items.Add(lvitem)
                Next

                ' Selecting the first row gives the edit, add and remove buttons a target and lets
                ' EnableButtons see a selection.
                If 0 < m_ListVwMethod.Items.Count Then
                    m_ListVwMethod.Items.Item(0).Selected = True
                    m_ListVwMethod.Items.Item(0).Focused = True
                End If

                EnableButtons()
            Catch ex As Exception
                ' An error leaves whatever part of the list was already built and shows a message.
                ErrMsgBox("DlgShapeLayer.UpdateListView", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : RegLoad
        ' 機能      : レジストリから情報をロード
        ' 返り値    :
        ' 機能説明  : レジストリから更新
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub RegLoad()

            Try
                Dim formPos As New FormPosition
                Dim elem As String = String.Empty
                Dim szSubKey As String = "DlgShapeLayer"      ' 文字列は変えないこと

                ' レジストリのチェック
                Dim keyTest As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                ' With no key under IDS_REG_KEY2, the form keeps its designer size and the spin
                ' keeps its current value; the Finally block still runs.
                If keyTest Is Nothing Then
                    Return
                End If
                ' The key is opened only to test that it exists.
                keyTest.Close()

                ' フォーム位置、サイズをレジストリから読む
                formPos.RegLoad(szSubKey)
                ' Width and height are applied only when positive; left and top also accept 0, and
                ' negative positions are ignored.
                If 0 < formPos.width Then Me.Width = formPos.width                      ' フォーム幅
                If 0 < formPos.height Then Me.Height = formPos.height                   ' フォーム高さ
                If 0 <= formPos.left Then Me.Left = formPos.left                        ' フォームの左位置
                If 0 <= formPos.top Then Me.Top = formPos.top                           ' フォームの上位置

                ' The value name is the subkey name, a space and the resource entry name, read
                ' from IDS_REG_KEY rather than the key tested above.
                elem = szSubKey & " " & My.Resources.IDS_REG_ENTRY_SHAPE_METHOD_NUM         ' 項目名

                ' A missing value gives 5; a value outside the spin's range makes the assignment
                ' throw, which the Catch reports. m_bInitDialog is True during Load, so the
                ' ValueChanged handler does not rebuild the list.
                m_SpinLayerNum.Value = CDec(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, elem, 5))

            Catch ex As Exception
                ErrMsgBox("DlgShapeLayer.RegLoad", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Finally
                ' Runs on every path, including the early Return.
                My.Computer.Registry.CurrentUser.Close()
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : RegSave
        ' 機能      : レジストリに情報をセーブ
        ' 返り値    :
        ' 機能説明  : レジストリに更新
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub RegSave()

            Try
                Dim formPos As New FormPosition
                Dim szSubKey As String = "DlgShapeLayer"      ' 文字列は変えないこと
                Dim elem As String

                ' フォーム位置、サイズをレジストリに書く
                formPos.width = Me.Width                                                ' フォーム幅
                formPos.height = Me.Height                                              ' フォーム高さ
                formPos.left = Me.Left                                                  ' フォームの左位置
                formPos.top = Me.Top                                                    ' フォームの上位置
                ' Saved under the same subkey name RegLoad reads, so the next opening restores
                ' this size and position.
                formPos.RegSave(szSubKey)

                elem = szSubKey & " " & My.Resources.IDS_REG_ENTRY_SHAPE_METHOD_NUM         ' 項目名

                ' Written under the same value name RegLoad reads, so the next opening starts with
                ' this layer count.
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, elem, m_SpinLayerNum.Value)
            Catch ex As Exception
                ErrMsgBox("DlgShapeLayer.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : EditListviewItem
        ' 機能      : 指定されたリストビュー項目を編集する
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub EditListviewItem()
            ' Without a selection only a message is shown.
            If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                Return
            End If

            ' The first selected row's index also addresses m_arExpression, since both are kept
            ' aligned.
            Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)

            ' Unique-value mode lets only the layer properties change, so only the name column is
            ' updated; range mode uses the expression dialog, which can also change the expression
            ' text.
            If m_RadioMethod1.Checked Then
                Dim dlgLayer As New Acadlib.DlgLayer
                ' ArrayList.Item returns Object, so layerproperty is resolved at run time and each
                ' entry must expose it.
                dlgLayer.layerproperty = m_arExpression(nIndex).layerproperty
                If dlgLayer.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    m_arExpression(nIndex).layerproperty = dlgLayer.layerproperty
                    ' Unlike UpdateListView, this shows the layer name even when it is empty.
                    m_ListVwMethod.Items(nIndex).Text = dlgLayer.layerproperty.layername
                End If

            Else
                Dim dialog As New DlgShapeLayerExp

                ' The dialog gets the entry itself; on OK the object it returns replaces the entry
                ' at the same index.
                dialog.expData = DirectCast(m_arExpression(nIndex), ShapeLayerExpression)
                If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    m_arExpression(nIndex) = dialog.expData
                    m_ListVwMethod.Items(nIndex).Text = dialog.expData.layerproperty.layername
                    m_ListVwMethod.Items(nIndex).SubItems.Item(1).Text = dialog.expString
                End If
            End If
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : EnableButtons
        ' 機能      : コマンドボタンの使用可能/不能を設定する
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub EnableButtons()
            Try
                ' Every editing button needs a selected row and mapping mode; otherwise all are
                ' disabled in the Else branch.
                If 0 < m_ListVwMethod.SelectedIndices.Count And _
                   m_RadioLayer2.Checked Then
                    ' 編集
                    m_BtnEditMethod.Enabled = True
                    ' 追加
                    m_BtnAddMethod.Enabled = m_RadioMethod2.Checked
                    ' 削除
                    If 1 < m_ListVwMethod.Items.Count Then
                        m_BtnRemoveMethod.Enabled = True
                    Else
                        m_BtnRemoveMethod.Enabled = False
                    End If

                    ' 上へ/下へ
                    Dim nSelectedIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
                    If 0 < nSelectedIndex Then
                        m_BtnUp.Enabled = True
                    Else
                        m_BtnUp.Enabled = False
                    End If

                    If nSelectedIndex < m_ListVwMethod.Items.Count - 1 Then
                        m_BtnDown.Enabled = True
                    Else
                        m_BtnDown.Enabled = False
                    End If
                Else
                    m_BtnEditMethod.Enabled = False
                    m_BtnAddMethod.Enabled = False

                    m_BtnRemoveMethod.Enabled = False
                    m_BtnUp.Enabled = False
                    m_BtnDown.Enabled = False
                End If
            Catch ex As Exception
                ErrMsgBox("EnableButtons", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : DlgShapeLayer_Load
        ' 機能      : ダイアログがロードされる時に行う処理
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub DlgShapeLayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try
                ' Setting the radio buttons, combo text and spin value below would otherwise fire
                ' handlers that rebuild the list; the Finally block clears the flag.
                m_bInitDialog = True
                Dim imageList As New ImageList
                ' The list view's row height follows its small image height, so a 1x18 image list
                ' makes rows 18 pixels tall.
                imageList.ImageSize = New Size(1, 18)

                m_ListVwMethod.SmallImageList = imageList

                ' Runs before the list is built so that range generation uses the saved layer
                ' count.
                RegLoad()

                If m_nMethod = 0 Then
                    m_RadioMethod1.Checked = True
                    m_RadioMethod2.Checked = False
                Else
                    m_RadioMethod1.Checked = False
                    m_RadioMethod2.Checked = True
                End If

                If m_nLayerMode = 0 Then
                    m_RadioLayer1.Checked = True
                    m_RadioLayer2.Checked = False
                Else
                    m_RadioLayer1.Checked = False
                    m_RadioLayer2.Checked = True
                End If

                If m_bExistDbf Then
                    For Each fieldItem As Shapelib.DBFFieldData In m_arFieldData
                        ' Only fields with at least one value are listed, so combo positions
                        ' differ from m_arFieldData positions and every handler finds the field by
                        ' name.
                        If 0 < fieldItem.value.Count Then
                            m_CmbAttrib.Items.Add(fieldItem.field.name)
                        End If
                    Next fieldItem

                    ' The previous field is kept if still listed; otherwise the first listed field
                    ' is chosen and stored.
                    If Not String.IsNullOrEmpty(m_szCurrentField) Then
                        If m_CmbAttrib.Items.Contains(m_szCurrentField) Then
                            m_CmbAttrib.Text = m_szCurrentField
                        Else
                            m_CmbAttrib.Text = CStr(m_CmbAttrib.Items.Item(0))
                            m_szCurrentField = m_CmbAttrib.Text
                        End If
                    Else
                        m_CmbAttrib.Text = CStr(m_CmbAttrib.Items.Item(0))
                        m_szCurrentField = m_CmbAttrib.Text
                    End If

                    Dim nIndex As Integer = -1
                    Dim fieldData As Shapelib.DBFFieldData = Nothing

                    ' The Else resets the loop variable, so after a pass with no match it is
                    ' Nothing and the block below is skipped; on a match nIndex is that field's
                    ' position in m_arFieldData.
                    For Each fieldData In m_arFieldData
                        nIndex = nIndex + 1
                        If fieldData.field.name = m_CmbAttrib.Text Then
                            Exit For
                        Else
                            fieldData = Nothing
                        End If
                    Next fieldData

                    If Not fieldData Is Nothing Then
                        m_LabelAttribType2.Text = Shapelib.DBFFieldTypeName(fieldData.field.type)
                        ' Values are sorted before the distinct list is taken, so range generation
                        ' can use its first and last entries as bounds.
                        fieldData.sort(True)
                        m_listValue = fieldData.filterValue_unique(False)
                        ' Any list supplied through expressions is displayed as is, since
                        ' UpdateListView generates entries only for an empty list.
                        UpdateListView(nIndex)
                    End If
                Else
                    ' Without external data only single-layer mode is possible, so every mapping
                    ' choice is turned off.
                    m_RadioLayer1.Checked = True
                    m_RadioLayer2.Checked = False
                    m_RadioLayer2.Enabled = False

                    m_RadioMethod1.Checked = False
                    m_RadioMethod1.Enabled = False
                    m_RadioMethod2.Checked = False
                    m_RadioMethod2.Enabled = False
                End If

                ' 一つの図面にすべて割り当てる
                m_LabelSingleLayer.Enabled = m_RadioLayer1.Checked
                ' Enable states are set here directly because the CheckedChanged handlers returned
                ' early while m_bInitDialog was True.
                m_EditSingleLayer.Text = m_oSingleLayer.layername
                m_EditSingleLayer.Enabled = m_RadioLayer1.Checked
                m_BtnSingleLayer.Enabled = m_RadioLayer1.Checked
                ' マッピング設定
                m_GBoxAttrib.Enabled = m_RadioLayer2.Checked
                m_GBoxMethod.Enabled = m_RadioLayer2.Checked
                m_RadioMethod1.Enabled = m_RadioLayer2.Checked
                m_RadioMethod2.Enabled = m_RadioLayer2.Checked
                ' The layer count is usable only in mapping mode with the range method.
                If m_RadioLayer2.Checked Then
                    m_LabelLayerNum.Enabled = m_RadioMethod2.Checked
                    m_SpinLayerNum.Enabled = m_RadioMethod2.Checked
                Else
                    m_LabelLayerNum.Enabled = False
                    m_SpinLayerNum.Enabled = False
                End If
                m_ListVwMethod.Enabled = m_RadioLayer2.Checked

                ' リストビュー列幅設定
                SetupColmunWidth()
            Catch ex As Exception
                ErrMsgBox("DlgShapeLayer_Load", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Finally
                ' Cleared even after an error so later user actions are handled.
                m_bInitDialog = False
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : OK_Button_Click
        ' 機能      : ［ＯＫ］ボタンが押された時に行う処理
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
            If m_RadioLayer1.Checked Then
                m_nLayerMode = 0
            Else
                m_nLayerMode = 1
            End If

            ' Names are compared ignoring case; when only case differs, the existing properties
            ' are kept, otherwise properties are loaded for the typed name.
            If m_oSingleLayer.layername.ToLower() <> m_EditSingleLayer.Text.ToLower() Then
                m_oSingleLayer.LoadPropertyFromLayername(m_EditSingleLayer.Text)
            End If

            If m_RadioMethod1.Checked Then
                m_nMethod = 0
            Else
                m_nMethod = 1
            End If
            ' Stored in either mode, so the field choice is remembered even when a single layer is
            ' chosen.
            m_szCurrentField = m_CmbAttrib.Text

            ' Saves size, position and layer count before closing; the mapping entries are already
            ' in m_arExpression.
            RegSave()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : Cancel_Button_Click
        ' 機能      : ［キャンセル］ボタンが押された時に行う処理
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
            ' The fields keep their values, but edits already made to m_arExpression remain in the
            ' caller's list.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : RadioLayer1_CheckedChanged
        ' 機能      : 単一の画層ラジオボタンの状態が変わる時に処理する
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub RadioLayer1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioLayer1.CheckedChanged
            Try
                If m_bInitDialog Then Return
                ' CheckedChanged fires on both check and uncheck; only the button becoming checked
                ' acts.
                If Not m_RadioLayer1.Checked Then Return

                ' 一つの図面にすべて割り当てる
                m_LabelSingleLayer.Enabled = True
                m_EditSingleLayer.Enabled = True
                m_BtnSingleLayer.Enabled = True
                ' マッピング設定
                m_GBoxAttrib.Enabled = False
                m_GBoxMethod.Enabled = False
                m_RadioMethod1.Enabled = False
                m_RadioMethod2.Enabled = False
                m_LabelLayerNum.Enabled = False
                m_SpinLayerNum.Enabled = False
                m_ListVwMethod.Enabled = False

                EnableButtons()
            Catch ex As Exception
                ErrMsgBox("RadioLayer1_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : RadioLayer2_CheckedChanged
        ' 機能      : レイヤーマッピングラジオボタンの状態が変わる時に処理する
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub RadioLayer2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioLayer2.CheckedChanged
            Try
                If m_bInitDialog Then Return
                ' As for the single-layer button, only becoming checked acts.
                If Not m_RadioLayer2.Checked Then Return

                ' 一つの図面にすべて割り当てる
                m_LabelSingleLayer.Enabled = False
                m_EditSingleLayer.Enabled = False
                m_BtnSingleLayer.Enabled = False
                ' マッピング設定
                m_GBoxAttrib.Enabled = True
                m_GBoxMethod.Enabled = True
                m_RadioMethod1.Enabled = True
                m_RadioMethod2.Enabled = True
                ' The layer count stays disabled unless the range method is chosen.
                m_LabelLayerNum.Enabled = m_RadioMethod2.Checked
                m_SpinLayerNum.Enabled = m_RadioMethod2.Checked
                m_ListVwMethod.Enabled = True

                EnableButtons()
            Catch ex As Exception
                ErrMsgBox("RadioLayer2_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : RadioMethod1_CheckedChanged
        ' 機能      : [固有値]ラジオボタンの状態が変わる時に処理する
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub RadioMethod1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioMethod1.CheckedChanged
            Try
                If m_bInitDialog Then Return
                If Not m_RadioMethod1.Checked Then Return

                ' With no field chosen there is nothing to rebuild.
                If String.IsNullOrEmpty(m_CmbAttrib.Text) Then
                    Return
                End If

                m_LabelLayerNum.Enabled = False
                m_SpinLayerNum.Enabled = False

                Dim nIndex As Integer = -1

                For Each fieldData As Shapelib.DBFFieldData In m_arFieldData
                    nIndex = nIndex + 1
                    If fieldData.field.name = m_CmbAttrib.Text Then
                        Exit For
                    End If
                Next fieldData

                ' Clearing first makes UpdateListView regenerate one entry per distinct value,
                ' discarding any edited entries.
                If 0 <= nIndex And nIndex < m_arFieldData.Count Then
                    m_arExpression.Clear()
                    UpdateListView(nIndex)
                End If
            Catch ex As Exception
                ErrMsgBox("RadioMethod1_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : RadioMethod2_CheckedChanged
        ' 機能      : [条件式]ラジオボタンの状態が変わる時に処理する
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub RadioMethod2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioMethod2.CheckedChanged
            Try
                If m_bInitDialog Then Return
                If Not m_RadioMethod2.Checked Then Return

                ' With no field chosen there is nothing to rebuild, and the layer count stays as
                ' it was.
                If String.IsNullOrEmpty(m_CmbAttrib.Text) Then
                    Return
                End If

                m_LabelLayerNum.Enabled = True
                m_SpinLayerNum.Enabled = True

                Dim nIndex As Integer = -1

                For Each fieldData As Shapelib.DBFFieldData In m_arFieldData
                    nIndex = nIndex + 1
                    If fieldData.field.name = m_CmbAttrib.Text Then
                        Exit For
                    End If
                Next fieldData

                If 0 <= nIndex And nIndex < m_arFieldData.Count Then
                    ' Clearing first makes UpdateListView regenerate ranges from the current layer
                    ' count.
                    m_arExpression.Clear()
                    UpdateListView(nIndex)
                End If
            Catch ex As Exception
                ErrMsgBox("RadioMethod2_CheckedChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : CmbAttrib_SelectedIndexChanged
        ' 機能      : コンボボックスアイテムが選択された
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub CmbAttrib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CmbAttrib.SelectedIndexChanged
            Try
                ' Load sets the combo text with the flag raised, so this handles only user
                ' choices.
                If m_bInitDialog Then Return

                Dim nIndex As Integer = -1
                Dim fieldData As Shapelib.DBFFieldData = Nothing

                For Each fieldData In m_arFieldData
                    nIndex = nIndex + 1
                    If fieldData.field.name = m_CmbAttrib.Text Then
                        Exit For
                    End If
                Next fieldData

                If 0 <= nIndex And nIndex < m_arFieldData.Count Then
                    ' The entry is re-read at the scanned index before it is used.
                    fieldData = DirectCast(m_arFieldData.Item(nIndex), Shapelib.DBFFieldData)

                    ' Shows the type name of the newly chosen field.
                    m_LabelAttribType2.Text = Shapelib.DBFFieldTypeName(fieldData.field.type)

                    ' 属性値配列にソートをかける
                    fieldData.sort(True)

                    ' 重複を取り除く
                    m_listValue.Clear()
                    m_listValue = fieldData.filterValue_unique(False)

                    ' Clearing makes the new field's values generate a fresh list.
                    m_arExpression.Clear()
                    UpdateListView(nIndex)
                End If
            Catch ex As Exception
                ErrMsgBox("CmbAttrib_SelectedIndexChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : BtnSingleLayer_Click
        ' 機能      : 画層名［設定］ボタンが押された時に行う処理
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub BtnSingleLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnSingleLayer.Click
            Try
                ' The typed name is copied into the property first so the layer dialog opens with
                ' it.
                m_oSingleLayer.layername = m_EditSingleLayer.Text
                Dim dlgLayer As New DlgLayer(m_oSingleLayer)
                If dlgLayer.ShowDialog() = DialogResult.OK Then
                    ' On OK the returned object replaces the held one, and its name goes back into
                    ' the edit box.
                    m_oSingleLayer = dlgLayer.layerproperty
                    m_EditSingleLayer.Text = m_oSingleLayer.layername
                End If
            Catch ex As Exception
                ErrMsgBox("BtnTextLayerName_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : SetupColmunWidth
        ' 機能      : リストビューの列幅設定
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub SetupColmunWidth()
            Try
                ' Four pixels are reserved and the rest split evenly: a list 304 wide with two
                ' columns gives each column 150.
                Dim nSize As Integer = m_ListVwMethod.Width - 4
                Dim nWidth As Integer = CInt(nSize / m_ListVwMethod.Columns.Count)
                For Each columnHeader As System.Windows.Forms.ColumnHeader In m_ListVwMethod.Columns
                    columnHeader.Width = nWidth
                Next columnHeader
            Catch ex As Exception
                ErrMsgBox("SetupColmunWidth", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : ListVwMethod_SizeChanged
        ' 機能      : ディスプレイリストビューがリサイズされた時に処理する
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub ListVwMethod_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListVwMethod.SizeChanged
            Try
                ' Columns are re-split whenever the list is resized.
                SetupColmunWidth()
            Catch ex As Exception
                ErrMsgBox("ListVwMethod_SizeChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub


        '------------------------------------------------------------------------------
        ' 関数名    : ListVwMethod_SelectedIndexChanged
        ' 機能      : ディスプレイリストの選択変わった
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub ListVwMethod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListVwMethod.SelectedIndexChanged
            Try
                ' A selection change can leave nothing selected for a moment, which returns here;
                ' only the up and down buttons are updated.
                If m_bInitDialog Or m_ListVwMethod.SelectedIndices.Count <= 0 Then Return

                Dim nSelectedIndex As Integer = _
                    m_ListVwMethod.SelectedIndices.Item(0)

                If 0 < nSelectedIndex Then
                    m_BtnUp.Enabled = True
                Else
                    m_BtnUp.Enabled = False
                End If
                If nSelectedIndex < m_ListVwMethod.Items.Count - 1 Then
                    m_BtnDown.Enabled = True
                Else
                    m_BtnDown.Enabled = False
                End If
            Catch ex As Exception
                ErrMsgBox("ListVwMethod_SelectedIndexChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : SpinLayerNum_ValueChanged
        ' 機能      : 
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub SpinLayerNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_SpinLayerNum.ValueChanged
            Try
                ' Load and the add and remove handlers change the value with the flag raised, so
                ' only user changes rebuild the list.
                If m_bInitDialog Then Return

                Dim nIndex As Integer = -1
                Dim fieldData As Shapelib.DBFFieldData = Nothing

                For Each fieldData In m_arFieldData
                    nIndex = nIndex + 1
                    If fieldData.field.name = m_CmbAttrib.Text Then
                        Exit For
                    End If
                Next fieldData

                If 0 <= nIndex And nIndex < m_arFieldData.Count Then
                    ' Clearing makes UpdateListView regenerate as many ranges as the new count.
                    m_arExpression.Clear()
                    UpdateListView(nIndex)
                End If
            Catch ex As Exception
                ErrMsgBox("SpinLayerNum_ValueChanged", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        ''' <summary>
        ''' The edit button is enabled only in mapping mode with a row selected.
        ''' </summary>
        Private Sub BtnEditMethod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_BtnEditMethod.Click
            Try
                EditListviewItem()
            Catch ex As Exception
                ErrMsgBox("BtnEditMethod_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : BtnAddMethod_Click
        ' 機能      : リストビュー項目を追加する
        ' 返り値    :
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub BtnAddMethod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_BtnAddMethod.Click
            Try
                Dim dialog As New DlgShapeLayerExp
                Dim nIndex As Integer
                If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                    MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                    Return
                End If

                nIndex = m_ListVwMethod.SelectedIndices.Item(0)
                ' The new entry is built from the selected one and offered in the expression
                ' dialog as a starting point.
                dialog.expData = New ShapeLayerExpression(DirectCast(m_arExpression.Item(nIndex), ShapeLayerExpression))
                If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The new entry goes in before the selected row, at the same index in both
                    ' collections.
                    m_arExpression.Insert(nIndex, dialog.expData)
                    Dim lvitem As New System.Windows.Forms.ListViewItem _
                        (dialog.expData.layerproperty.layername)
                    lvitem.SubItems.Add(dialog.expString)
                    m_ListVwMethod.Items.Insert(nIndex, lvitem)
                    EnableButtons()

                    ' The count is raised to match the new row with the flag set, so ValueChanged
                    ' does not regenerate and drop the added entry.
                    m_bInitDialog = True
                    m_SpinLayerNum.Value = m_SpinLayerNum.Value + 1
                    m_bInitDialog = False
                End If
            Catch ex As Exception
                ErrMsgBox("BtnAddMethod_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : BtnRemoveMethod_Click
        ' 機能      : リストビュー項目を削除する
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '------------------------------------------------------------------------------
        Private Sub BtnRemoveMethod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnRemoveMethod.Click
            Try
                If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                    MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                    Return
                End If

                ' Removal is allowed only with more than one row, so a row remains to select
                ' afterwards.
                If m_ListVwMethod.Items.Count < 1 Then Return

                Dim nIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)

                ' The row and its entry are removed at the same index to keep both aligned.
                m_ListVwMethod.Items.RemoveAt(nIndex)
                m_arExpression.RemoveAt(nIndex)
                ' When the last row was removed, the row before it is selected instead.
                If m_ListVwMethod.Items.Count = nIndex Then
                    nIndex = nIndex - 1
                End If
                m_ListVwMethod.Items.Item(nIndex).Selected = True
                m_ListVwMethod.Items.Item(nIndex).Focused = True

                EnableButtons()

                ' Only range mode ties the count to the rows; the flag stops ValueChanged from
                ' regenerating the list.
                If m_RadioMethod2.Checked Then
                    m_bInitDialog = True
                    m_SpinLayerNum.Value = m_SpinLayerNum.Value - 1
                    m_bInitDialog = False
                End If
            Catch ex As Exception
                ErrMsgBox("BtnRemoveMethod_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        '------------------------------------------------------------------------------
        ' 関数名    : BtnUpDown_Click
        ' 機能      : 選択されたプロパティを移動する
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      : 位置を交換する
        '------------------------------------------------------------------------------
        Private Sub BtnUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BtnUp.Click, m_BtnDown.Click
            Try
                If m_ListVwMethod.SelectedIndices.Count <= 0 Then
                    MsgBox(My.Resources.IDS_ERR_EXP_NOT_SELECT)
                    Return
                End If

                Dim nOrigIndex As Integer = m_ListVwMethod.SelectedIndices.Item(0)
                Dim nLastIndex As Integer = m_ListVwMethod.Items.Count - 1
                Dim nNewIndex As Integer

                ' Both buttons share this handler; sender decides the direction, and a move past
                ' either end returns without change.
                If sender Is m_BtnUp Then
                    If nOrigIndex <= 0 Then
                        Return
                    Else
                        nNewIndex = nOrigIndex - 1
                    End If
                ElseIf sender Is m_BtnDown Then
                    If nLastIndex <= nOrigIndex Then
                        Return
                    Else
                        nNewIndex = nOrigIndex + 1
                    End If
                Else
                    Return
                End If

                Dim lvItem As System.Windows.Forms.ListViewItem = _
                    m_ListVwMethod.Items.Item(nOrigIndex)

                Dim shapeExp As Object = m_arExpression.Item(nOrigIndex)

                ' After removal the last index is one lower; moving down from the old last-but-one
                ' row makes nNewIndex exceed it, so the row is appended.
                m_ListVwMethod.Items.RemoveAt(nOrigIndex)
                m_arExpression.RemoveAt(nOrigIndex)
                nLastIndex = nLastIndex - 1

                ' Example: with three rows, moving row 1 down gives nNewIndex 2 and nLastIndex 1,
                ' so the clone and its entry are appended at the end, index 2.
                If nNewIndex <= nLastIndex Then
                    m_ListVwMethod.Items.Insert(nNewIndex, lvItem.Clone())
                    m_arExpression.Insert(nNewIndex, shapeExp)
                Else
                    m_ListVwMethod.Items.Add(lvItem.Clone())
                    m_arExpression.Add(shapeExp)
                End If

                ' Selecting the moved row raises SelectedIndexChanged, which updates the up and
                ' down buttons.
                m_ListVwMethod.Items.Item(nNewIndex).Selected = True
                m_ListVwMethod.Items.Item(nNewIndex).Focused = True
            Catch ex As Exception
                ErrMsgBox("BtnUpDown_Click", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub

        ''' <summary>
        ''' The list is disabled outside mapping mode, so a double-click edits only there, as the
        ''' edit button does.
        ''' </summary>
        Private Sub ListVwMethod_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_ListVwMethod.MouseDoubleClick
            Try
                EditListviewItem()
            Catch ex As Exception
                ErrMsgBox("ListVwMethod_MouseDoubleClick", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        End Sub
    End Class
End Namespace
