' Dialog that edits a TextPositionProperty: its vertical and horizontal justification, its anchor
' point within a bounding block, and whether multi-line text stacks horizontally or vertically.
' Load copies the property into four radio-button groups while m_bInitDialog suppresses the
' CheckedChanged handlers. The handlers and Load all call SetSampleTextPosition, which moves the
' sample labels over the preview picture box so they show the chosen anchor and alignment. Only OK
' writes the selections back into the same property object, so Cancel leaves it as it was.
Namespace NorroTec
Public Class DlgTextPosition
    ''' <summary>
    ''' The object being edited. Load reads it and OK_Button_Click overwrites its justify, position
    ''' and stack in place.
    ''' </summary>
    Private m_oTextPosition As TextPositionProperty
    ' ダイアログ作成中？
    Private m_bInitDialog As Boolean
    ' サンプル表示用
    Private m_insPos As Point

    Public Sub New()
        InitializeComponent()

        m_oTextPosition = New TextPositionProperty()
        m_bInitDialog = False
        ' m_insPos is reused by every call of SetSampleTextPosition, so it starts at (0,0) until
        ' an anchor radio button is found checked.
        m_insPos = New Point()
    End Sub

    ' メンバーへのパブリックアクセス
    Public Property text_position() As TextPositionProperty
        Get
            ' Returns the same instance the dialog edits. A caller assigns it before showing the
            ' dialog, because Load reads it, and reads it back after DialogResult.OK.
            Return m_oTextPosition
        End Get
        Set(ByVal value As TextPositionProperty)
            m_oTextPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Places the sample labels in two stages: first the anchor point on the picture box's edges or
    ''' midlines, then a shift of the label so the chosen alignment meets that anchor. Label
    ''' locations use the picture box's Location, so both are in the same parent coordinate space.
    ''' </summary>
    Private Sub SetSampleTextPosition()
        Dim cxText As Integer
        Dim cyText As Integer
        Dim cyOffset As Integer
        Dim yin As Integer
        Dim xin As Integer
        Dim ymid As Integer
        Dim xmid As Integer
        Dim ybt As Integer
        Dim xrt As Integer

        ' 絶対的な表示位置を求める
        yin = m_PBoxTextPos.Location.Y
        ' Midpoints are rounded by CInt, which rounds halves to even. For example, a box at
        ' (20,30) sized 100x60 gives yin=30, ymid=60, ybt=90, xin=20, xmid=70, xrt=120.
        ymid = CInt(m_PBoxTextPos.Location.Y + m_PBoxTextPos.Size.Height / 2.0#)
        ybt = m_PBoxTextPos.Location.Y + m_PBoxTextPos.Size.Height
        xin = m_PBoxTextPos.Location.X
        xmid = CInt(m_PBoxTextPos.Location.X + m_PBoxTextPos.Size.Width / 2.0#)
        xrt = m_PBoxTextPos.Location.X + m_PBoxTextPos.Size.Width
        ' Picks one of the nine anchors. If none of these buttons is checked, m_insPos keeps its
        ' value from the previous call.
        If Me.m_RadioTopLeft.Checked = True Then
            m_insPos.X = xin
            m_insPos.Y = yin
        ElseIf Me.m_RadioTopCenter.Checked = True Then
            m_insPos.X = xmid
            m_insPos.Y = yin
        ElseIf Me.m_RadioTopRight.Checked = True Then
            m_insPos.X = xrt
            m_insPos.Y = yin
        ElseIf Me.m_RadioMiddleLeft.Checked = True Then
            m_insPos.X = xin
            m_insPos.Y = ymid
        ElseIf Me.m_RadioMiddleCenter.Checked = True Then
            m_insPos.X = xmid
            m_insPos.Y = ymid
        ElseIf Me.m_RadioMiddleRight.Checked = True Then
            m_insPos.X = xrt
            m_insPos.Y = ymid
        ElseIf Me.m_RadioBelowLeft.Checked = True Then
            m_insPos.X = xin
            m_insPos.Y = ybt
        ElseIf m_RadioBelowCenter.Checked = True Then
            m_insPos.X = xmid
            m_insPos.Y = ybt
        ElseIf Me.m_RadioBelowRight.Checked = True Then
            m_insPos.X = xrt
            m_insPos.Y = ybt
        End If

        'ラベル文字列のサイズの半分の値
        cxText = CInt(Me.m_LabelSample1.Size.Width / 2.0#)
        cyText = CInt(Me.m_LabelSample1.Size.Height / 2.0#)


        ' 文字列の表示位置
        If Me.m_RadioVBelow.Checked = True Then
            ' 下合わせの場合
            cyOffset = m_LabelSample1.Size.Height
            ' Below alignment moves the label up by its full height, so its bottom edge sits on
            ' the anchor. Middle moves it up by half, and above leaves its top edge on the anchor.
            m_insPos.Y = m_insPos.Y - Me.m_LabelSample1.Size.Height
            If Me.m_RadioHRight.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.BottomRight
                ' Horizontal shifts follow the same rule: right moves left by the full width,
                ' center by half, and left not at all. With the example box, MiddleCenter and an
                ' 80x20 label give (70-40, 60-10) = (30,50).
                m_insPos.X = m_insPos.X - Me.m_LabelSample1.Size.Width
            ElseIf Me.m_RadioHCenter.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.BottomCenter
                m_insPos.X = m_insPos.X - cxText
            ElseIf Me.m_RadioHLeft.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.BottomLeft
            End If
        ElseIf Me.m_RadioVMiddle.Checked = True Then
            ' 中央合わせの場合
            cyOffset = cyText
            m_insPos.Y = m_insPos.Y - cyText
            If Me.m_RadioHRight.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.MiddleRight
                m_insPos.X = m_insPos.X - Me.m_LabelSample1.Size.Width
            ElseIf Me.m_RadioHCenter.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.MiddleCenter
                m_insPos.X = m_insPos.X - cxText
            ElseIf Me.m_RadioHLeft.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.MiddleLeft
            End If
        ElseIf Me.m_RadioVAbove.Checked = True Then
            ' 上合わせの場合
            cyOffset = 0
            If Me.m_RadioHRight.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.TopRight
                m_insPos.X = m_insPos.X - Me.m_LabelSample1.Size.Width
            ElseIf Me.m_RadioHCenter.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.TopCenter
                m_insPos.X = m_insPos.X - cxText
            ElseIf Me.m_RadioHLeft.Checked = True Then
                m_LabelSample1.TextAlign = ContentAlignment.TopLeft
            End If
        End If
        ' 複数行の場合は1行目のオフセット
        If Me.m_RadioVertical.Checked = True Then
            ' In vertical stacking the second label sits directly below the first, so the pair is
            ' lifted by one more cyOffset. Below gives a total shift of -2H, with the pair's
            ' bottom on the anchor. Middle gives -H, so the pair spans anchor-H to anchor+H. Above
            ' gives 0, so the pair hangs from the anchor.
            m_insPos.Offset(0, -cyOffset)
        End If

        ' 文字サンプルのオフセット
        m_LabelSample1.Location = m_insPos
        Dim insSample2 As Point = m_insPos
        ' The second sample label always follows the first by exactly one label height. It is
        ' visible only in vertical stacking.
        insSample2.Offset(0, m_LabelSample1.Size.Height)
        m_LabelSample2.Location = insSample2
    End Sub

    Private Sub DlgTextPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked below raises CheckedChanged. This flag makes those handlers return
        ' early, so the sample is laid out once at the end instead.
        m_bInitDialog = True

        ' 垂直位置
        Select Case m_oTextPosition.vertical_justify()
            ' Any vertical value other than below or middle selects the above button.
            Case TextPositionProperty.POS_VERT_BELOW
                m_RadioVBelow.Checked = True
            Case TextPositionProperty.POS_VERT_MIDDLE
                m_RadioVMiddle.Checked = True
            Case 3
                m_RadioVAbove.Checked = True
            Case Else
                m_RadioVAbove.Checked = True
        End Select

        ' Any horizontal value other than right or center falls back to left.
        Dim hj As Byte = m_oTextPosition.horizontal_justify()
        If hj = TextPositionProperty.POS_HORZ_RIGHT Then
            m_RadioHRight.Checked = True
        ElseIf hj = TextPositionProperty.POS_HORZ_CENTER Then
            m_RadioHCenter.Checked = True
        Else
            m_RadioHLeft.Checked = True
        End If

        ' 配置位置
        Select Case m_oTextPosition.position
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_TC
                m_RadioTopCenter.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_TR
                m_RadioTopRight.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_ML
                m_RadioMiddleLeft.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_MC
                m_RadioMiddleCenter.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_MR
                m_RadioMiddleRight.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_BL
                m_RadioBelowLeft.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_BC
                m_RadioBelowCenter.Checked = True
            Case TextPositionProperty.TextPositionInBoundBlock.TPBB_BR
                m_RadioBelowRight.Checked = True
            ' TPBB_TL and any unmatched value select top-left.
            Case Else
                m_RadioTopLeft.Checked = True
        End Select

        ' 縦書き文字列の方向
        Select Case m_oTextPosition.stack
            ' Any stack value other than MTS_HORZ shows the vertical sample text and the second
            ' label.
            Case TextPositionProperty.MultiTextStack.MTS_HORZ
                m_RadioHorizontal.Checked = True
                m_LabelSample1.Text = My.Resources.IDS_SAMPLE_TEXT_HORZ
                m_LabelSample2.Visible = False
            Case Else
                m_RadioVertical.Checked = True
                m_LabelSample1.Text = My.Resources.IDS_SAMPLE_TEXT_VERT
                m_LabelSample2.Visible = True
        End Select


        ' サンプルテキスト
        SuspendLayout()
        ' Label moves are batched between SuspendLayout and ResumeLayout(False), and PerformLayout
        ' then applies the layout once.
        SetSampleTextPosition()
        ResumeLayout(False)
        PerformLayout()

        ' Cleared only after the sample is placed. From here on, user clicks redraw the sample
        ' through the handlers.
        m_bInitDialog = False
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim mlt1 As TextPositionProperty.MultiTextStack
        ' クラス値に変換する
        Dim justify As Byte
        ' The vertical and horizontal choices are combined into one byte with Or. If no vertical
        ' button is checked, justify starts from 0.
        If Me.m_RadioVBelow.Checked = True Then
            justify = TextPositionProperty.POS_VERT_BELOW
        ElseIf Me.m_RadioVMiddle.Checked = True Then
            justify = TextPositionProperty.POS_VERT_MIDDLE
        ElseIf Me.m_RadioVAbove.Checked = True Then
            justify = TextPositionProperty.POS_VERT_ABOVE
        End If
        If Me.m_RadioHRight.Checked = True Then
            justify = justify Or TextPositionProperty.POS_HORZ_RIGHT
        ElseIf Me.m_RadioHCenter.Checked = True Then
            justify = justify Or TextPositionProperty.POS_HORZ_CENTER
        ElseIf Me.m_RadioHLeft.Checked = True Then
            justify = justify Or TextPositionProperty.POS_HORZ_LEFT
        End If

        ' If no anchor button is checked, tp keeps the enum's default zero value.
        Dim tp As TextPositionProperty.TextPositionInBoundBlock
        If Me.m_RadioTopLeft.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_TL
        ElseIf Me.m_RadioTopCenter.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_TC
        ElseIf Me.m_RadioTopRight.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_TR
        ElseIf Me.m_RadioMiddleLeft.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_ML
        ElseIf Me.m_RadioMiddleCenter.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_MC
        ElseIf Me.m_RadioMiddleRight.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_MR
        ElseIf Me.m_RadioBelowLeft.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_BL
        ElseIf Me.m_RadioBelowCenter.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_BC
        ElseIf Me.m_RadioBelowRight.Checked = True Then
            tp = TextPositionProperty.TextPositionInBoundBlock.TPBB_BR
        End If

        If Me.m_RadioVertical.Checked = True Then
            mlt1 = TextPositionProperty.MultiTextStack.MTS_VERT
        Else
            mlt1 = TextPositionProperty.MultiTextStack.MTS_HORZ
        End If
        ' Only here is the edited object changed. All three members are written together after
        ' every choice has been read.
        m_oTextPosition.justify = justify
        m_oTextPosition.position = tp
        m_oTextPosition.stack = mlt1

        ' Setting DialogResult before Close lets ShowDialog return OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel returns without touching m_oTextPosition, so the caller's object keeps the values
        ' it had at Load.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared by all six justification buttons. Changing a selection raises CheckedChanged on both
    ''' the button turning off and the one turning on.
    ''' </summary>
    Private Sub Justify_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles m_RadioHRight.CheckedChanged, m_RadioHCenter.CheckedChanged, m_RadioHLeft.CheckedChanged, _
        m_RadioVBelow.CheckedChanged, m_RadioVMiddle.CheckedChanged, m_RadioVAbove.CheckedChanged
        ' データ変更やラジオボタンの値を設定しているときは何もしない
        If m_bInitDialog Or (TypeOf sender Is System.Windows.Forms.RadioButton) = False Then
            ' Skips the events raised while Load is setting buttons, and any sender that is not a
            ' RadioButton, which the cast below needs.
            Return
        End If

        ' オンになっていない（オフになった）場合はなにもしない
        Dim rb1 As RadioButton = CType(sender, RadioButton)
        ' Only the newly checked button proceeds, so one click recomputes the sample once rather
        ' than twice.
        If rb1.Checked = False Then
            Return
        End If
        ' サンプルテキスト
        SuspendLayout()
        SetSampleTextPosition()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    ''' <summary>
    ''' Same filtering as Justify_CheckedChanged, applied to the nine anchor buttons.
    ''' </summary>
    Private Sub PosInBBlock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles m_RadioTopLeft.CheckedChanged, m_RadioTopCenter.CheckedChanged, m_RadioTopRight.CheckedChanged, _
        m_RadioMiddleLeft.CheckedChanged, m_RadioMiddleCenter.CheckedChanged, m_RadioMiddleRight.CheckedChanged, _
        m_RadioBelowLeft.CheckedChanged, m_RadioBelowCenter.CheckedChanged, m_RadioBelowRight.CheckedChanged
        ' データ変更やラジオボタンの値を設定しているときは何もしない
        If m_bInitDialog Or (TypeOf sender Is System.Windows.Forms.RadioButton) = False Then
            Return
        End If

        ' オンになっていない（オフになった）場合はなにもしない
        Dim rb1 As RadioButton = CType(sender, RadioButton)
        If rb1.Checked = False Then
            Return
        End If

        ' サンプルテキスト
        SuspendLayout()
        SetSampleTextPosition()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    ''' <summary>
    ''' No Checked filter here. It runs for both stack buttons on each switch and reads
    ''' m_RadioHorizontal each time, so both runs give the same result.
    ''' </summary>
    Private Sub Stack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RadioHorizontal.CheckedChanged, m_RadioVertical.CheckedChanged
        ' データ変更やラジオボタンの値を設定しているときは何もしない
        If m_bInitDialog Then
            Return
        End If

        ' サンプルテキスト
        If Me.m_RadioHorizontal.Checked = True Then
            ' The label text is replaced before SetSampleTextPosition, because the offsets there
            ' use m_LabelSample1's current size.
            m_LabelSample1.Text = My.Resources.IDS_SAMPLE_TEXT_HORZ
            m_LabelSample2.Visible = False
        Else
            m_LabelSample1.Text = My.Resources.IDS_SAMPLE_TEXT_VERT
            m_LabelSample2.Visible = True
        End If

        SuspendLayout()
        SetSampleTextPosition()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
End Namespace
