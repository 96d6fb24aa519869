Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports norroTec.SYVAVIA.NorroTec
Imports norroTec.SYVAVIA.NorroTec.Shapelib
Imports norroTec.SYVAVIA.WelviDorlib
Imports R = norroTec.SYVAVIA.My.Resources.Resources
Imports WinApp = System.Windows.Forms.Application

''' <summary>
''' The load-options dialog of PDS2A (DlgShpLoadOption), used as a person does: PDS2A opens it,
''' a script sets its controls and clicks its buttons, and every other window (the host's file
''' and colour dialogs, the position dialog, message boxes) is answered in turn.
''' </summary>
Public Class DialogTests

    Private ReadOnly m_dir As String = NewFolder()

    Public Sub New()
        Application.DocumentManager.Add("Drawing1.dwg")
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(R.IDS_REG_KEY2, False)
    End Sub

    ''' <summary>
    ''' Runs PDS2A. script acts on the options dialog; after posting a click that opens another
    ''' window (Post) it yields, and goes on once that window is answered. answer handles the other
    ''' windows and returns True when done; a message box it leaves is closed with OK.
    ''' Returns the texts of the message boxes.
    ''' </summary>
    Private Function RunPds2a(ByVal script As Func(Of DlgShpLoadOption, IEnumerable),
                              Optional ByVal answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim steps As IEnumerator = Nothing
        Dim failure As Exception = Nothing
        Dim handler = Function(f As Form) As Boolean
                          Dim dlg = TryCast(f, DlgShpLoadOption)
                          If dlg Is Nothing Then
                              If answer IsNot Nothing AndAlso answer(f) Then Return True
                              Return DialogDriver.IsMessageBox(f) AndAlso DialogDriver.Click(f, "OK")
                          End If
                          If WinApp.OpenForms.Count > 1 Then Return False
                          Try
                              If steps Is Nothing Then steps = script(dlg).GetEnumerator()
                              Return Not steps.MoveNext()
                          Catch ex As Exception
                              failure = ex
                              dlg.AutoValidate = AutoValidate.Disable
                              Post(dlg, AddressOf dlg.Close)
                              Return True
                          End Try
                      End Function
        Using driver As New DialogDriver(handler)
            Call New NorroTecCommands().PDS2ACommand()
            If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
            Return driver.Messages
        End Using
    End Function

    ''' <summary>Does what opens another window (a click, a move of the focus) after the current step returns.</summary>
    Private Shared Sub Post(ByVal control As Control, ByVal act As Action)
        control.BeginInvoke(act)
    End Sub

    Private Shared Sub Post(ByVal button As Button)
        Post(button, AddressOf button.PerformClick)
    End Sub

    ''' <summary>Saves options whose history holds only the given file, so PDS2A opens on it.</summary>
    Private Shared Sub SaveHistory(ByVal file As String)
        Dim saved As New ShapeLoadOption
        saved.mru.Add(file)
        saved.SaveSettings()
    End Sub

    ''' <summary>Clicks a check box (it has no PerformClick).</summary>
    Private Shared Sub Click(ByVal box As CheckBox)
        GetType(CheckBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(box, {EventArgs.Empty})
    End Sub

    ''' <summary>Picks an entry of a combo box's list, as a click on it does.</summary>
    Private Shared Sub Choose(ByVal combo As ComboBox, ByVal index As Integer)
        combo.SelectedIndex = index
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(combo, {EventArgs.Empty})
    End Sub

    ''' <summary>Answers the host's open-file dialog with the given file.</summary>
    Private Shared Function OpenFile(ByVal f As Form, ByVal file As String) As Boolean
        If f.Name <> "OpenFileDialog" Then Return False
        DialogDriver.Find(Of TextBox)(f, "txtFileName").Text = file
        Return DialogDriver.Click(f, "OK")
    End Function

    ''' <summary>
    ''' A polygon-M shapefile: a 100 square at (10, 5) and a 20 square at (300, 5); a .dbf with
    ''' NAME and AREA for rows records unless rows is negative.
    ''' </summary>
    Private Function Parcels(ByVal name As String, Optional ByVal rows As Integer = 2,
                             Optional ByVal type As ShapeType = ShapeType.SHPT_POLYGONM) As String
        Dim file As String = Path.Combine(m_dir, name & ".shp")
        WriteShp(file, type, {New Double()()() {Square(10, 5, 100)}, New Double()()() {Square(300, 5, 20)}})
        If rows >= 0 Then
            WriteDbf(Path.ChangeExtension(file, "dbf"),
                     {New Object() {"NAME", FieldType.FTString, 10, 0}, New Object() {"AREA", FieldType.FTInteger, 6, 0}},
                     Enumerable.Range(1, rows).Select(Function(i) New Object() {"p" & i, i * 10}).ToArray())
        End If
        Return file
    End Function

    ''' <summary>
    ''' Opening shows the placeholder resources, the geometry and options saved by the last OK, the
    ''' host's hatch patterns, the drawing's text styles, the alignment labels and the history.
    ''' </summary>
    <Fact>
    Public Sub OpeningRestoresSavedOptionsAndLists()
        Dim a As String = Parcels("a"), b As String = Parcels("b")
        Dim saved As New ShapeLoadOption
        saved.mru.Add(a) : saved.mru.Add(b)
        saved.IsLoadMValueAsAttrib = False
        saved.mvalueFieldType = FieldType.FTDouble
        saved.mvalueDec = 3
        saved.hatchPattern = "BRICK"
        saved.IsHatchScaleAuto = False
        saved.hatchScale = 2.5
        saved.attribNames.Add("AREA")
        saved.attribMode = 2
        saved.attdefStyleProperty.height = 1.5
        saved.IsAttdefColorSameAsShape = True
        saved.attdefPosition = TextPositionProperty.TextPositionInBoundBlock.TPBB_BR
        saved.SaveSettings()
        Dim geometry As New FormPosition With {.width = 700, .height = 520, .left = 30, .top = 40}
        geometry.RegSave("form")
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim styles As TextStyleTable = tr.GetObject(db.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim roman As New TextStyleTableRecord With {.Name = "ROMAN"}
            styles.Add(roman)
            tr.AddNewlyCreatedDBObject(roman, True)
            tr.Commit()
        End Using

        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Assert.NotNull(d.Icon)
                Assert.NotNull(DialogDriver.Find(Of PictureBox)(d, "PictureBox1").Image)
                Assert.Equal(R.IDS_PRODUCT_NAME_FREE, d.m_LabelProductName.Text)
                Assert.Equal({700, 520, 30, 40}, {d.Width, d.Height, d.Left, d.Top})
                Assert.Equal({a, b}, d.m_CmbPath.Items.Cast(Of String))
                Assert.Equal(a, d.m_CmbPath.Text)
                Assert.Equal({"a.shp", "PolygonM", "2", "2", "(10,5)", "(320,105)"},
                             {d.m_LabelShpFilename.Text, d.m_LabelShapeType.Text, d.m_LabelRecord.Text,
                              d.m_LabelField.Text, d.m_LabelRangeMin.Text, d.m_LabelRangeMax.Text})
                Assert.False(d.m_CBoxMValue.Checked)
                Assert.Equal(2, d.m_CmbMValue.SelectedIndex)
                Assert.Equal(3D, d.m_SpinMValue.Value)
                Assert.Equal({"ANSI31", "ANSI37", "BRICK", "DOTS", "LINE", "NET", "SOLID"}, d.m_CmbHatch.Items.Cast(Of String))
                Assert.Equal("BRICK", d.m_CmbHatch.Text)
                Assert.False(d.m_CBoxHatchScaleAuto.Checked)
                Assert.True(d.m_EditHatchScale.Enabled)
                Assert.Equal("2.5", d.m_EditHatchScale.Text)
                Assert.Equal({"Standard", "ROMAN"}, d.m_CmbAttdefStyle.Items.Cast(Of String))
                Assert.Equal({"M値", "NAME", "AREA"}, d.m_CListAttrib.Items.Cast(Of String))
                Assert.Equal({"AREA"}, d.m_CListAttrib.CheckedItems.Cast(Of String))
                Assert.True(d.m_RadioAttrib3.Checked)
                Assert.False(d.m_GBoxAttdefProperty.Enabled)
                Assert.Equal("1.5", d.m_EditAttdefHeight.Text)
                Assert.True(d.m_CBoxAttdefColor.Checked)
                Assert.False(d.m_BtnAttdefColor.Enabled)
                Assert.Equal(New TextPositionProperty().alignStrings.Cast(Of String), d.m_CmbAttdefPos.Items.Cast(Of String))
                Assert.Equal(R.IDS_ALIGN_BR, d.m_CmbAttdefPos.Text)
                Assert.Equal({"m_TabPageGeneral", "m_TabPageAttrib", "m_TabPageVersion"},
                             d.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
                d.Cancel_Button.PerformClick()
            End Function)
        Assert.Empty(messages)
    End Sub

    ''' <summary>
    ''' First run: the designer's size (no saved geometry) and default options. Browse reads a new
    ''' file into the pages, clears the rules, resets the layer and colour modes and takes the
    ''' default sizes; browsing it again keeps what the person set.
    ''' </summary>
    <Fact>
    Public Sub BrowseReadsNewFileAndKeepsSettingsOfSameFile()
        Dim file As String = Parcels("parcels")
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Assert.True(d.Width >= d.MinimumSize.Width AndAlso d.Height >= d.MinimumSize.Height)
                Assert.Empty(d.m_CmbPath.Items)
                Assert.True(d.m_CBoxMValue.Checked)
                Assert.Equal("SOLID", d.m_CmbHatch.Text)
                Assert.True(d.m_CBoxHatchScaleAuto.Checked)
                d.optionValue.shapeLayerMode = 1
                d.optionValue.shapeColorMode = 2
                d.optionValue.shapeLayerExp.Add(New ShapeLayerExpression)
                Post(d.m_BtnPath)
                Yield Nothing
                Assert.Equal({"parcels.shp", "PolygonM", "2", "2", "(10,5)", "(320,105)"},
                             {d.m_LabelShpFilename.Text, d.m_LabelShapeType.Text, d.m_LabelRecord.Text,
                              d.m_LabelField.Text, d.m_LabelRangeMin.Text, d.m_LabelRangeMax.Text})
                Assert.Equal({file}, d.m_CmbPath.Items.Cast(Of String))
                Assert.Equal({"M値", "NAME", "AREA"}, d.m_CListAttrib.CheckedItems.Cast(Of String))
                Assert.Empty(d.optionValue.shapeLayerExp)
                Assert.Equal({0, 0}, {d.optionValue.shapeLayerMode, d.optionValue.shapeColorMode})
                Assert.Equal({"4", "4"}, {d.m_EditHatchScale.Text, d.m_EditAttdefHeight.Text})
                Assert.Equal(file, d.optionValue.shpfilename)

                d.m_EditHatchScale.Text = "7"
                d.optionValue.shapeLayerMode = 1
                Post(d.m_BtnPath)
                Yield Nothing
                Assert.Equal("7", d.m_EditHatchScale.Text)
                Assert.Equal(1, d.optionValue.shapeLayerMode)
                d.Cancel_Button.PerformClick()
            End Function,
            Function(f) OpenFile(f, file))
        Assert.Empty(messages)
    End Sub

    ''' <summary>A line file whose smallest line is level takes the hatch scale and heights from its width.</summary>
    <Fact>
    Public Sub BrowseTakesHeightsFromALevelLine()
        Dim file As String = Path.Combine(m_dir, "kerbs.shp")
        WriteShp(file, ShapeType.SHPT_POLYLINE, {New Double()()() {New Double()() {Pt(0, 0), Pt(20, 0)}}, New Double()()() {New Double()() {Pt(0, 10), Pt(40, 50)}}})
        WriteDbf(Path.ChangeExtension(file, "dbf"), {New Object() {"ID", FieldType.FTInteger, 4, 0}}, {New Object() {1}, New Object() {2}})
        Dim shown As String() = Nothing
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Post(d.m_BtnPath)
                Yield Nothing
                shown = {d.m_EditHatchScale.Text, d.m_EditAttdefHeight.Text}
                ' Closing checks the boxes, so they get text it takes whatever they showed.
                d.m_EditHatchScale.Text = "1"
                d.m_EditAttdefHeight.Text = "1"
                d.Cancel_Button.PerformClick()
            End Function,
            Function(f) OpenFile(f, file))
        Assert.Empty(messages)
        Assert.Equal({"4", "4"}, shown)
    End Sub

    ''' <summary>
    ''' Files Browse can't take are told of and leave the pages as they were; without a .dbf, No
    ''' rejects the file and Yes takes its shapes only.
    ''' </summary>
    <Fact>
    Public Sub BrowseRejectsFilesItCannotRead()
        Dim noShx As String = Parcels("noshx")
        IO.File.Delete(Path.ChangeExtension(noShx, "shx"))
        Dim noDbf As String = Parcels("nodbf", rows:=-1)
        Dim discord As String = Parcels("discord", rows:=1)
        Dim nullType As String = Path.Combine(m_dir, "null.shp")
        WriteShp(nullType, ShapeType.SHPT_NULL, {})
        Dim multipatch As String = Parcels("multipatch", type:=ShapeType.SHPT_MULTIPATCH)
        Dim chosen As String = Nothing, reply As String = Nothing
        Dim answer = Function(f As Form) As Boolean
                         If DialogDriver.IsMessageBox(f) AndAlso reply IsNot Nothing Then Return DialogDriver.Click(f, reply)
                         Return OpenFile(f, chosen)
                     End Function
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                For Each file As String In {noShx, noDbf, discord, nullType, multipatch}
                    chosen = file
                    reply = If(file Is noDbf, "No", Nothing)
                    Post(d.m_BtnPath)
                    Yield Nothing
                    Assert.Empty(d.m_CmbPath.Items)
                    Assert.Equal("", d.m_LabelShpFilename.Text)
                Next
                chosen = noDbf
                reply = "Yes"
                Post(d.m_BtnPath)
                Yield Nothing
                Assert.Equal("nodbf.shp", d.m_LabelShpFilename.Text)
                Assert.Equal(R.IDS_INFO_ZERO_FIELD, d.m_LabelField.Text)
                Assert.Empty(d.m_CListAttrib.Items.Cast(Of String).Where(Function(s) s <> "M値"))
                Assert.False(d.m_CBoxLoadAttrib.Enabled)
                d.Cancel_Button.PerformClick()
            End Function, answer)
        Dim dbfMsg As String = String.Format(R.IDS_INFO_NOTHING_DBF, "nodbf.dbf")
        Assert.Equal({String.Format(R.IDS_INFO_NOTHING_SHX, "noshx.shx"), dbfMsg, R.IDS_ERR_DISCORD_NUM,
                      R.IDS_ERR_SHAPETYPE_NULL, R.IDS_ERR_SHAPETYPE_MULTIPATCH, dbfMsg}, messages)
    End Sub

    ''' <summary>
    ''' Options never saved, while the settings key is there (the host saved its toolbar): the
    ''' attribute style stays the drawing's Standard style, with its height.
    ''' </summary>
    <Fact>
    Public Sub UnsavedOptionsKeepTheStandardStyle()
        Call New FormPosition().RegSave("toolbar")
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim styles As TextStyleTable = tr.GetObject(db.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            CType(tr.GetObject(styles("Standard"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), TextStyleTableRecord).TextSize = 2.5
            tr.Commit()
        End Using
        ' What PDS2A loads before it opens the dialog.
        Dim loaded As New ShapeLoadOption
        Assert.True(loaded.LoadSettings())
        Assert.Equal({"Standard", "2.5"}, {loaded.attdefStyleProperty.stylename, loaded.attdefStyleProperty.height.ToString()})
    End Sub

    ''' <summary>
    ''' The history lists the saved files newest first (here the newest can't be read, so the page
    ''' stays empty and the list full). A new file on a full history keeps the seven newest; choosing
    ''' an entry does what Browse does and moves it to the top.
    ''' </summary>
    <Fact>
    Public Sub HistoryKeepsTheNewestFirstAndChoosesAFile()
        Dim saved As New ShapeLoadOption
        Dim files As String() = Enumerable.Range(0, 8).Select(Function(i) Parcels("h" & i, rows:=If(i = 0, 1, 2))).ToArray()
        For Each file As String In files
            saved.mru.Add(file)
        Next
        saved.SaveSettings()
        Dim newFile As String = Parcels("new")
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Assert.Equal(files, d.m_CmbPath.Items.Cast(Of String))
                Post(d.m_BtnPath)
                Yield Nothing
                Assert.Equal("new.shp", d.m_LabelShpFilename.Text)
                Assert.Equal({newFile}.Concat(files.Take(6)), d.m_CmbPath.Items.Cast(Of String))

                d.m_EditHatchScale.Text = "9"
                d.optionValue.shapeLayerMode = 1
                d.optionValue.shapeLayerExp.Add(New ShapeLayerExpression)
                Choose(d.m_CmbPath, 4)
                Assert.Equal({files(3), newFile, files(0), files(1), files(2), files(4), files(5)}, d.m_CmbPath.Items.Cast(Of String))
                Assert.Equal(files(3), d.m_CmbPath.Text)
                Assert.Equal("h3.shp", d.m_LabelShpFilename.Text)
                Assert.Equal({"M値", "NAME", "AREA"}, d.m_CListAttrib.CheckedItems.Cast(Of String))
                Assert.Equal("4", d.m_EditHatchScale.Text)
                Assert.Equal(0, d.optionValue.shapeLayerMode)
                Assert.Empty(d.optionValue.shapeLayerExp)
                Assert.Equal(files(3), d.optionValue.shpfilename)
                d.Cancel_Button.PerformClick()
            End Function,
            Function(f) OpenFile(f, newFile))
        Assert.Equal({R.IDS_ERR_DISCORD_NUM}, messages)
    End Sub

    ''' <summary>
    ''' The M-value check box enables the type and ticks the "M値" entry of the attribute list, and
    ''' the entry the check box; the decimals spin is on for the real type only.
    ''' </summary>
    <Fact>
    Public Sub MValueCheckBoxTypeAndListEntryFollowEachOther()
        SaveHistory(Parcels("m"))
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Assert.True(d.m_GBoxMValue.Enabled)
                Assert.Equal({True, True, False}, {d.m_CBoxMValue.Checked, d.m_CmbMValue.Enabled, d.m_SpinMValue.Enabled})
                Assert.Equal(CheckState.Checked, d.m_CListAttrib.GetItemCheckState(0))
                d.m_CmbMValue.SelectedIndex = 2
                Assert.True(d.m_SpinMValue.Enabled)
                d.m_CmbMValue.SelectedIndex = 0
                Assert.False(d.m_SpinMValue.Enabled)
                d.m_CmbMValue.SelectedIndex = 2
                Click(d.m_CBoxMValue)
                Assert.Equal({False, False}, {d.m_CmbMValue.Enabled, d.m_SpinMValue.Enabled})
                Assert.Equal(CheckState.Unchecked, d.m_CListAttrib.GetItemCheckState(0))
                d.m_CListAttrib.SetItemChecked(0, True)
                Assert.Equal({True, True, True}, {d.m_CBoxMValue.Checked, d.m_CmbMValue.Enabled, d.m_SpinMValue.Enabled})
                d.Cancel_Button.PerformClick()
            End Function)
        Assert.Empty(messages)
    End Sub

    ''' <summary>
    ''' The auto check box turns the hatch scale box off; leaving the scale or the attribute height
    ''' box with text that is not a positive number is refused (IDS_ERR_DOUBLE) and keeps the focus.
    ''' </summary>
    <Fact>
    Public Sub HatchScaleAndHeightTakePositiveNumbersOnly()
        SaveHistory(Parcels("hatch"))
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Assert.False(d.m_EditHatchScale.Enabled)
                Click(d.m_CBoxHatchScaleAuto)
                Assert.True(d.m_EditHatchScale.Enabled)
                For Each boxAndNext In {({d.m_EditHatchScale, d.m_CmbHatch, d.m_TabPageGeneral}),
                                        ({d.m_EditAttdefHeight, d.m_CmbAttdefStyle, d.m_TabPageAttrib})}
                    Dim box As Control = boxAndNext(0), nextControl As Control = boxAndNext(1)
                    d.TabControl1.SelectedTab = boxAndNext(2)
                    For Each typed As String In {"abc", "0", "2.5"}
                        box.Focus()
                        box.Text = typed
                        Post(d, Sub() nextControl.Focus())
                        Yield Nothing
                        Assert.Equal(typed <> "2.5", d.ActiveControl Is box)
                    Next
                Next
                Click(d.m_CBoxHatchScaleAuto)
                Assert.False(d.m_EditHatchScale.Enabled)
                d.Cancel_Button.PerformClick()
            End Function)
        Assert.Equal(Enumerable.Repeat(R.IDS_ERR_DOUBLE, 4), messages)
    End Sub

    ''' <summary>
    ''' The attribute page: the load check box and the mode radios turn its parts on and off; the
    ''' host's colour dialog sets the swatch unless "same as shape"; the position dialog opens on
    ''' the combo's position and the options' alignment and stacking, and brings them back. OK keeps
    ''' all of it in the options.
    ''' </summary>
    <Fact>
    Public Sub AttributesPageSetsHowFieldsAreWritten()
        SaveHistory(Parcels("attr"))
        Dim positionOpenedWith As String() = Nothing
        Dim answer = Function(f As Form) As Boolean
                         Select Case f.Name
                             Case "ColorDialog"
                                 DialogDriver.Find(Of NumericUpDown)(f, "numColorIndex").Value = 1
                             Case "DlgTextPosition"
                                 Dim radios = DialogDriver.AllControls(f).OfType(Of RadioButton)()
                                 positionOpenedWith = radios.Where(Function(r) r.Checked).Select(Function(r) r.Name).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
                                 For Each name As String In {"m_RadioBelowRight", "m_RadioHRight", "m_RadioVBelow", "m_RadioHorizontal"}
                                     radios.First(Function(r) r.Name = name).Checked = True
                                 Next
                             Case Else
                                 Return False
                         End Select
                         Return DialogDriver.Click(f, "OK")
                     End Function
        Dim options As ShapeLoadOption = Nothing, names As String() = Nothing
        RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                d.TabControl1.SelectedTab = d.m_TabPageAttrib
                Click(d.m_CBoxLoadAttrib)
                Assert.Equal({False, False}, {d.m_CListAttrib.Enabled, d.m_GBoxAttribMode.Enabled})
                Click(d.m_CBoxLoadAttrib)
                Assert.Equal({True, True}, {d.m_CListAttrib.Enabled, d.m_GBoxAttribMode.Enabled})
                d.m_RadioAttrib2.PerformClick()
                Assert.False(d.m_GBoxAttdefProperty.Enabled)
                d.m_RadioAttrib1.PerformClick()
                Assert.True(d.m_GBoxAttdefProperty.Enabled)
                d.m_CListAttrib.SetItemChecked(1, True)
                d.m_CmbAttdefStyle.SelectedIndex = 0
                d.m_EditAttdefHeight.Text = "3"
                Post(d.m_BtnAttdefColor)
                Yield Nothing
                Assert.Equal(Drawing.Color.Red.ToArgb(), d.m_PBoxAttdefColor.BackColor.ToArgb())
                Click(d.m_CBoxAttdefColor)
                Assert.False(d.m_BtnAttdefColor.Enabled)
                Click(d.m_CBoxAttdefColor)
                Assert.True(d.m_BtnAttdefColor.Enabled)
                d.m_CmbAttdefPos.SelectedIndex = 0
                Post(d.m_BtnAttribPos)
                Yield Nothing
                Assert.Equal(R.IDS_ALIGN_BR, d.m_CmbAttdefPos.Text)
                d.OK_Button.PerformClick()
                options = d.optionValue
                names = options.attribNames.Cast(Of String).ToArray()
            End Function, answer)
        Assert.Equal({"m_RadioHCenter", "m_RadioTopLeft", "m_RadioVMiddle", "m_RadioVertical"}, positionOpenedWith)
        Assert.Equal({"NAME"}, names)
        Assert.Equal({True, False}, {options.IsLoadAttrib, options.IsAttdefColorSameAsShape})
        Assert.Equal(0, options.attribMode)
        Assert.Equal("Standard", options.attdefStyleProperty.stylename)
        Assert.Equal(3.0, options.attdefStyleProperty.height)
        Assert.Equal(1, options.attdefStyleProperty.color.ColorIndex)
        Assert.Equal(TextPositionProperty.TextPositionInBoundBlock.TPBB_BR, options.attdefPosition)
        Assert.Equal(TextPositionProperty.MultiTextStack.MTS_HORZ, options.attdefStack)
        Assert.Equal(TextHorizontalMode.TextRight, options.attdefStyleProperty.horizontalmode)
        Assert.Equal(TextVerticalMode.TextBottom, options.attdefStyleProperty.verticalmode)
    End Sub

    Private Shared Function ModelSpaceCount() As Integer
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Return ms.Cast(Of ObjectId).Count()
        End Using
    End Function

    ''' <summary>
    ''' OK keeps every page in the options, the dialog's geometry and tab; PDS2A saves them and loads
    ''' the file, and the next PDS2A shows them again. Cancel there saves and loads nothing.
    ''' </summary>
    <Fact>
    Public Sub OkSavesEveryPageForTheNextPds2aAndCancelNothing()
        Dim file As String = Parcels("ok")
        SaveHistory(file)
        Dim messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Click(d.m_CBoxMValue)
                d.m_CmbMValue.SelectedIndex = 1
                d.m_SpinMValue.Value = 2
                d.m_CmbHatch.SelectedItem = "DOTS"
                Click(d.m_CBoxHatchScaleAuto)
                d.m_EditHatchScale.Text = "3"
                d.TabControl1.SelectedTab = d.m_TabPageAttrib
                d.m_CListAttrib.SetItemChecked(2, True)
                d.m_RadioAttrib2.PerformClick()
                d.m_EditAttdefHeight.Text = "2"
                Click(d.m_CBoxAttdefColor)
                d.SetBounds(50, 60, 720, 540)
                d.OK_Button.PerformClick()
            End Function)
        Assert.Empty(messages)
        Dim saved As New ShapeLoadOption
        Assert.True(saved.LoadSettings())
        Assert.Equal({file}, saved.mru.Cast(Of String))
        Assert.Equal({False, False, True}, {saved.IsLoadMValueAsAttrib, saved.IsHatchScaleAuto, saved.IsAttdefColorSameAsShape})
        Assert.Equal(FieldType.FTInteger, saved.mvalueFieldType)
        Assert.Equal({2, 1}, {saved.mvalueDec, saved.attribMode})
        Assert.Equal("DOTS", saved.hatchPattern)
        Assert.Equal({3.0, 2.0}, {saved.hatchScale, saved.attdefStyleProperty.height})
        Assert.Equal({"AREA"}, saved.attribNames.Cast(Of String))
        Dim geometry As New FormPosition
        geometry.RegLoad("form")
        Assert.Equal({720, 540, 50, 60}, {geometry.width, geometry.height, geometry.left, geometry.top})
        Assert.Equal(1, Microsoft.Win32.Registry.GetValue(R.IDS_REG_KEY, R.IDS_REG_ENTRY_TAB_INDEX, -1))
        Dim loaded As Integer = ModelSpaceCount()
        Assert.True(loaded > 0)

        messages = RunPds2a(
            Iterator Function(d As DlgShpLoadOption) As IEnumerable
                Assert.Equal(New Drawing.Rectangle(50, 60, 720, 540), d.Bounds)
                Assert.Equal({False, False, True}, {d.m_CBoxMValue.Checked, d.m_CBoxHatchScaleAuto.Checked, d.m_CBoxAttdefColor.Checked})
                Assert.Equal({1, 2}, {d.m_CmbMValue.SelectedIndex, CInt(d.m_SpinMValue.Value)})
                Assert.Equal({"DOTS", "3", "2"}, {d.m_CmbHatch.Text, d.m_EditHatchScale.Text, d.m_EditAttdefHeight.Text})
                Assert.Equal({"AREA"}, d.m_CListAttrib.CheckedItems.Cast(Of String))
                Assert.True(d.m_RadioAttrib2.Checked)
                d.m_CmbHatch.SelectedItem = "NET"
                d.Cancel_Button.PerformClick()
            End Function)
        Assert.Empty(messages)
        Assert.True(saved.LoadSettings())
        Assert.Equal("DOTS", saved.hatchPattern)
        Assert.Equal(loaded, ModelSpaceCount())
    End Sub

End Class
