' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.Runtime.
' Exceptions with an error status, the disposable base of every wrapped object, the
' extension-application interface, the command attribute and a silent progress meter.

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>
    ''' Error codes carried by <see cref="Exception"/>. AmbiguousOutput (5) and HatchTooDense (420)
    ''' are the values the plug-in compares against; the others are this stand-in's own numbering.
    ''' </summary>
    Public Enum ErrorStatus
        OK = 0
        AmbiguousOutput = 5
        HatchTooDense = 420
        ' stand-in's own codes
        NullObjectId = 9001
        WasErased = 9002
        KeyNotFound = 9003
        DuplicateRecordName = 9004
        InvalidInput = 9005
        NotInDatabase = 9006
        AlreadyInDb = 9007
        UndefinedLineType = 9008
        FileNotFound = 9009
        BadDxfSequence = 9010
        RegAppIdNotFound = 9011
        InvalidIndex = 9012
        InvalidExtents = 9013
        InvalidSymbolTableName = 9014
        NotApplicable = 9015
        WrongObjectType = 9016
    End Enum

    ''' <summary>
    ''' The host's runtime exception. Message defaults to "e" followed by the status name,
    ''' e.g. "eKeyNotFound".
    ''' </summary>
    <Serializable>
    Public Class Exception
        Inherits System.Exception

        Private ReadOnly m_status As ErrorStatus

        Public Sub New(ByVal status As ErrorStatus)
            Me.New(status, "e" & status.ToString())
        End Sub

        Public Sub New(ByVal status As ErrorStatus, ByVal message As String)
            MyBase.New(message)
            m_status = status
        End Sub

        ''' <summary>The error code.</summary>
        Public ReadOnly Property ErrorStatus() As ErrorStatus
            Get
                Return m_status
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base of every object the host hands out. Dispose releases the wrapper; the = and &lt;&gt;
    ''' operators compare references (Nothing included).
    ''' </summary>
    Public Class DisposableWrapper
        Implements IDisposable

        Private m_disposed As Boolean

        ''' <summary>True once Dispose has released the object.</summary>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return m_disposed
            End Get
        End Property

        ''' <summary>Releases the object; a second call does nothing.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If m_disposed Then Return
            If ReleaseOnDispose() Then
                m_disposed = True
            End If
        End Sub

        ''' <summary>
        ''' Called by Dispose. Returns False when the object stays usable (e.g. a database-resident
        ''' object, whose wrapper is only closed).
        ''' </summary>
        Protected Overridable Function ReleaseOnDispose() As Boolean
            Return True
        End Function

        Public Shared Operator =(ByVal a As DisposableWrapper, ByVal b As DisposableWrapper) As Boolean
            Return Object.ReferenceEquals(a, b)
        End Operator

        Public Shared Operator <>(ByVal a As DisposableWrapper, ByVal b As DisposableWrapper) As Boolean
            Return Not Object.ReferenceEquals(a, b)
        End Operator
    End Class

    ''' <summary>Base of the host's runtime classes; Clone makes a copy.</summary>
    Public Class RXObject
        Inherits DisposableWrapper

        ''' <summary>A shallow copy; database objects override this to copy their own data.</summary>
        Public Overridable Function Clone() As Object
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>Implemented by a plug-in class the host creates and calls on load and unload.</summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>Marks a method as a typed command; the host matches GlobalName without case.</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Private ReadOnly m_name As String

        Public Sub New(ByVal globalName As String)
            m_name = globalName
        End Sub

        ''' <summary>The command name.</summary>
        Public ReadOnly Property GlobalName() As String
            Get
                Return m_name
            End Get
        End Property
    End Class

    ''' <summary>Progress display: no screen, so every call does nothing.</summary>
    Public Class ProgressMeter
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub SetLimit(ByVal max As Integer)
        End Sub

        Public Sub Start(ByVal message As String)
        End Sub

        Public Sub MeterProgress()
        End Sub

        Public Sub [Stop]()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' The stand-in's ordered lists (object ids, objects, points, doubles): Add gives the new
    ''' item's index.
    ''' </summary>
    Public MustInherit Class ListBase(Of T)
        Implements IEnumerable

        Protected ReadOnly m_list As New List(Of T)

        Public Function Add(ByVal value As T) As Integer
            m_list.Add(value)
            Return m_list.Count - 1
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As T
            Get
                Return m_list(index)
            End Get
            Set(ByVal value As T)
                m_list(index) = value
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

End Namespace
