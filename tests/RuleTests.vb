Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports norroTec.SYVAVIA.Acadlib
Imports norroTec.SYVAVIA.NorroTec
Imports norroTec.SYVAVIA.NorroTec.Shapelib

''' <summary>
''' Shape layer and colour rules: DlgShapeLayer and DlgShapeColor reached through the options
''' dialog's handlers, and PDS2A drawing with their results.
''' </summary>
Public Class RuleTests

    Private ReadOnly m_file As String = Path.Combine(NewFolder(), "sites.shp")

    ''' <summary>
    ''' Four squares at x = 0, 20, 40, 60; VAL 5, 12, 101 and none, so VAL sorts differently as
    ''' text ("101", "12", "5").
    ''' </summary>
    Public Sub New()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(norroTec.SYVAVIA.My.Resources.Resources.IDS_REG_KEY2, False)
        Application.DocumentManager.Add("Drawing1.dwg")
        WriteShp(m_file, ShapeType.SHPT_POLYGON, Enumerable.Range(0, 4).Select(Function(i) New Double()()() {Square(20 * i, 0, 10)}).ToArray())
        WriteDbf(Path.ChangeExtension(m_file, "dbf"),
                 {New Object() {"NAME", FieldType.FTString, 10, 0}, New Object() {"VAL", FieldType.FTInteger, 4, 0}},
                 {New Object() {"main", 5}, New Object() {"side", 12}, New Object() {"yard", 101}, New Object() {"lot", Nothing}})
    End Sub

#Region "Helpers"
    Private Shared Function CallPrivate(ByVal obj As Object, ByVal name As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>The options dialog after the file was chosen, not shown.</summary>
    Private Function Options() As DlgShpLoadOption
        Dim dlg As New DlgShpLoadOption
        Assert.True(CallPrivate(dlg, "Update_AllPages", m_file, False))
        Return dlg
    End Function

    ''' <summary>
    ''' Answers the forms in the order they open: each step runs after the timer tick that found
    ''' its form, so the dialogs a step opens are answered by the next steps. Message boxes are
    ''' closed and returned.
    ''' </summary>
    Private Shared Function Answer(ByVal show As Action, ParamArray steps As Action(Of Form)()) As List(Of String)
        Dim queue As New Queue(Of Action(Of Form))(steps)
        Dim failure As Exception = Nothing
        Using driver As New DialogDriver(
            Function(f)
                If DialogDriver.IsMessageBox(f) Then Return DialogDriver.Click(f, "OK", "Yes")
                If queue.Count = 0 Then Return False
                Dim stepNow As Action(Of Form) = queue.Dequeue()
                ' An exception in a posted call is lost, so it is kept and the form closed.
                f.BeginInvoke(CType(Sub()
                                        Try
                                            stepNow(f)
                                        Catch ex As Exception
                                            failure = If(failure, ex)
                                            f.Close()
                                        End Try
                                    End Sub, MethodInvoker))
                Return True
            End Function)
            show()
            If failure IsNot Nothing Then Throw New Exception("A dialog step failed", failure)
            Assert.Empty(queue)
            Return driver.Messages
        End Using
    End Function

    ''' <summary>Calls BtnShapeLayer_Click or BtnShapeColor_Click, as the hidden buttons would.</summary>
    Private Shared Sub Rules(ByVal opt As DlgShpLoadOption, ByVal which As String, ParamArray steps As Action(Of Form)())
        Assert.Empty(Answer(Sub() CallPrivate(opt, "BtnShape" & which & "_Click", Nothing, EventArgs.Empty), steps))
    End Sub

    Private Shared Function Btn(ByVal f As Form, ByVal name As String) As Button
        Return DialogDriver.Find(Of Button)(f, name)
    End Function

    ''' <summary>Rules by attribute on field, method 1 or 2, with count in the spin for ranges.</summary>
    Private Shared Sub ByField(ByVal f As Form, ByVal field As String, ByVal method As Integer, Optional ByVal count As Integer = 0)
        DialogDriver.AllControls(f).OfType(Of RadioButton).First(Function(r) r.Name Like "m_Radio[LC]*2").Checked = True
        DialogDriver.Find(Of ComboBox)(f, "m_CmbAttrib").SelectedItem = field
        DialogDriver.Find(Of RadioButton)(f, "m_RadioMethod" & method).Checked = True
        If count > 0 Then DialogDriver.AllControls(f).OfType(Of NumericUpDown).Single().Value = count
    End Sub

    Private Shared Sub Pick(ByVal f As Form, ByVal row As Integer, ByVal button As String)
        DialogDriver.Find(Of ListView)(f, "m_ListVwMethod").Items(row).Selected = True
        Btn(f, button).PerformClick()
    End Sub

    Private Shared Function Ok(ByVal f As Form) As Boolean
        Return DialogDriver.Click(f, "OK")
    End Function

    ''' <summary>The host's colour dialog set to index.</summary>
    Private Shared Function Aci(ByVal index As Integer) As Action(Of Form)
        Return Sub(f)
                   DialogDriver.Find(Of NumericUpDown)(f, "numColorIndex").Value = index
                   Ok(f)
               End Sub
    End Function

    Private Shared Function Exps(ByVal list As ArrayList) As String()
        Return list.Cast(Of Object).Select(Function(e) CStr(e.GetExpString())).ToArray()
    End Function
#End Region

    <Fact>
    Public Sub SingleLayerAndColour()
        AcadApi.CreateLinetype(ObjectId.Null, "DASHED", "acad.lin")
        Dim opt = Options()
        Rules(opt, "Layer",
              Sub(f)
                  DirectCast(f, DlgShapeLayer).m_EditSingleLayer.Text = "ROADS"
                  Btn(f, "m_BtnSingleLayer").PerformClick()
                  Ok(f)
              End Sub,
              Sub(f)
                  Dim d = DirectCast(f, DlgLayer)
                  d.BtnColor.PerformClick() : d.BtnLType.PerformClick() : d.BtnLWeight.PerformClick()
                  Ok(f)
              End Sub,
              Aci(3),
              Sub(f)
                  DialogDriver.Find(Of ListBox)(f, "lstLinetype").SelectedItem = "DASHED"
                  Ok(f)
              End Sub,
              Sub(f)
                  DialogDriver.Find(Of ListBox)(f, "lstLineWeight").SelectedItem = "0.50 mm"
                  Ok(f)
              End Sub)
        Rules(opt, "Color",
              Sub(f)
                  Btn(f, "m_BtnSingleColor").PerformClick()
                  Ok(f)
              End Sub,
              Aci(5))

        Dim o = opt.optionValue
        Assert.Equal({1, 1}, {o.shapeLayerMode, o.shapeColorMode})
        Assert.Equal({"ROADS", "DASHED", "0.50 mm"}, {o.shapeLayerProperty.layername, o.shapeLayerProperty.ltypename(), AcadApi.GetLWeightString(o.shapeLayerProperty.lweight)})
        Assert.Equal({3S, 5S}, {o.shapeLayerProperty.color.ColorIndex, o.shapeColor.ColorIndex})
    End Sub

    ''' <summary>
    ''' One rule per value; a text field allows no ranges, so asking for them gives these too.
    ''' Editing a rule changes only its layer or colour.
    ''' </summary>
    <Fact>
    Public Sub UniqueValueRules()
        Dim opt = Options()
        Rules(opt, "Layer",
              Sub(f)
                  ByField(f, "NAME", 2)
                  Pick(f, 2, "m_BtnEditMethod")
                  Ok(f)
              End Sub,
              Sub(f)
                  DirectCast(f, DlgLayer).EditLayername.Text = "SIDE"
                  Ok(f)
              End Sub)
        Rules(opt, "Color",
              Sub(f)
                  ByField(f, "NAME", 1)
                  Pick(f, 2, "m_BtnEditMethod")
                  Ok(f)
              End Sub,
              Aci(6))

        Dim o = opt.optionValue
        Assert.Equal({2, 2, 0, 0}, {o.shapeLayerMode, o.shapeColorMode, o.shapeLayerMethod, o.shapeColorMethod})
        Assert.Equal("NAME", o.currentFieldName)
        Assert.Equal({"NAME＝lot", "NAME＝main", "NAME＝side", "NAME＝yard"}, Exps(o.shapeLayerExp))
        Assert.Equal({"lot", "main", "SIDE", "yard"}, o.shapeLayerExp.Cast(Of ShapeLayerExpression).Select(Function(e) e.layerproperty.layername))
        Assert.Equal({1S, 2S, 6S, 4S}, o.shapeColorExp.Cast(Of ShapeColorExpression).Select(Function(e) e.color.ColorIndex))
    End Sub

    ''' <summary>
    ''' Ranges split the numeric field's span, lowest to highest value, into the spin's count;
    ''' a value that is not a number is left out.
    ''' </summary>
    <Fact>
    Public Sub RangeRulesFollowTheCount()
        Dim opt = Options()
        Rules(opt, "Layer", Sub(f)
                                ByField(f, "VAL", 2, 3)
                                Ok(f)
                            End Sub)
        Rules(opt, "Color", Sub(f)
                                ByField(f, "VAL", 2, 2)
                                Ok(f)
                            End Sub)

        Dim o = opt.optionValue
        Assert.Equal({2, 2, 1, 1}, {o.shapeLayerMode, o.shapeColorMode, o.shapeLayerMethod, o.shapeColorMethod})
        Assert.Equal({"5≦VAL＜37", "37≦VAL＜69", "69≦VAL≦101"}, Exps(o.shapeLayerExp))
        Assert.Equal({"5≦VAL＜53", "53≦VAL≦101"}, Exps(o.shapeColorExp))
        Assert.Equal({1S, 2S}, o.shapeColorExp.Cast(Of ShapeColorExpression).Select(Function(e) e.color.ColorIndex))
    End Sub

    ''' <summary>
    ''' DlgShapeLayerExp and DlgShapeColorExp: bounds, a zero one too, their operators (＝ tests
    ''' the low bound only) and the rule's layer, with its lock and freeze, or colour.
    ''' </summary>
    <Fact>
    Public Sub EditingARangeRule()
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim low As New LayerTableRecord With {.Name = "LOW", .IsLocked = True, .IsFrozen = True}
            CType(tr.GetObject(db.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), LayerTable).Add(low)
            tr.AddNewlyCreatedDBObject(low, True)
            tr.Commit()
        End Using
        Dim opt = Options()
        Dim edit As Func(Of Integer, Integer, Integer, Integer, Action(Of Form)) =
            Function(low, op1, high, op2) Sub(f)
                                              DialogDriver.Find(Of NumericUpDown)(f, "m_SpinLowValue").Value = low
                                              DialogDriver.Find(Of ComboBox)(f, "m_CmbLowValue").SelectedIndex = op1
                                              DialogDriver.Find(Of NumericUpDown)(f, "m_SpinHighValue").Value = high
                                              DialogDriver.Find(Of ComboBox)(f, "m_CmbHighValue").SelectedIndex = op2
                                              If TypeOf f Is DlgShapeLayerExp Then DialogDriver.Find(Of TextBox)(f, "m_EditLayername").Text = "LOW" Else Btn(f, "m_BtnColor").PerformClick()
                                              Ok(f)
                                          End Sub
        Rules(opt, "Layer", Sub(f)
                                ByField(f, "VAL", 2, 2)
                                Pick(f, 0, "m_BtnEditMethod")
                                Ok(f)
                            End Sub, edit(0, 0, 12, 1))
        Rules(opt, "Color", Sub(f)
                                ByField(f, "VAL", 2, 2)
                                Pick(f, 1, "m_BtnEditMethod")
                                Ok(f)
                            End Sub, edit(12, 2, 0, 0), Aci(9))

        Dim layer As ShapeLayerExpression = opt.optionValue.shapeLayerExp(0)
        Dim color As ShapeColorExpression = opt.optionValue.shapeColorExp(1)
        Assert.Equal({"0＜VAL≦12", "VAL＝12"}, {layer.GetExpString(), color.GetExpString()})
        Assert.Equal({"LOW", "9"}, {layer.layerproperty.layername, color.color.ColorIndex.ToString()})
        Assert.Equal({"0", "0"}, {layer.low, color.high})
        Assert.Equal({True, True}, {layer.layerproperty.lock, layer.layerproperty.frozen})
        Assert.Equal({False, True, True, True, False}, {layer.ExpValue("0"), layer.ExpValue("1"), layer.ExpValue("12"), color.ExpValue("12"), color.ExpValue("13")})
    End Sub

    ''' <summary>
    ''' Add inserts an edited copy above the selected rule and Remove drops the selected one, the
    ''' count following both; Up and Down move the selected rule. The list view rows follow.
    ''' </summary>
    <Theory>
    <InlineData("Layer")>
    <InlineData("Color")>
    Public Sub AddRemoveUpDown(ByVal which As String)
        Dim opt = Options()
        Dim before As New List(Of Object), count As Decimal, rows As Integer
        Rules(opt, which,
              Sub(f)
                  ByField(f, "VAL", 2, 3)
                  before.AddRange(CType(CallByName(f, "expressions", CallType.Get), ArrayList).Cast(Of Object))
                  Pick(f, 1, "m_BtnAddMethod")
                  Pick(f, 3, "m_BtnUp")
                  Pick(f, 0, "m_BtnDown")
                  Btn(f, "m_BtnRemoveMethod").PerformClick()
                  count = DialogDriver.AllControls(f).OfType(Of NumericUpDown).Single().Value
                  rows = DialogDriver.Find(Of ListView)(f, "m_ListVwMethod").Items.Count
                  Ok(f)
              End Sub,
              AddressOf Ok)

        Dim after As ArrayList = If(which = "Layer", opt.optionValue.shapeLayerExp, opt.optionValue.shapeColorExp)
        ' Rows A B C: Add above B gives A + B C, Up on C gives A + C B, Down on A gives + A C B,
        ' and Remove takes A, still selected.
        Assert.Equal("+CB", String.Concat(after.Cast(Of Object).Select(Function(e) If(before.Contains(e), "ABC"(before.IndexOf(e)), "+"c))))
        Assert.Equal({3D, 3D}, {count, CDec(rows)})
    End Sub

    ''' <summary>
    ''' The dialogs work on their own rule list: a field change in a cancelled dialog leaves the
    ''' options' rules and field as they were.
    ''' </summary>
    <Fact>
    Public Sub CancelKeepsTheRules()
        Dim opt = Options()
        Rules(opt, "Layer", Sub(f)
                                ByField(f, "NAME", 1)
                                Ok(f)
                            End Sub)
        Rules(opt, "Layer", Sub(f)
                                ByField(f, "VAL", 2, 2)
                                DialogDriver.Click(f, "キャンセル")
                            End Sub)
        Assert.Equal("NAME", opt.optionValue.currentFieldName)
        Assert.Equal(4, opt.optionValue.shapeLayerExp.Count)
        Assert.Equal("NAME＝lot", opt.optionValue.shapeLayerExp(0).GetExpString())
    End Sub

    ''' <summary>Saved options whose shape layer had no name open the layer dialog, and OK keeps it.</summary>
    <Fact>
    Public Sub SavedLayerWithoutName()
        Call New ShapeLoadOption().SaveSettings()
        Dim opt = Options()
        Assert.True(opt.optionValue.LoadSettings())
        Rules(opt, "Layer", AddressOf Ok)
        Assert.Equal({"1", ""}, {opt.optionValue.shapeLayerMode.ToString(), opt.optionValue.shapeLayerProperty.layername})
    End Sub

    ''' <summary>Without a .dbf only one layer or colour can be chosen.</summary>
    <Fact>
    Public Sub WithoutDbfOnlySingleMode()
        File.Delete(Path.ChangeExtension(m_file, "dbf"))
        Dim opt = Options()
        Dim byField As Boolean = True
        For Each which As String In {"Layer", "Color"}
            Rules(opt, which, Sub(f)
                                  byField = byField And DialogDriver.AllControls(f).OfType(Of RadioButton).First(Function(r) r.Name Like "m_Radio[LC]*2").Enabled
                                  Ok(f)
                              End Sub)
        Next
        Assert.False(byField)
        Assert.Equal({1, 1}, {opt.optionValue.shapeLayerMode, opt.optionValue.shapeColorMode})
    End Sub

    ''' <summary>
    ''' PDS2A with range rules on VAL for layer and colour: each shape is drawn on the layer and in
    ''' the colour of its first matching rule; the shape without a value matches none.
    ''' </summary>
    <Fact>
    Public Sub Pds2aDrawsByRangeRules()
        Dim messages = Answer(
            Sub() Call New NorroTecCommands().PDS2ACommand(),
            Sub(f)
                DialogDriver.Find(Of CheckBox)(f, "m_CBoxLoadAttrib").Checked = False
                Btn(f, "m_BtnPath").PerformClick()
                CallPrivate(f, "BtnShapeLayer_Click", Nothing, EventArgs.Empty)
                CallPrivate(f, "BtnShapeColor_Click", Nothing, EventArgs.Empty)
                Btn(f, "OK_Button").PerformClick()
            End Sub,
            Sub(f)
                DialogDriver.Find(Of TextBox)(f, "txtFileName").Text = m_file
                Ok(f)
            End Sub,
            Sub(f)
                ByField(f, "VAL", 2, 2)
                Ok(f)
            End Sub,
            Sub(f)
                ByField(f, "VAL", 2, 2)
                Pick(f, 1, "m_BtnEditMethod")
                Ok(f)
            End Sub,
            Sub(f)
                DialogDriver.Find(Of NumericUpDown)(f, "m_SpinLowValue").Value = 12
                Ok(f)
            End Sub)
        Assert.Empty(messages)

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim shapes As New List(Of Polyline2d)
            For Each btrId As ObjectId In CType(tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTable)
                For Each id As ObjectId In CType(tr.GetObject(btrId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTableRecord)
                    Dim p = TryCast(tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Polyline2d)
                    If p IsNot Nothing Then shapes.Add(p)
                Next
            Next
            Dim sorted = shapes.OrderBy(Function(p) p.GeometricExtents.MinPoint.X).ToList()
            Assert.Equal({0.0, 20, 40, 60}, sorted.Select(Function(p) p.GeometricExtents.MinPoint.X))
            Assert.Equal({"5≦VAL＜53", "5≦VAL＜53", "53≦VAL＜101", "0"}, sorted.Select(Function(p) p.Layer))
            ' The colour rules are 5-53 in ACI 1 and, edited, 12-101 in ACI 2: 12 takes the first.
            Assert.Equal({1, 1, 2, 256}, sorted.Select(Function(p) p.ColorIndex))
        End Using
    End Sub

End Class
