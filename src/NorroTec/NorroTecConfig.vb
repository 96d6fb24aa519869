' Holds the add-in's persisted UI settings and moves them to and from the registry. These are the
' toolbar dock status and floating row count, the saved toolbar and form positions, and the shape
' layer load option. RegLoad and RegSave handle the dock status and row count themselves under
' IDS_REG_KEY. They hand the other objects their own load or save calls, tagging the two positions
' "toolbar" and "form". Loading replaces a field only when a stored value exists; otherwise the
' field keeps its initial value (floating toolbar, zero rows).
Imports System.Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports norroTec.SYVAVIA.WelviDorlib
Imports norroTec.SYVAVIA.Acadlib

Namespace NorroTec

#Region "NorroTec _Config"

Public Class NorroTecConfig
    Private m_loadOption As New ShapeLoadOption   'Document mode レイヤ読込オプション

    'Toolbar
    Private m_toolbarDockStatus As Autodesk.AutoCAD.Interop.Common.AcToolbarDockStatus = Autodesk.AutoCAD.Interop.Common.AcToolbarDockStatus.acToolbarFloating
    Private m_toolbarFloatingRows As Integer = 0
    Private m_toolbarPos As New FormPosition
    Private m_formPos As New FormPosition

    Public Property loadOption() As _
           ShapeLoadOption
        Get
            loadOption = m_loadOption
        End Get
        Set(ByVal Value As ShapeLoadOption)
            m_loadOption = Value
        End Set
    End Property

    Public Property dockStatus() As _
           Autodesk.AutoCAD.Interop.Common.AcToolbarDockStatus
        Get
            dockStatus = m_toolbarDockStatus
        End Get
        Set(ByVal Value As Autodesk.AutoCAD.Interop.Common.AcToolbarDockStatus)
            m_toolbarDockStatus = Value
        End Set
    End Property

    Public Property floatingRows() As Integer
        Get
            floatingRows = m_toolbarFloatingRows
        End Get
        Set(ByVal Value As Integer)
            m_toolbarFloatingRows = Value
        End Set
    End Property

    Public Property toolbarPosition() As FormPosition
        Get
            toolbarPosition = m_toolbarPos
        End Get
        Set(ByVal value As FormPosition)
            m_toolbarPos = value
        End Set
    End Property

    Public Property formPosition() As FormPosition
        Get
            formPosition = m_formPos
        End Get
        Set(ByVal Value As FormPosition)
            m_formPos = Value
        End Set
    End Property

#Region "Methods"
    ' For Registry only
    Public Sub RegLoad()
        Dim szValue As String

        Try
            ' A missing value yields Nothing and is skipped. A non-numeric string makes
            ' Convert.ToInt32 throw, which jumps to the handler and skips every later step,
            ' including the load option and both positions.
            szValue = My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_DOCKSTATUS, Nothing)
            If Not String.IsNullOrEmpty(szValue) Then
                ' The integer is assigned to the enum property through implicit conversion,
                ' matching the integer text that RegSave writes.
                dockStatus = System.Convert.ToInt32(szValue)
            End If

            szValue = My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_FLOATROWS, Nothing)
            If Not String.IsNullOrEmpty(szValue) Then
                Me.floatingRows = System.Convert.ToInt32(szValue)
            End If

            ' Load Document mode Layer Enable/Disable Setting
            m_loadOption.LoadSettings()

            ' Toolbar Position
            toolbarPosition.RegLoad("toolbar")
            ' Form Position
            formPosition.RegLoad("form")
        Catch ex As System.Exception
            ' Any exception is shown in a message box and swallowed, and settings loaded before
            ' the failure stay in place.
            ErrMsgBox("RegLoad", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
        End Try

    End Sub

    ' For Registry only
    Public Sub RegSave()
        Try
            ' Both numbers are written as decimal strings, the form that RegLoad parses back with
            ' Convert.ToInt32.
            My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_DOCKSTATUS, System.Convert.ToInt32(m_toolbarDockStatus).ToString)
            My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, My.Resources.IDS_REG_ENTRY_FLOATROWS, m_toolbarFloatingRows.ToString)

            ' Save Document mode Layer Enable/Disable Setting
            m_loadOption.SaveSettings()

            ' Toolbar Position
            toolbarPosition.RegSave("toolbar")
            ' Form Position
            formPosition.RegSave("form")
        Catch ex As System.Exception
            ' As in RegLoad, a failure partway leaves the earlier values written and the rest
            ' unsaved.
            ErrMsgBox("RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
        End Try

    End Sub

#End Region

End Class

#End Region

End Namespace
