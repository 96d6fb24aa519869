''' <summary>
''' Answers modal dialogs the way a person would. While it is in use, a WinForms timer looks at
''' the open forms (message boxes included) and hands each new one to the test's handler, which
''' sets controls and clicks a button; the handler returns False to be asked again on a later
''' tick. A form still open after the time limit is closed, so a test fails instead of hanging.
''' Use it around the call that shows the dialog: Using New DialogDriver(AddressOf handler) … End Using.
''' </summary>
Public Class DialogDriver
    Implements IDisposable

    Private ReadOnly m_timer As New Timer With {.Interval = 100}
    Private ReadOnly m_handler As Func(Of Form, Boolean)
    Private ReadOnly m_done As New HashSet(Of Form)
    Private ReadOnly m_seen As New HashSet(Of Form)
    Private ReadOnly m_deadline As DateTime
    Private m_busy As Boolean

    ''' <summary>Texts of the message boxes seen, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(ByVal handler As Func(Of Form, Boolean), Optional ByVal seconds As Integer = 30)
        m_handler = handler
        m_deadline = DateTime.Now.AddSeconds(seconds)
        AddHandler m_timer.Tick, AddressOf OnTick
        m_timer.Start()
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        If m_busy Then Return
        m_busy = True
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If m_done.Contains(f) OrElse Not f.Visible Then Continue For
                If m_seen.Add(f) AndAlso IsMessageBox(f) Then Messages.Add(MessageText(f))
                If DateTime.Now > m_deadline Then
                    f.Close()
                ElseIf m_handler(f) Then
                    m_done.Add(f)
                End If
            Next
        Finally
            m_busy = False
        End Try
    End Sub

    Public Shared Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>The text a message box shows.</summary>
    Public Shared Function MessageText(ByVal f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi IsNot Nothing Then Return CStr(fi.GetValue(f))
        Return f.Text
    End Function

    ''' <summary>Clicks the button whose text is one of the given ones (e.g. "OK", "Yes", "No").</summary>
    Public Shared Function Click(ByVal f As Form, ParamArray texts As String()) As Boolean
        For Each b As Button In AllControls(f).OfType(Of Button)()
            If texts.Any(Function(t) b.Text.Replace("&", "").Equals(t, StringComparison.OrdinalIgnoreCase)) Then
                b.PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>A control of the form, found by name at any depth.</summary>
    Public Shared Function Find(Of T As Control)(ByVal f As Control, ByVal name As String) As T
        Return AllControls(f).OfType(Of T)().First(Function(c) c.Name = name)
    End Function

    Public Shared Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each cc In AllControls(c)
                Yield cc
            Next
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class
