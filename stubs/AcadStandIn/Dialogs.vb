' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.Windows.
' The host's dialogs as plain WinForms forms. A test finds the open form in
' Application.OpenForms (by type or Name) and uses these controls (Controls.Find(name, True)):
'   ColorDialog      (Name "ColorDialog")      numColorIndex (NumericUpDown: 1-255, or 0-256 with
'                                               IncludeByBlockByLayer; 0 = ByBlock, 256 = ByLayer),
'                                               btnByLayer, btnByBlock, pnlSample, btnOK, btnCancel
'   LinetypeDialog   (Name "LinetypeDialog")   lstLinetype (ListBox of the working drawing's
'                                               linetype names), btnOK, btnCancel
'   LineWeightDialog (Name "LineWeightDialog") lstLineWeight (ListBox: "ByLayer", "ByBlock",
'                                               "Default", "0.00 mm" ... "2.11 mm"), btnOK, btnCancel
'   OpenFileDialog   (Name "OpenFileDialog")   txtFileName (TextBox), btnBrowse (opens a WinForms
'                                               file dialog), btnOK (needs a non-empty name), btnCancel
' OK sets the dialog's result property and closes with DialogResult.OK; Cancel leaves it as it was.

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>
    ''' Builds four WinForms imitations of the CAD host's dialogs, with SetupForm giving each one
    ''' the same fixed layout and Cancel behaviour. Callers must set properties such as Color,
    ''' Linetype, LineWeight and IncludeByBlockByLayer before showing a dialog, because each OnLoad
    ''' reads them to fill its controls and preselect the current value. A value that is not listed
    ''' is left unselected.
    ''' </summary>
    Friend Module DialogLayout
        Friend Function MakeButton(ByVal name As String, ByVal text As String, ByVal x As Integer, ByVal y As Integer) As Button
            Dim b As New Button()
            b.Name = name
            b.Text = text
            b.SetBounds(x, y, 80, 26)
            Return b
        End Function

        ''' <summary>Fixed-dialog settings plus OK/Cancel at the bottom right.</summary>
        Friend Sub SetupForm(ByVal f As Form, ByVal name As String, ByVal caption As String, ByVal width As Integer, ByVal height As Integer,
                             ByRef okButton As Button, ByRef cancelButton As Button)
            f.Name = name
            f.Text = caption
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.MaximizeBox = False
            f.MinimizeBox = False
            f.ShowInTaskbar = False
            f.StartPosition = FormStartPosition.CenterScreen
            f.ClientSize = New Size(width, height)
            okButton = MakeButton("btnOK", "OK", width - 180, height - 36)
            cancelButton = MakeButton("btnCancel", "Cancel", width - 90, height - 36)
            cancelButton.DialogResult = DialogResult.Cancel
            f.Controls.Add(okButton)
            f.Controls.Add(cancelButton)
            f.AcceptButton = okButton
            f.CancelButton = cancelButton
        End Sub
    End Module

    ''' <summary>Picks an indexed colour. Color defaults to ACI 7; IncludeByBlockByLayer defaults to True.</summary>
    Public Class ColorDialog
        Inherits Form

        Private m_color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Private m_includeByBlockByLayer As Boolean = True
        Private WithEvents numColorIndex As New NumericUpDown()
        Private ReadOnly pnlSample As New Panel()
        Private WithEvents btnByLayer As Button
        Private WithEvents btnByBlock As Button
        Private WithEvents btnOK As Button
        Private btnCancel As Button

        Public Sub New()
            SetupForm(Me, "ColorDialog", "Select Color", 300, 130, btnOK, btnCancel)
            numColorIndex.Name = "numColorIndex"
            numColorIndex.SetBounds(12, 12, 80, 24)
            pnlSample.Name = "pnlSample"
            pnlSample.SetBounds(100, 12, 40, 24)
            pnlSample.BorderStyle = BorderStyle.FixedSingle
            btnByLayer = MakeButton("btnByLayer", "ByLayer", 12, 48)
            btnByBlock = MakeButton("btnByBlock", "ByBlock", 100, 48)
            Controls.AddRange(New Control() {numColorIndex, pnlSample, btnByLayer, btnByBlock})
        End Sub

        Public Property Color() As Colors.Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Colors.Color)
                If value IsNot Nothing Then m_color = value
            End Set
        End Property

        Public Property IncludeByBlockByLayer() As Boolean
            Get
                Return m_includeByBlockByLayer
            End Get
            Set(ByVal value As Boolean)
                m_includeByBlockByLayer = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            numColorIndex.Minimum = If(m_includeByBlockByLayer, 0, 1)
            numColorIndex.Maximum = If(m_includeByBlockByLayer, 256, 255)
            numColorIndex.Value = Math.Max(numColorIndex.Minimum, Math.Min(numColorIndex.Maximum, CDec(m_color.ColorIndex)))
            btnByLayer.Enabled = m_includeByBlockByLayer
            btnByBlock.Enabled = m_includeByBlockByLayer
            ShowSample()
            MyBase.OnLoad(e)
        End Sub

        Private Sub ShowSample()
            pnlSample.BackColor = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(numColorIndex.Value)).ColorValue
        End Sub

        Private Sub numColorIndex_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numColorIndex.ValueChanged
            ShowSample()
        End Sub

        Private Sub btnByLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnByLayer.Click
            numColorIndex.Value = 256
        End Sub

        Private Sub btnByBlock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnByBlock.Click
            numColorIndex.Value = 0
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' Only ACI index colours can be chosen here. The host's colour dialog can also return
            ' true (RGB) colours.
            m_color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(numColorIndex.Value))
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>Picks a linetype of the working drawing. IncludeByBlockByLayer defaults to True.</summary>
    Public Class LinetypeDialog
        Inherits Form

        Private m_linetype As DatabaseServices.ObjectId
        Private m_includeByBlockByLayer As Boolean = True
        Private ReadOnly lstLinetype As New ListBox()
        Private ReadOnly m_ids As New List(Of DatabaseServices.ObjectId)
        Private WithEvents btnOK As Button
        Private btnCancel As Button

        Public Sub New()
            SetupForm(Me, "LinetypeDialog", "Select Linetype", 300, 240, btnOK, btnCancel)
            lstLinetype.Name = "lstLinetype"
            lstLinetype.SetBounds(12, 12, 276, 180)
            Controls.Add(lstLinetype)
        End Sub

        Public Property Linetype() As DatabaseServices.ObjectId
            Get
                Return m_linetype
            End Get
            Set(ByVal value As DatabaseServices.ObjectId)
                m_linetype = value
            End Set
        End Property

        Public Property IncludeByBlockByLayer() As Boolean
            Get
                Return m_includeByBlockByLayer
            End Get
            Set(ByVal value As Boolean)
                m_includeByBlockByLayer = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            lstLinetype.Items.Clear()
            m_ids.Clear()
            Dim db As DatabaseServices.Database = DatabaseServices.HostApplicationServices.WorkingDatabase
            If db IsNot Nothing Then
                Dim table As DatabaseServices.SymbolTable = CType(db.LinetypeTableId.GetObject(DatabaseServices.OpenMode.ForRead), DatabaseServices.SymbolTable)
                Dim en As DatabaseServices.SymbolTableEnumerator = table.GetEnumerator()
                While en.MoveNext()
                    Dim rec As DatabaseServices.SymbolTableRecord = CType(en.Current.GetObject(DatabaseServices.OpenMode.ForRead), DatabaseServices.SymbolTableRecord)
                    If Not m_includeByBlockByLayer AndAlso (String.Equals(rec.Name, "ByBlock", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(rec.Name, "ByLayer", StringComparison.OrdinalIgnoreCase)) Then Continue While
                    lstLinetype.Items.Add(rec.Name)
                    m_ids.Add(en.Current)
                End While
            End If
            lstLinetype.SelectedIndex = m_ids.IndexOf(m_linetype)
            MyBase.OnLoad(e)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If lstLinetype.SelectedIndex >= 0 Then m_linetype = m_ids(lstLinetype.SelectedIndex)
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>Picks a lineweight. IncludeByBlockByLayer defaults to True.</summary>
    Public Class LineWeightDialog
        Inherits Form

        Private m_lineWeight As DatabaseServices.LineWeight = DatabaseServices.LineWeight.ByLayer
        Private m_includeByBlockByLayer As Boolean = True
        Private ReadOnly lstLineWeight As New ListBox()
        Private ReadOnly m_values As New List(Of DatabaseServices.LineWeight)
        Private WithEvents btnOK As Button
        Private btnCancel As Button

        Public Sub New()
            SetupForm(Me, "LineWeightDialog", "Lineweight", 300, 300, btnOK, btnCancel)
            lstLineWeight.Name = "lstLineWeight"
            lstLineWeight.SetBounds(12, 12, 276, 240)
            Controls.Add(lstLineWeight)
        End Sub

        Public Property LineWeight() As DatabaseServices.LineWeight
            Get
                Return m_lineWeight
            End Get
            Set(ByVal value As DatabaseServices.LineWeight)
                m_lineWeight = value
            End Set
        End Property

        Public Property IncludeByBlockByLayer() As Boolean
            Get
                Return m_includeByBlockByLayer
            End Get
            Set(ByVal value As Boolean)
                m_includeByBlockByLayer = value
            End Set
        End Property

        ''' <summary>"ByLayer", "ByBlock", "Default" or e.g. "0.25 mm".</summary>
        Friend Shared Function Label(ByVal lw As DatabaseServices.LineWeight) As String
            Select Case lw
                Case DatabaseServices.LineWeight.ByLayer : Return "ByLayer"
                Case DatabaseServices.LineWeight.ByBlock : Return "ByBlock"
                Case DatabaseServices.LineWeight.ByLineWeightDefault : Return "Default"
                Case Else : Return (CInt(lw) / 100.0).ToString("0.00", CultureInfo.InvariantCulture) & " mm"
            End Select
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            lstLineWeight.Items.Clear()
            m_values.Clear()
            For Each lw As DatabaseServices.LineWeight In [Enum].GetValues(GetType(DatabaseServices.LineWeight)).Cast(Of DatabaseServices.LineWeight)().OrderBy(Function(v) If(CInt(v) < 0, -10 - CInt(v), CInt(v)))
                If Not m_includeByBlockByLayer AndAlso (lw = DatabaseServices.LineWeight.ByLayer OrElse lw = DatabaseServices.LineWeight.ByBlock) Then Continue For
                m_values.Add(lw)
                lstLineWeight.Items.Add(Label(lw))
            Next
            lstLineWeight.SelectedIndex = m_values.IndexOf(m_lineWeight)
            MyBase.OnLoad(e)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If lstLineWeight.SelectedIndex >= 0 Then m_lineWeight = m_values(lstLineWeight.SelectedIndex)
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>
    ''' Asks for a file name. extension is e.g. "shp" or "shp;dbf" (used by the Browse button's
    ''' filter); the flags are accepted and not used.
    ''' </summary>
    Public Class OpenFileDialog
        Inherits Form

        <Flags>
        Public Enum OpenFileDialogFlags
            AllowAnyExtension = 1
            ForceDefaultFolder = 2
            DoNotTransferRemoteFiles = 4
            NoUrls = 8
            AllowMultiple = 16
            NoFtpSites = 32
        End Enum

        Private m_fileName As String = ""
        Private ReadOnly m_extension As String
        Private ReadOnly m_flags As OpenFileDialogFlags
        Private ReadOnly txtFileName As New TextBox()
        Private WithEvents btnBrowse As Button
        Private WithEvents btnOK As Button
        Private btnCancel As Button

        Public Sub New(ByVal title As String, ByVal defaultName As String, ByVal extension As String,
                       ByVal dialogName As String, ByVal flags As OpenFileDialogFlags)
            SetupForm(Me, "OpenFileDialog", title, 420, 90, btnOK, btnCancel)
            m_extension = If(extension, "")
            m_flags = flags
            txtFileName.Name = "txtFileName"
            txtFileName.SetBounds(12, 12, 300, 24)
            txtFileName.Text = If(defaultName, "")
            btnBrowse = MakeButton("btnBrowse", "Browse...", 320, 11)
            Controls.AddRange(New Control() {txtFileName, btnBrowse})
        End Sub

        ''' <summary>The chosen file ("" until OK).</summary>
        Public ReadOnly Property Filename() As String
            Get
                Return m_fileName
            End Get
        End Property

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Using dlg As New System.Windows.Forms.OpenFileDialog()
                dlg.Title = Text
                Dim exts() As String = m_extension.Split(New Char() {";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If exts.Length > 0 Then
                    Dim pattern As String = String.Join(";", exts.Select(Function(x) "*." & x.Trim().TrimStart("."c)))
                    dlg.Filter = pattern & "|" & pattern & "|*.*|*.*"
                End If
                If txtFileName.Text <> "" Then dlg.FileName = txtFileName.Text
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtFileName.Text = dlg.FileName
            End Using
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If txtFileName.Text.Trim() = "" Then Return
            m_fileName = txtFileName.Text.Trim()
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
