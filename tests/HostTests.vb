Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Microsoft.Win32
Imports norroTec.SYVAVIA.NorroTec
Imports norroTec.SYVAVIA.NorroTec.Shapelib
Imports R = norroTec.SYVAVIA.My.Resources.Resources

''' <summary>
''' The host's part: loading the plug-in (menu, toolbar, registry), closing the drawing, unloading,
''' the PDLISTDBFHEADER command, and the host program itself.
''' </summary>
Public Class HostTests

    ''' <summary>
    ''' Each test object gets its own folder from NewFolder; only the DBF-header tests write
    ''' shapefiles into it.
    ''' </summary>
    Private ReadOnly m_dir As String = NewFolder()
    ''' <summary>
    ''' The plug-in's popup menu and toolbar are looked up in the running application's "ACAD" menu
    ''' group, so each test sees what earlier Initialize calls left there.
    ''' </summary>
    Private ReadOnly m_group As AcadMenuGroup = CType(Application.AcadApplication, AcadApplication).MenuGroups.Item("ACAD")

    Public Sub New()
        ' Passing False means a missing key is not an error. Each test starts without saved
        ' toolbar state, which LoadRegistersAppMenuAndToolbar needs for its floating-at-(0, 0)
        ' expectation.
        Registry.CurrentUser.DeleteSubKeyTree(R.IDS_REG_KEY2, False)
        ' Gives the test an active document, which the closing tests discard through
        ' MdiActiveDocument.
        Application.DocumentManager.Add("Drawing1.dwg")
        ' The menu group lives as long as the process: undo a hidden toolbar left by another test.
        If Bar() IsNot Nothing Then Bar().Visible = True
    End Sub

    Private Function Bar() As AcadToolbar
        ' The lookup is by caption, and the constructor treats Nothing as no toolbar yet.
        Return m_group.Toolbars.Item(R.IDS_TOOLBAR_CAPTION)
    End Function

    ''' <summary>Dock status, rows, left and top of the plug-in's toolbar.</summary>
    Private Function BarState() As Integer()
        Dim t As AcadToolbar = Bar()
        ' The order dock, rows, left, top matches the Integer arrays the tests compare against;
        ' DockStatus is stored as its enum's integer value.
        Return {t.DockStatus, t.FloatingRows, t.left, t.top}
    End Function

    ''' <summary>The same values as Terminate saved them in the registry.</summary>
    Private Shared Function SavedState() As Object()
        ' The names mirror Save: dock status and rows are unprefixed, while left, top, width and
        ' height carry the "toolbar" prefix. Registry.GetValue gives Nothing for a missing value.
        ' Values written as Integer come back as Integer, so they compare equal to the CInt items
        ' in the tests' Object arrays.
        Return {R.IDS_REG_ENTRY_DOCKSTATUS, R.IDS_REG_ENTRY_FLOATROWS, "toolbar" & R.IDS_REG_ENTRY_LEFT, "toolbar" & R.IDS_REG_ENTRY_TOP,
                "toolbar" & R.IDS_REG_ENTRY_WIDTH, "toolbar" & R.IDS_REG_ENTRY_HEIGHT}.Select(Function(n) Registry.GetValue(R.IDS_REG_KEY, n, Nothing)).ToArray()
    End Function

    ''' <summary>
    ''' Writes the six values Terminate would save, so Initialize's restore path can be tested
    ''' without an earlier session.
    ''' </summary>
    Private Shared Sub Save(ByVal dock As Integer, ByVal rows As Integer, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        Registry.SetValue(R.IDS_REG_KEY, R.IDS_REG_ENTRY_DOCKSTATUS, dock)
        Registry.SetValue(R.IDS_REG_KEY, R.IDS_REG_ENTRY_FLOATROWS, rows)
        Registry.SetValue(R.IDS_REG_KEY, "toolbar" & R.IDS_REG_ENTRY_LEFT, left)
        Registry.SetValue(R.IDS_REG_KEY, "toolbar" & R.IDS_REG_ENTRY_TOP, top)
        Registry.SetValue(R.IDS_REG_KEY, "toolbar" & R.IDS_REG_ENTRY_WIDTH, width)
        Registry.SetValue(R.IDS_REG_KEY, "toolbar" & R.IDS_REG_ENTRY_HEIGHT, height)
    End Sub

    ''' <summary>Runs the plug-in's code, answering any message box, and checks none was shown.</summary>
    Private Shared Sub NoMessage(ByVal action As Action)
        ' The driver clicks OK on any window, so a message box cannot block the test. Its Messages
        ' are checked inside the Using, before the driver is disposed.
        Using d As New DialogDriver(Function(f) DialogDriver.Click(f, "OK"))
            action()
            Assert.Empty(d.Messages)
        End Using
    End Sub

    ''' <summary>Runs the action and returns what it wrote to the command line.</summary>
    Private Shared Function Prompted(ByVal action As Action) As String
        Dim saved As TextWriter = Console.Out
        Dim sw As New StringWriter()
        ' Restoring in Finally keeps a failing action from leaving Console redirected for later
        ' tests.
        Console.SetOut(sw)
        Try
            action()
        Finally
            Console.SetOut(saved)
        End Try
        Return sw.ToString()
    End Function

    ''' <summary>PDS2A on a file chosen before: the options dialog offers it, and OK loads it.</summary>
    Private Shared Sub RunPds2a(ByVal cmds As NorroTecCommands, ByVal shp As String)
        ' Stores the file both as the current choice and in the recent list, so the dialog opens
        ' with it already selected and no Browse step is needed.
        Dim lo As New ShapeLoadOption With {.shpfilename = shp}
        lo.mru.Add(shp)
        lo.SaveSettings()
        ' OK is clicked on every window, so the options dialog and any message box are answered.
        ' The command-line output is discarded, because callers check only the command they run
        ' afterwards.
        Using New DialogDriver(Function(f) DialogDriver.Click(f, "OK"))
            Prompted(AddressOf cmds.PDS2ACommand)
        End Using
    End Sub

    <Fact>
    Public Sub LoadRegistersAppMenuAndToolbar()
        Dim app As New NorroTecApp
        ' A message box during loading would make this test fail.
        NoMessage(AddressOf app.Initialize)

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Assert.True(CType(tr.GetObject(db.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), RegAppTable).Has(R.IDS_APPNAME_ACAD))
        End Using
        ' Chr(3) is Ctrl+C; two of them before the command form the usual AutoCAD macro prefix
        ' that cancels any running command first.
        Dim macro As String = Chr(3) & Chr(3) & "_PDS2A "
        ' The plug-in's menu is expected to be the last one in the group, the one Initialize
        ' appended.
        Dim menu As AcadPopupMenu = m_group.Menus.Item(m_group.Menus.Count - 1)
        Assert.Equal({R.IDS_MENU_TITLE, R.IDS_MENU_PDS2A, macro, R.IDS_HELPSTRING_PDS2A},
                     {menu.Name, menu.Item(0).Label, menu.Item(0).Macro, menu.Item(0).HelpString})
        Assert.True(menu.OnMenuBar)
        Dim button As AcadToolbarItem = Bar().Item(0)
        ' Both toolbar icons are expected in the folder of the plug-in assembly.
        Dim dir As String = Path.GetDirectoryName(GetType(NorroTecApp).Assembly.Location)
        Assert.Equal({R.IDS_TOOLTIP_PDS2A, R.IDS_HELPSTRING_PDS2A, macro, Path.Combine(dir, "open16.bmp"), Path.Combine(dir, "open32.bmp")},
                     {button.Name, button.HelpString, button.Macro, button.SmallIconName, button.LargeIconName})
        ' Nothing saved yet: the toolbar floats at (0, 0).
        Assert.Equal({CInt(AcToolbarDockStatus.acToolbarFloating), 1, 0, 0}, BarState())
    End Sub

    <Fact>
    Public Sub LoadRestoresFloatingOrDockedToolbarFromRegistry()
        ' A floating state with 2 rows at (40, 30); the saved width and height of 56 are written
        ' too, but only dock, rows and position are compared.
        Save(AcToolbarDockStatus.acToolbarFloating, 2, 40, 30, 56, 56)
        NoMessage(AddressOf New NorroTecApp().Initialize)
        Assert.Equal({CInt(AcToolbarDockStatus.acToolbarFloating), 2, 40, 30}, BarState())

        ' For a docked toolbar only the dock side and position are compared; rows are not checked.
        Save(AcToolbarDockStatus.acToolbarDockBottom, 1, 5, 600, 0, 0)
        NoMessage(AddressOf New NorroTecApp().Initialize)
        Assert.Equal({CInt(AcToolbarDockStatus.acToolbarDockBottom), 5, 600}, {CInt(Bar().DockStatus), Bar().left, Bar().top})

        ' A size never saved (-1) leaves the toolbar where it is.
        Registry.CurrentUser.DeleteSubKeyTree(R.IDS_REG_KEY2)
        Registry.SetValue(R.IDS_REG_KEY, R.IDS_REG_ENTRY_DOCKSTATUS, CInt(AcToolbarDockStatus.acToolbarDockLeft))
        ' The expected values are the ones the previous Initialize set, not any saved value.
        NoMessage(AddressOf New NorroTecApp().Initialize)
        Assert.Equal({CInt(AcToolbarDockStatus.acToolbarDockBottom), 5, 600}, {CInt(Bar().DockStatus), Bar().left, Bar().top})
    End Sub

    <Fact>
    Public Sub ClosingDrawingCapturesToolbarAndHiddenOneHasNoSize()
        Dim app As New NorroTecApp
        NoMessage(AddressOf app.Initialize)
        ' Docks right at (900, 100); the size read here is the one expected in the registry later.
        Bar().Dock(AcToolbarDockStatus.acToolbarDockRight)
        Bar().left = 900
        Bar().top = 100
        Dim size As Integer() = {Bar().Width, Bar().Height}
        ' Closing the drawing captures the toolbar state. The Float call that follows changes the
        ' toolbar, yet Terminate still saves the docked values taken at close.
        NoMessage(AddressOf Application.DocumentManager.MdiActiveDocument.CloseAndDiscard)
        ' Float takes top, left and rows, as the next test's numbers show.
        Bar().Float(1, 2, 3)
        NoMessage(AddressOf app.Terminate)
        Assert.Equal(New Object() {CInt(AcToolbarDockStatus.acToolbarDockRight), 1, 900, 100, size(0), size(1)}, SavedState())

        ' A second drawing is needed because the first was closed.
        Application.DocumentManager.Add("Drawing2.dwg")
        Bar().Visible = False
        NoMessage(AddressOf Application.DocumentManager.MdiActiveDocument.CloseAndDiscard)
        NoMessage(AddressOf app.Terminate)
        ' The saved dock side and position still read right, 900 and 100, although the toolbar was
        ' floated before it was hidden. Only width and height change, to 0.
        Assert.Equal(New Object() {CInt(AcToolbarDockStatus.acToolbarDockRight), 1, 900, 100, 0, 0}, SavedState())
    End Sub

    <Fact>
    Public Sub UnloadSavesToolbarAndNextLoadRestoresIt()
        Dim first As New NorroTecApp
        NoMessage(AddressOf first.Initialize)
        ' Float(120, 340, 2) means top 120, left 340 and 2 rows, so the reload below must give
        ' {floating, 2, 340, 120}.
        Bar().Float(120, 340, 2)
        NoMessage(AddressOf Application.DocumentManager.MdiActiveDocument.CloseAndDiscard)
        NoMessage(AddressOf first.Terminate)

        ' Docking moves the toolbar away from the saved state, so the assertion proves that the
        ' next Initialize restored it.
        Bar().Dock(AcToolbarDockStatus.acToolbarDockTop)
        Application.DocumentManager.Add("Drawing2.dwg")
        ' A new plug-in instance reads only what the first instance saved in the registry.
        NoMessage(AddressOf New NorroTecApp().Initialize)
        Assert.Equal({CInt(AcToolbarDockStatus.acToolbarFloating), 2, 340, 120}, BarState())
    End Sub

    <Fact>
    Public Sub ListDbfHeaderPrintsFieldsOfLoadedFile()
        Dim shp As String = Path.Combine(m_dir, "roads.shp")
        WriteShp(shp, ShapeType.SHPT_POINT, {New Double()()() {New Double()() {Pt(1, 2)}}})
        ' Three fields, one of each type (string, integer and double with 2 decimals), with one
        ' row matching the single point.
        WriteDbf(Path.ChangeExtension(shp, "dbf"),
                 {New Object() {"NAME", FieldType.FTString, 12, 0}, New Object() {"LANES", FieldType.FTInteger, 4, 0},
                  New Object() {"WIDTH", FieldType.FTDouble, 8, 2}},
                 {New Object() {"main", 2, 7.5}})
        Dim cmds As New NorroTecCommands
        ' Before any PDS2A the command prints only the not-loaded error, after a line break.
        Assert.Equal(vbCrLf & R.IDS_ERR_SHP_NOT_LOADED, Prompted(AddressOf cmds.PDLISTDBFHEADERCommand))

        RunPds2a(cmds, shp)
        ' The first line names the file by its base name, and the last three lines list the fields
        ' in DBF order, each ending with a space. The string field gives its size as a character
        ' count, the numeric fields as digits, and only the double adds its decimal count.
        Dim lines As String() = Prompted(AddressOf cmds.PDLISTDBFHEADERCommand).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("roads の属性タイトル情報", lines(0))
        Assert.Equal({"【NAME】：フィールド型(文字列型) 文字数(12) ", "【LANES】：フィールド型(整数型) 桁数(4) ",
                      "【WIDTH】：フィールド型(実数型) 桁数(8) 小数点以下桁数(2) "}, lines.Skip(lines.Length - 3))
    End Sub

    <Fact>
    Public Sub ListDbfHeaderNamesFileWithoutEntryInDrawing()
        Dim shp As String = Path.Combine(m_dir, "wells.shp")
        ' No DBF is written for this shapefile.
        WriteShp(shp, ShapeType.SHPT_POINT, {New Double()()() {New Double()() {Pt(1, 2)}}})
        Dim cmds As New NorroTecCommands
        RunPds2a(cmds, shp)
        ' As ShpWithoutDbfLoadsGeometryOnly shows, such a load adds no "__DBFTAG_" entry to the
        ' drawing. The command reports this using the file's base name, "wells".
        Assert.Equal(vbCrLf & String.Format(R.IDS_ERR_NOD_NOTHING_DWG, "wells"), Prompted(AddressOf cmds.PDLISTDBFHEADERCommand))
    End Sub

    <Fact>
    Public Sub HostProgramRunsTypedCommands()
        ' Starts the host under mono from the test output folder with the plug-in DLL as its
        ' argument. Input is piped in so commands can be typed, and output is read as UTF-8
        ' because the resource texts are Japanese.
        Dim psi As New ProcessStartInfo("mono", "Host.exe norroTecSYVAVIA.dll") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False, .RedirectStandardInput = True,
            .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Dim output As String
        Using p As Process = Process.Start(psi)
            ' The commands are a lowercase PDLISTDBFHEADER, an unknown name, LIST and QUIT.
            ' Closing input after them gives the host nothing more to read.
            p.StandardInput.Write("pdlistdbfheader" & vbLf & "NOSUCH" & vbLf & "LIST" & vbLf & "QUIT" & vbLf)
            p.StandardInput.Close()
            ' A message box left open would keep the host waiting: stop it after a minute.
            Dim exited As Boolean = p.WaitForExit(60000)
            If Not exited Then p.Kill()
            ' Output is read after the process has exited or been killed, and is passed as the
            ' message of the exit assertion so that a timeout shows what the host printed.
            output = p.StandardOutput.ReadToEnd()
            Assert.True(exited, output)
            Assert.Equal(0, p.ExitCode)
        End Using
        ' The host echoes each command as typed, after "Command: ".
        Assert.Contains("Command: pdlistdbfheader", output)
        Assert.Contains(R.IDS_ERR_SHP_NOT_LOADED, output)
        Assert.Contains("Unknown command ""NOSUCH"".", output)
        ' LIST reports the host's own empty drawing.
        Assert.Contains("Drawing Drawing1.dwg: 0 entities in model space", output)
        ' No line of the host's output may contain "failed".
        Assert.DoesNotContain("failed", output)
    End Sub

End Class
