' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.ApplicationServices and
' Autodesk.AutoCAD.EditorInput. The application with its document manager, documents (each with
' a database and an editor that writes to the console), and the document-destroyed event.

Namespace Autodesk.AutoCAD.ApplicationServices

    ''' <summary>The host application: the document manager and the automation object.</summary>
    Public NotInheritable Class Application
        Private Shared ReadOnly s_docs As New DocumentCollection()
        Private Shared ReadOnly s_acadApp As New Interop.AcadApplication()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager() As DocumentCollection
            Get
                Return s_docs
            End Get
        End Property

        ''' <summary>The automation object, an Interop.AcadApplication (typed Object, as callers bind late).</summary>
        Public Shared ReadOnly Property AcadApplication() As Object
            Get
                Return s_acadApp
            End Get
        End Property
    End Class

    Public Class DocumentDestroyedEventArgs
        Inherits EventArgs

        Private ReadOnly m_fileName As String

        Public Sub New(ByVal fileName As String)
            m_fileName = fileName
        End Sub

        ''' <summary>The closed document's name.</summary>
        Public ReadOnly Property FileName() As String
            Get
                Return m_fileName
            End Get
        End Property
    End Class

    Public Delegate Sub DocumentDestroyedEventHandler(ByVal sender As Object, ByVal e As DocumentDestroyedEventArgs)

    ''' <summary>
    ''' The open documents. Add(name) opens a new document with an empty drawing and makes it
    ''' active; Document.CloseAndDiscard closes one and raises DocumentDestroyed.
    ''' </summary>
    Public NotInheritable Class DocumentCollection
        Implements IEnumerable

        Private ReadOnly m_docs As New List(Of Document)
        Private m_active As Document

        Friend Sub New()
        End Sub

        Public Event DocumentDestroyed As DocumentDestroyedEventHandler

        ''' <summary>The active document (Nothing when none is open). Set to switch documents.</summary>
        Public Property MdiActiveDocument() As Document
            Get
                Return m_active
            End Get
            Set(ByVal value As Document)
                If value IsNot Nothing AndAlso Not m_docs.Contains(value) Then Throw New ArgumentException("document is not open")
                m_active = value
            End Set
        End Property

        ''' <summary>Stand-in: opens a new document with a fresh database and makes it active.</summary>
        Public Function Add(ByVal name As String) As Document
            Dim doc As New Document(Me, name)
            m_docs.Add(doc)
            m_active = doc
            Return doc
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_docs.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_docs.ToList().GetEnumerator()
        End Function

        Friend Sub Close(ByVal doc As Document)
            If Not m_docs.Remove(doc) Then Return
            If m_active Is doc Then
                m_active = If(m_docs.Count > 0, m_docs(m_docs.Count - 1), Nothing)
            End If
            RaiseEvent DocumentDestroyed(Me, New DocumentDestroyedEventArgs(doc.Name))
        End Sub
    End Class

    ''' <summary>An open drawing: its database and editor.</summary>
    Public NotInheritable Class Document
        Private ReadOnly m_mgr As DocumentCollection
        Private ReadOnly m_name As String
        Private ReadOnly m_db As DatabaseServices.Database
        Private ReadOnly m_editor As EditorInput.Editor
        Private m_closed As Boolean

        Friend Sub New(ByVal mgr As DocumentCollection, ByVal name As String)
            m_mgr = mgr
            m_name = name
            m_db = New DatabaseServices.Database()
            m_editor = New EditorInput.Editor(Me)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property Database() As DatabaseServices.Database
            Get
                Return m_db
            End Get
        End Property

        Public ReadOnly Property Editor() As EditorInput.Editor
            Get
                Return m_editor
            End Get
        End Property


        ''' <summary>Closes the document without saving; raises DocumentManager.DocumentDestroyed.</summary>
        Public Sub CloseAndDiscard()
            If m_closed Then Return
            m_closed = True
            m_mgr.Close(Me)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>The command line of a document; the stand-in writes to Console.Out.</summary>
    Public NotInheritable Class Editor
        Private ReadOnly m_doc As ApplicationServices.Document

        Friend Sub New(ByVal doc As ApplicationServices.Document)
            m_doc = doc
        End Sub

        Public ReadOnly Property Document() As ApplicationServices.Document
            Get
                Return m_doc
            End Get
        End Property

        ''' <summary>
        ''' Writes String.Format(message, parameter) with no newline added; with no parameters the
        ''' message is written as it is (so braces in it are kept).
        ''' </summary>
        Public Sub WriteMessage(ByVal message As String, ByVal ParamArray parameter() As Object)
            If parameter Is Nothing OrElse parameter.Length = 0 Then
                Console.Out.Write(message)
            Else
                Console.Out.Write(String.Format(message, parameter))
            End If
            Console.Out.Flush()
        End Sub
    End Class

End Namespace
