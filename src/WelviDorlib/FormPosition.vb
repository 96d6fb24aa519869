' Keeps a form's size and screen position and moves them to and from the current user's registry.
' The four integer properties write single fields of the stored Size and Point, so they stay in
' step with size and position. RegSave writes four named values built from a caller identifier
' plus a resource suffix, and RegLoad reads those same names back, so both need the same
' identifier.
Imports Microsoft.Win32

Namespace WelviDorlib
    'IDENTIFIER:    FormPosition
    'Description:   store position and size of before form
    Public Class FormPosition
        Private m_oSize As System.Drawing.Size
        Private m_oPosition As System.Drawing.Point

        Public Property size() As System.Drawing.Size
            Get
                Return (m_oSize)
            End Get
            Set(ByVal value As System.Drawing.Size)
                m_oSize = value
            End Set
        End Property
        Public Property width() As Integer
            Get
                Return (m_oSize.Width)
            End Get
            Set(ByVal value As Integer)
                ' Assigning into m_oSize.Width works because m_oSize is a field; the Size copy
                ' returned by the size property would not keep the change.
                m_oSize.Width = value
            End Set
        End Property
        Public Property height() As Integer
            Get
                Return (m_oSize.Height)
            End Get
            Set(ByVal value As Integer)
                m_oSize.Height = value
            End Set
        End Property
        Public Property position() As System.Drawing.Point
            Get
                Return (m_oPosition)
            End Get
            Set(ByVal value As System.Drawing.Point)
                m_oPosition = value
            End Set
        End Property
        Public Property left() As Integer
            Get
                Return (m_oPosition.X)
            End Get
            Set(ByVal value As Integer)
                m_oPosition.X = value
            End Set
        End Property
        Public Property top() As Integer
            Get
                Return (m_oPosition.Y)
            End Get
            Set(ByVal value As Integer)
                m_oPosition.Y = value
            End Set
        End Property
        ''' <summary>
        ''' If the key named by IDS_REG_KEY2 is missing, every property stays unchanged; otherwise
        ''' all four values are read from IDS_REG_KEY under names such as identifier "Main" followed
        ''' by each suffix.
        ''' </summary>
        Public Sub RegLoad(ByVal szIdentifier As String)
            Try
                'registry available?
                Dim keyTest As RegistryKey = Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                If keyTest Is Nothing Then
                    Exit Sub
                End If
                keyTest.Close()

                Dim szEntry As String
                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_WIDTH
                ' A value name that is absent returns the default -1, which is then stored in the
                ' property.
                width = CType(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, szEntry, -1), Integer)


                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_HEIGHT
                height = CType(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, szEntry, -1), Integer)

                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_LEFT
                left = CType(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, szEntry, -1), Integer)

                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_TOP
                top = CType(My.Computer.Registry.GetValue(My.Resources.IDS_REG_KEY, szEntry, -1), Integer)
            Catch ex As Exception
                ' A failure, such as a value that cannot convert to Integer, is only shown in a
                ' message box, and properties set before it keep their new values.
                ErrMsgBox("FormPosition.RegLoad", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
            Finally
                ' Runs on every exit, the early Exit Sub included.
                Registry.CurrentUser.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Registry.SetValue creates the key when it does not exist yet, and each Integer is stored
        ''' as a DWORD.
        ''' </summary>
        Public Sub RegSave(ByVal szIdentifier As String)
            Try
                Dim szEntry As String
                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_WIDTH
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, szEntry, width)

                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_HEIGHT
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, szEntry, height)

                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_LEFT
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, szEntry, left)

                szEntry = szIdentifier + My.Resources.IDS_REG_ENTRY_TOP
                My.Computer.Registry.SetValue(My.Resources.IDS_REG_KEY, szEntry, top)
            Catch ex As Exception
                ' A failed write is not rethrown: values written before it stay in the registry
                ' and later ones are skipped.
                ErrMsgBox("FormPosition.RegSave", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK)
            End Try
        End Sub

    End Class

End Namespace
