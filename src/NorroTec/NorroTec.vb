' Adds a shape-file import command to AutoCAD and lists the attribute field layout that an import
' stored in the drawing. When the extension loads, NorroTecApp registers an application name and
' adds a menu item and a toolbar button, both running the PDS2A macro. It then places the toolbar
' using dock status, floating rows and position read from the registry. Each time a document is
' destroyed, its toolbar state is copied into fields, and Terminate writes those fields back.
' NorroTecCommands keeps the last imported file name and a loaded flag, which PDS2A sets and
' PDLISTDBFHEADER needs before it will read the named objects dictionary.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports System.IO
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Namespace NorroTec
    Public Class NorroTecApp
        Implements Autodesk.AutoCAD.Runtime.IExtensionApplication


        ''' <summary>
        ''' Toolbar state shared by Initialize, OnDocDestroyed and Terminate. The defaults
        ''' (floating, zero rows) stay in use when no saved registry key exists.
        ''' </summary>
        Private m_toolbarPos As New WelviDorlib.FormPosition
        Private m_toolbarDockStatus As AcToolbarDockStatus = AcToolbarDockStatus.acToolbarFloating
        Private m_toolbarFloatingRows As Integer = 0

        '=========================================================================
        '　MenuGroup名を受け取り、MenuGroupを返す
        '=========================================================================
        Private Function GetMenuGroup(ByVal szName As String) As AcadMenuGroup

            ' Returns Nothing with a message when no menu group is loaded. Otherwise it looks up
            ' the group by name and falls back to the group at index 0 when the lookup gives
            ' Nothing.
            Dim mgs As AcadMenuGroups
            mgs = Application.AcadApplication.MenuGroups
            If (mgs.Count = 0) Then
                MsgBox("Error:MenuGroup not found. Please Load Acad menu.")
                Return Nothing
            End If
            Dim mg As AcadMenuGroup
            mg = mgs.Item(szName)
            If IsNothing(mg) = True Then
                '名前の指定がなければ最初のMenuGroupを返す
                mg = mgs.Item(0)
            End If
            Return mg
        End Function

        '*************************************************************
        '　初期化処理
        '*************************************************************
        Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
            Try
                ' ツールバーの状態を復帰
                m_toolbarPos.RegLoad("toolbar")
                ' Opening the IDS_REG_KEY2 subkey under the current user only tests that saved
                ' settings exist; the key is closed at once and the values are read by full path
                ' from IDS_REG_KEY.
                Dim keyTest As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                If keyTest IsNot Nothing Then
                    keyTest.Close()
                    ' GetValue returns the floating default when the entry is missing, and the
                    ' stored integer is cast back to the dock enum.
                    m_toolbarDockStatus = CType(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_DOCKSTATUS, AcToolbarDockStatus.acToolbarFloating), AcToolbarDockStatus)
                    m_toolbarFloatingRows = CType(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_FLOATROWS, 0), Integer)
                End If
                'AppnameをRegistryに登録
                Dim AppName As String = My.Resources.IDS_APPNAME_ACAD
                ' Registers the application name taken from resources in AutoCAD's application
                ' table.
                Acadlib.AcadApi.RegApp(AppName)
                'ツールバーの作成
                Dim MenuGroup As AcadMenuGroup
                Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                Dim modules As System.Reflection.Module() = assembly.GetModules()
                If modules.Length = 0 Then
                    MsgBox("Error:No Module")
                    Return
                End If
                ' The folder of the first loaded module is the assembly's own folder, and the
                ' toolbar bitmaps are looked up there.
                Dim module1 As System.Reflection.Module = modules(0)
                Dim fullName As String = module1.FullyQualifiedName
                Dim baseDirectory As String = Path.GetDirectoryName(fullName) 'c:/xxx/appdir

                ' All menus and toolbars are attached to the "ACAD" group; without one, setup
                ' stops before any UI is created and the document handler is never hooked.
                MenuGroup = GetMenuGroup("ACAD")
                If IsNothing(MenuGroup) Then
                    MsgBox("Error:MenuGroup not found. Please Load Acad menu.")
                    Return
                End If
                'cmdstring:=(ObjectARX .net Class--Comand-Name)
                Dim cmdstring As String = Acadlib.AcadApi.CreateAcadCommandMacro(My.Resources.IDS_COMMAND_PDS2A)
                'create popup menu
                Dim pmenu As AcadPopupMenu = MenuGroup.Menus.Add(My.Resources.IDS_MENU_TITLE) 'menu Caption
                ' The index one past the current item count puts the PDS2A item after any items
                ' the menu already has; the same macro string drives the toolbar button below.
                Dim pmenuItem As AcadPopupMenuItem = pmenu.AddMenuItem(pmenu.Count + 1, My.Resources.IDS_MENU_PDS2A, cmdstring)
                pmenuItem.HelpString = My.Resources.IDS_HELPSTRING_PDS2A
                'Insert the pmenu just before the Help pmenu.
                pmenu.InsertInMenuBar(99)
                ' Bitmap-files
                Dim bitmap1 As String = Path.Combine(baseDirectory, ("open16.bmp"))
                Dim bitmap2 As String = Path.Combine(baseDirectory, ("open32.bmp"))
                ' toolbar
                Dim toolbar As AcadToolbar = MenuGroup.Toolbars.Add(My.Resources.IDS_TOOLBAR_CAPTION)
                Dim tbButton As AcadToolbarItem
                tbButton = toolbar.AddToolbarButton(0, My.Resources.IDS_TOOLTIP_PDS2A, My.Resources.IDS_HELPSTRING_PDS2A, cmdstring, System.Reflection.Missing.Value)
                ' The first path is the small (16-pixel) image and the second the large (32-pixel)
                ' one; both must sit beside the assembly.
                tbButton.SetBitmaps(bitmap1, bitmap2)
                ' restore toolbar-position
                If 0 <= m_toolbarPos.width And 0 <= m_toolbarPos.height Then
                    If m_toolbarDockStatus = AcToolbarDockStatus.acToolbarFloating Then
                        ' A floating toolbar is placed by its top/left corner and the saved number
                        ' of rows.
                        toolbar.Float(m_toolbarPos.top, m_toolbarPos.left, m_toolbarFloatingRows)
                    Else
                        ' For a docked toolbar the saved left/top are set first, and then Dock
                        ' applies the saved side.
                        toolbar.left = (m_toolbarPos.left)
                        toolbar.top = (m_toolbarPos.top)
                        toolbar.Dock(m_toolbarDockStatus)
                    End If
                End If
                ' add eventhandler for 図面破棄
                Dim docMgr As DocumentCollection = Application.DocumentManager
                ' Terminate saves only the fields, so the state captured by this handler on each
                ' destroyed document is what persists.
                AddHandler docMgr.DocumentDestroyed, AddressOf OnDocDestroyed
            Catch ex As System.Exception
                ' Any failure above ends setup at that step, so the steps after it (toolbar,
                ' placement, event hook) do not run.
                WelviDorlib.ErrMsgBox("Initialize", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Error, MessageBoxButtons.OK)
            Finally
                My.Computer.Registry.CurrentUser.Close()
            End Try
        End Sub

        '*************************************************************
        '　図面破棄イベントハンドラ
        '*************************************************************
        '''' <summary>
        '''' 図面が破棄されたときのイベントハンドラ
        '''' </summary>
        Public Sub OnDocDestroyed(ByVal sender As Object, ByVal e As DocumentDestroyedEventArgs)
            Try
                ' Get menu-group
                Dim MenuGroup As AcadMenuGroup
                ' The toolbar is found again by its caption in the same "ACAD" group that
                ' Initialize used.
                MenuGroup = GetMenuGroup("ACAD")
                If IsNothing(MenuGroup) Then
                    MsgBox("Error:MenuGroup not found. Please Load Acad menu.")
                    Return
                End If
                'Get Toolbar
                Dim toolbar As AcadToolbar = MenuGroup.Toolbars.Item(My.Resources.IDS_TOOLBAR_CAPTION)
                If IsNothing(toolbar) Then
                    Exit Sub
                End If
                ' A visible toolbar has its dock status, rows and metrics captured; a hidden one
                ' gets width and height zeroed, and Terminate saves these zeros too.
                If toolbar.Visible Then
                    m_toolbarDockStatus = toolbar.DockStatus
                    m_toolbarFloatingRows = toolbar.FloatingRows
                    m_toolbarPos.height = toolbar.Height
                    m_toolbarPos.width = toolbar.Width
                    m_toolbarPos.left = toolbar.left
                    m_toolbarPos.top = toolbar.top
                Else
                    m_toolbarPos.height = 0
                    m_toolbarPos.width = 0
                End If
            Catch ex As System.Exception
                WelviDorlib.ErrMsgBox("DocDestroyed", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Warning, MessageBoxButtons.OK)
            End Try
        End Sub

        '*************************************************************
        '　終了処理
        '*************************************************************
        Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
            Try
                ' save toolbar-status
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_DOCKSTATUS, CType(m_toolbarDockStatus, Integer))
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_FLOATROWS, m_toolbarFloatingRows)
                ' save toolbar-metrics
                m_toolbarPos.RegSave("toolbar")
            Catch ex As System.Exception
                Call WelviDorlib.ErrMsgBox("Terminate", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Error, MessageBoxButtons.OK)
            End Try
        End Sub

    End Class
    '*************************************************************
    '　NorroTecコマンドクラス
    '*************************************************************
    Public Class NorroTecCommands
        ''' <summary>
        ''' Full path of the last file chosen in PDS2A; PDLISTDBFHEADER builds its dictionary key
        ''' from it.
        ''' </summary>
        Private m_szSHPFilename As String   'SHPファイル名
        ''' <summary>
        ''' Set only by PDS2A: True after a successful read, False after a failed one.
        ''' </summary>
        Private m_bLoaded As Boolean = False 'ファイル読み込み済みフラグ

        Public ReadOnly Property shpfilename() As String
            Get
                Return m_szSHPFilename
            End Get
        End Property

        Public ReadOnly Property IsShpLoaded() As Boolean
            Get
                Return m_bLoaded
            End Get
        End Property

        '*************************************************************
        '　PDS2A コマンド
        '*************************************************************
        <CommandMethod("PDS2A")> _
        Public Sub PDS2ACommand()
            Try
                Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                'オプション指定
                Dim DlgLoad As New DlgShpLoadOption
                Dim lo As New ShapeLoadOption
                ' Saved options, when they load, pre-fill the dialog; otherwise the dialog keeps
                ' its own default option object.
                If lo.LoadSettings() Then
                    DlgLoad.optionValue = lo
                End If
                If DlgLoad.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    '読み込み元フルパス
                    m_szSHPFilename = DlgLoad.optionValue.shpfilename
                    lo = DlgLoad.optionValue
                    ' Saving the confirmed options lets the next PDS2A start with them.
                    lo.SaveSettings()
                Else
                    Exit Sub 'キャンセル
                End If

                Dim bResult As Boolean = False

                ' The attribute table is expected beside the shape file with the same base name,
                ' for example C:\data\roads.shp gives C:\data\roads.dbf.
                Dim szDbName As String = System.IO.Path.ChangeExtension(m_szSHPFilename, "dbf")
                ' When the .dbf exists, geometry and attributes are read together; otherwise only
                ' the shapes are read.
                If System.IO.File.Exists(szDbName) = True Then
                    bResult = WelviDorlib.ReadSHPandDBFFile(m_szSHPFilename, lo)
                Else
                    bResult = WelviDorlib.ReadSHPFile(m_szSHPFilename, lo)
                End If
                Dim szmsg As String
                If bResult Then
                    szmsg = vbCrLf & m_szSHPFilename & My.Resources.IDS_SHPFILE_LOADOK
                    m_bLoaded = True
                Else
                    ' A failed read prints the cancel prompt and clears the flag, so
                    ' PDLISTDBFHEADER refuses to run until a later import succeeds.
                    szmsg = vbCrLf & My.Resources.IDS_PROMPT_CANCEL
                    m_bLoaded = False
                End If
                ed.WriteMessage(szmsg)
                'ズームエクステント
                Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication = _
                    Application.AcadApplication
                ' The zoom runs whether or not the read succeeded. Zoom extents fits all drawing
                ' geometry, and scaling by 0.8 relative then zooms out so the geometry fills about
                ' 80% of the view.
                acadApp.ZoomExtents()
                acadApp.ZoomScaled(0.8, AcZoomScaleType.acZoomScaledRelative)

            Catch ex As System.Exception
                Call WelviDorlib.ErrMsgBox("PDS2ACommand", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Warning, MessageBoxButtons.OK)
            End Try
        End Sub

        '*************************************************************
        '　PDLISTDBFHEADER コマンド
        '*************************************************************
        <CommandMethod("PDLISTDBFHEADER")> _
        Public Sub PDLISTDBFHEADERCommand()
            ' Requires that the last PDS2A on this instance loaded its file; a failed load sets
            ' m_bLoaded back to False.
            If m_bLoaded = False Then
                Acadlib.AcadApi.AcadPrompt(vbCrLf & My.Resources.IDS_ERR_SHP_NOT_LOADED)
                Exit Sub
            End If
            'データの読み込み
            Dim szShpTitle As String = System.IO.Path.GetFileNameWithoutExtension(m_szSHPFilename)
            ' The import is expected to have stored its field layout under this key in the named
            ' objects dictionary, for example roads.shp gives "__DBFTAG_roads".
            Dim szDbfTagName As String = "__DBFTAG_" & szShpTitle
            Dim db As Database = HostApplicationServices.WorkingDatabase
            ' The transaction is started outside the Try, so the Finally can always dispose it.
            ' Disposing it without a commit ends it when an exception skips the Commit.
            Dim acTrans = db.TransactionManager.StartTransaction()
            Try
                ' Open the named objects dictionary for read
                Dim acNOD As DBDictionary = CType(acTrans.GetObject( _
                    db.NamedObjectsDictionaryId, OpenMode.ForRead), _
                    DBDictionary)
                If acNOD.Contains(szDbfTagName) Then
                    Dim szMsg As String
                    Acadlib.AcadApi.AcadPrompt(vbCrLf & szShpTitle & " の属性タイトル情報")
                    'dictionary of dbftitle
                    Dim DbfTitleObj As ObjectId = acNOD.GetAt(szDbfTagName)
                    Dim DbfTitle As DBDictionary = CType(acTrans.GetObject( _
                        DbfTitleObj, OpenMode.ForRead), DBDictionary)
                    ' Each DBDictionary entry under the tag stands for one attribute field, named
                    ' by its key; entries of other types are skipped.
                    For Each de As DBDictionaryEntry In DbfTitle
                        Dim ent As DBObject = acTrans.GetObject(de.Value, OpenMode.ForRead)
                        If TypeOf ent Is DBDictionary Then
                            szMsg = vbCrLf & "【" & de.Key & "】："
                            ' idx is reset once per field, not once per Xrecord. The typed values
                            ' of all Xrecords in that field's dictionary are numbered in one
                            ' sequence: 0 is the field type, 1 the width and 2 the decimals; later
                            ' values are ignored.
                            Dim idx As Integer = 0
                            Dim ft As Shapelib.FieldType
                            For Each xrec As DBDictionaryEntry In CType(ent, DBDictionary)
                                ent = acTrans.GetObject(xrec.Value, OpenMode.ForRead)

                                If TypeOf ent Is Xrecord Then
                                    Dim mX As Xrecord = CType(ent, Xrecord)
                                    Dim mRb As ResultBuffer = mX.Data
                                    If Not IsNothing(mRb) Then
                                        For Each mRv As TypedValue In mRb
                                            Select Case (idx)
                                                Case 0
                                                    ' The type read at position 0 is kept in ft so
                                                    ' positions 1 and 2 can choose their labels.
                                                    ft = CType(CType(mRv.Value, Integer), Shapelib.FieldType)
                                                    'タイプ名を表示
                                                    szMsg = szMsg & String.Format("フィールド型({0}) ", Shapelib.DBFFieldTypeName(ft))
                                                Case 1
                                                    ' For example, a string field with width 20 shows
                                                    ' 文字数(20). A double field with values 10 and 3 shows
                                                    ' 桁数(10) and 小数点以下桁数(3), and other field types show
                                                    ' no decimals.
                                                    If ft = Shapelib.FieldType.FTString Then
                                                        szMsg = szMsg & String.Format("文字数({0}) ", mRv.Value)
                                                    Else
                                                        szMsg = szMsg & String.Format("桁数({0}) ", mRv.Value)
                                                    End If
                                                Case 2
                                                    If ft = Shapelib.FieldType.FTDouble Then
                                                        szMsg = szMsg & String.Format("小数点以下桁数({0}) ", mRv.Value)
                                                    End If
                                            End Select
                                            idx = idx + 1
                                        Next
                                        ' Disposes the ResultBuffer returned by Data once all its
                                        ' values have been read.
                                        mRb.Dispose()
                                    End If
                                End If
                            Next
                            ' One line is printed per field after all of its values have been
                            ' gathered.
                            Acadlib.AcadApi.AcadPrompt(szMsg)
                        End If
                    Next
                Else
                    ' When the drawing holds no layout for this file, the shape title is formatted
                    ' into the resource message.
                    Acadlib.AcadApi.AcadPrompt(vbCrLf & String.Format(My.Resources.IDS_ERR_NOD_NOTHING_DWG, szShpTitle))
                End If
                ' Nothing was modified, so the commit only ends the read transaction normally.
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Call WelviDorlib.ErrMsgBox("PDLISTDBFHEADERCommand", ex.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Warning, MessageBoxButtons.OK)
            Catch ex As System.Exception
                Call WelviDorlib.ErrMsgBox("PDLISTDBFHEADERCommand", ex.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Warning, MessageBoxButtons.OK)
            Finally
                acTrans.Dispose()
            End Try

        End Sub

    End Class
End Namespace
