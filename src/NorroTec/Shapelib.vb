' Binds shapelib's DBF attribute-table functions and adds managed classes that hold one column's
' definition and values. A caller gets a handle from DBFOpen, DBFCreate or DBFCloneEmpty, reads
' the schema with the field count and info calls, reads or writes cells by record and field index,
' and ends with DBFClose. Native functions that return text are wrapped to copy it into a String,
' and native writes that return an integer status are wrapped to return a Boolean. DBFFieldData
' gathers a column's values as strings, flags non-numbers in numeric columns and sorts them. It
' then yields distinct values, which works only when equal values are adjacent, as they are after
' sort.
Imports System.Runtime.InteropServices

Namespace NorroTec

    Partial Public Class Shapelib

        ''' <summary>
        ''' Both strings are passed as VBByRefStr, so the native code receives ANSI buffers for the
        ''' path and the access mode. The returned IntPtr is the handle every other DBF call takes,
        ''' and it must eventually be passed to DBFClose.
        ''' </summary>
        Declare Function DBFOpen Lib "shapelib.dll" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szDBFFile As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szAccess As String) As IntPtr

        Declare Function DBFCreate Lib "shapelib.dll" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szDBFFile As String) As IntPtr

        Declare Function DBFGetFieldCount Lib "shapelib.dll" (ByVal hDBF As IntPtr) As Integer

        Declare Function DBFGetRecordCount Lib "shapelib.dll" (ByVal hDBF As IntPtr) As Integer

        ''' <summary>
        ''' The FieldType value is passed as its underlying integer, so the native side sees the
        ''' enum's implicit numbering, from FTString 0 up to FTInvalid 5.
        ''' </summary>
        Declare Function DBFAddField Lib "shapelib.dll" (ByVal hDBF As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szFieldName As String, ByVal eType As FieldType, ByVal nWidth As Integer, ByVal nDecimal As Integer) As Integer

        ''' <summary>
        ''' Native code writes the field name into the StringBuilder without being told its
        ''' capacity. The caller must therefore create it with room for the longest field name plus
        ''' its terminator.
        ''' </summary>
        Declare Function DBFGetFieldInfo Lib "shapelib.dll" (ByVal hDBF As IntPtr, ByVal nIndex As Integer, ByVal szFieldName As System.Text.StringBuilder, ByRef nWidth As Integer, ByRef nDecimal As Integer) As FieldType

        ''' <summary>
        ''' The index returned here is the nFieldIndex that the read and write calls below expect.
        ''' </summary>
        Declare Function DBFGetFieldIndex Lib "shapelib.dll" (ByVal hDBF As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szFieldName As String) As Integer

        Declare Function DBFReadIntegerAttribute Lib "shapelib.dll" (ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer) As Integer

        Declare Function DBFReadDoubleAttribute Lib "shapelib.dll" (ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer) As Double

        Private Declare Function __DBFReadStringAttribute Lib "shapelib.dll" _
         Alias "DBFReadStringAttribute" (ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer) As IntPtr

        ''' <summary>
        ''' The text stays in shapelib's own buffer, so it is copied here and never freed.
        ''' </summary>
        Public Shared Function DBFReadStringAttribute(ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer) As String
            ' PtrToStringAnsi decodes with the system ANSI code page and stops at the first zero
            ' byte. A zero pointer gives Nothing rather than an empty string.
            Return Marshal.PtrToStringAnsi(__DBFReadStringAttribute(hDBF, nShapeIndex, nFieldIndex))
        End Function

        Private Declare Function __DBFWriteIntegerAttribute Lib "shapelib.dll" _
         Alias "DBFWriteIntegerAttribute" (ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer, ByVal nValue As Integer) As Integer

        ''' <summary>
        ''' Turns the native integer status into a Boolean so callers can test it directly.
        ''' </summary>
        Public Overloads Shared Function DBFWriteIntegerAttribute( _
            ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, _
            ByVal nFieldIndex As Integer, ByVal nValue As Integer) As Boolean
            Dim rtn As Boolean = True
            ' Only an exact 0 counts as failure; any other status, such as 1 or -1, leaves rtn
            ' True.
            If __DBFWriteIntegerAttribute(hDBF, nShapeIndex, nFieldIndex, nValue) = 0 Then
                rtn = False
            End If
            Return rtn
        End Function

        Private Declare Function __DBFWriteDoubleAttribute Lib "shapelib.dll" _
         Alias "DBFWriteDoubleAttribute" (ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer, ByVal dValue As Double) As Integer

        ''' <summary>
        ''' Uses the same status mapping as DBFWriteIntegerAttribute, for a Double value.
        ''' </summary>
        Public Overloads Shared Function DBFWriteDoubleAttribute( _
                    ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, _
                    ByVal nFieldIndex As Integer, ByVal dValue As Double) As Boolean
            Dim rtn As Boolean = True
            If __DBFWriteDoubleAttribute(hDBF, nShapeIndex, nFieldIndex, dValue) = 0 Then
                rtn = False
            End If
            Return rtn
        End Function

        Private Declare Function __DBFWriteStringAttribute Lib "shapelib.dll" _
          Alias "DBFWriteStringAttribute" (ByVal hDBF As IntPtr, _
               ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer, _
               <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szValue As String) As Integer

        ''' <summary>
        ''' データベースから一つのフィールドに属性としてString型の値を書き込む関数
        ''' </summary>
        ''' <param name="hDBF">ファイル識別子</param>
        ''' <param name="nShapeIndex">データベースファイルに書き込む図形インデックス</param>
        ''' <param name="nFieldIndex">データベースファイルに書き込むフィールドインデックス</param>
        ''' <param name="szValue">データベースファイルに書き込むString型の値</param>
        ''' <returns>書き込みに成功すると、Trueを返し、失敗すると、Falseを返す。</returns>
        Public Overloads Shared Function DBFWriteStringAttribute( _
                            ByVal hDBF As System.IntPtr, ByVal nShapeIndex As Integer, _
                            ByVal nFieldIndex As Integer, ByVal szValue As String) As Boolean
            Dim rtn As Boolean = True
            ' szValue is a ByVal copy inside this wrapper. Even though the native parameter is
            ' ByRef, nothing the native side writes back can reach the caller's string.
            If __DBFWriteStringAttribute(hDBF, nShapeIndex, nFieldIndex, szValue) = 0 Then
                rtn = False
            End If
            Return rtn
        End Function

        Private Declare Function __DBFWriteNULLAttribute Lib "shapelib.dll" _
         Alias "DBFWriteNULLAttribute" (ByVal hDBF As IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer) As Integer

        ''' <summary>
        ''' Writes an empty attribute to the cell and maps the native status like the other write
        ''' wrappers, with 0 becoming False.
        ''' </summary>
        Public Overloads Shared Function DBFWriteNULLAttribute( _
            ByVal hDBF As System.IntPtr, ByVal nShapeIndex As Integer, ByVal nFieldIndex As Integer) As Boolean
            Dim rtn As Boolean = True
            If __DBFWriteNULLAttribute(hDBF, nShapeIndex, nFieldIndex) = 0 Then
                rtn = False
            End If
            Return rtn

        End Function

        Private Declare Function __DBFReadTuple Lib "shapelib.dll" Alias "DBFReadTuple" ( _
              ByVal hDBF As IntPtr, ByVal nEntity As Integer) As IntPtr

        ''' <summary>
        ''' The record's raw text is copied by PtrToStringAnsi, so it ends at the first zero byte.
        ''' </summary>
        Public Shared Function DBFReadTuple(ByVal hDBF As IntPtr, ByVal nEntity As Integer) As String
            Return Marshal.PtrToStringAnsi(__DBFReadTuple(hDBF, nEntity))
        End Function

        Private Declare Function __DBFWriteTuple Lib "shapelib.dll" _
          Alias "DBFWriteTuple" (ByVal hDBF As IntPtr, ByVal nEntity As Integer, _
            ByVal pRawTuple As IntPtr) As Integer

        ''' <summary>
        ''' Takes an unmanaged pointer rather than a String. Record text must first be placed in
        ''' native memory, for instance with Marshal.StringToHGlobalAnsi, and the caller frees it
        ''' after the call.
        ''' </summary>
        Public Overloads Shared Function DBFWriteTuple(ByVal hDBF As IntPtr, ByVal nEntity As Integer, ByVal pRawTuple As IntPtr) As Boolean
            Dim rtn As Boolean = True
            If __DBFWriteTuple(hDBF, nEntity, pRawTuple) = 0 Then
                rtn = False
            End If
            Return rtn
        End Function

        ''' <summary>
        ''' Returns a handle to a new file created under szNewFilename from hDBF. That handle needs
        ''' its own DBFClose.
        ''' </summary>
        Declare Function DBFCloneEmpty Lib "shapelib.dll" ( _
              ByVal hDBF As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> _
               ByRef szNewFilename As String) As IntPtr


        Declare Sub DBFClose Lib "shapelib.dll" (ByVal hDBF As IntPtr)

        ''' <summary>
        ''' Members carry no explicit values, so they are numbered 0 to 5 in declaration order and
        ''' marshaled as those integers in DBFAddField and DBFGetFieldInfo. Inserting or reordering
        ''' members would change what the native side receives.
        ''' </summary>
        Public Enum FieldType
            FTString       'fields are arbitrary length, and should be represented in memory as <length> successive chars
            FTInteger     'field is an integer, and should be represented as a 32bit signed integer
            FTDouble     'field is a double, and should be represented as double in platform independent for (no support for 10byte long IEEE's though)
            FTLogical     'field is boolean, and should be represented as char in binary format.  'T','t','F','f' or ' ' are evaluated as 'true'. All others are false. No value is treated as NULL
            FTDate        'shapelib gives 4 to a date field ('D')
            FTInvalid
        End Enum

        ''' <summary>
        ''' Maps each known field type to a display label. FTInvalid, and any integer cast to
        ''' FieldType outside 0 to 4, keeps the initial fallback label.
        ''' </summary>
        Public Shared Function DBFFieldTypeName(ByVal nFieldType As FieldType) As String
            Dim szFieldType As String = "不明なデータ型"
            Select Case nFieldType
                Case FieldType.FTString
                    szFieldType = "文字列型"

                Case FieldType.FTInteger
                    szFieldType = "整数型"

                Case FieldType.FTDouble
                    szFieldType = "実数型"

                Case FieldType.FTLogical
                    szFieldType = "論理型"

                Case FieldType.FTDate
                    szFieldType = "日付型"
            End Select
            Return szFieldType
        End Function

        Public Class DBFField
            Private m_szFieldName As String
            Private m_eFieldType As FieldType
            Private m_nWidth As Integer
            Private m_nDecimal As Integer

            ''' <summary>
            ''' A new field starts as FTInvalid, so DBFFieldData treats its values as text until a
            ''' real type is assigned.
            ''' </summary>
            Sub New()
                m_szFieldName = String.Empty
                m_eFieldType = FieldType.FTInvalid
                m_nWidth = 0
                m_nDecimal = 0
            End Sub

            ''' <summary>
            ''' Copies the four values one by one, so src must not be Nothing.
            ''' </summary>
            Sub New(src As DBFField)
                m_szFieldName = src.name
                m_eFieldType = src.type
                m_nWidth = src.width
                m_nDecimal = src.dec
            End Sub

            Public Property name As String
                Get            ''''フィールド名を返す
                    Return m_szFieldName
                End Get
                Set(value As String)   ''''フィールド名をセットする
                    m_szFieldName = value
                End Set
            End Property

            Public Property type As FieldType   ''''フィールドのデータ型
                Get
                    Return m_eFieldType
                End Get
                Set(value As FieldType)
                    m_eFieldType = value
                End Set

            End Property

            Public Property width As Integer        ''''フィールド幅
                Get
                    Return m_nWidth
                End Get
                Set(value As Integer)
                    m_nWidth = value
                End Set
            End Property

            Public Property dec As Integer      ''''フィールドの小数部
                Get
                    Return m_nDecimal

                End Get
                Set(value As Integer)
                    m_nDecimal = value
                End Set
            End Property

        End Class

        Public Class DBFFieldValuePair

            Private m_oField As DBFField
            Private m_szValue As String

            Public Sub New()
                m_oField = New DBFField()
                m_szValue = String.Empty
            End Sub

            Public Sub New(src As DBFFieldValuePair)
                ' The field is copied through DBFField's copy constructor, so changing the copy's
                ' field leaves src untouched.
                m_oField = New DBFField(src.field)
                m_szValue = New String(src.value)
            End Sub

            Public Property field As DBFField
                Get
                    Return m_oField
                End Get
                Set(value As DBFField)
                    m_oField = value
                End Set
            End Property

            Public Property value As String
                Get
                    Return m_szValue
                End Get
                Set(value As String)
                    m_szValue = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Holds one column: its definition plus every value as a String in an ArrayList. The field
        ''' type decides whether values are checked and compared as numbers.
        ''' </summary>
        Public Class DBFFieldData

            ''' <summary>
            ''' フィールド定義
            ''' </summary>
            Private m_oField As DBFField

            ''' <summary>
            ''' 値
            ''' </summary>
            Private m_arRawValue As ArrayList

            ''' <summary>
            ''' 異常値が存在しているか否か
            ''' </summary>
            Private m_bExistInvalidData As Boolean

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            Public Sub New()
                m_oField = New DBFField()
                m_arRawValue = New ArrayList()
                m_bExistInvalidData = False

            End Sub

            ''' <summary>
            ''' フィールド定義
            ''' </summary>
            Public Property field As DBFField
                Get
                    Return m_oField
                End Get
                Set(ByVal value As DBFField)
                    ' Replacing the definition does not recheck values already added.
                    ' IsExistInvalidData still reflects the type that was in force when each value
                    ' was added.
                    Me.m_oField = value
                End Set
            End Property

            ''' <summary>
            ''' 値
            ''' </summary>
            Public Property value As ArrayList
                Get
                    Return m_arRawValue
                End Get
                Set(ByVal value As ArrayList)
                    ' Replacing the list bypasses addValue, so its values are not checked and the
                    ' invalid flag stays as it was.
                    Me.m_arRawValue = value
                End Set
            End Property

            ''' <summary>
            ''' 異常値が存在しているか否か
            ''' </summary>
            Public ReadOnly Property IsExistInvalidData As Boolean
                Get
                    ' The flag only ever moves from False to True; nothing in this class resets
                    ' it.
                    Return m_bExistInvalidData
                End Get
            End Property

            ''' <summary>
            ''' 値を追加する関数
            ''' </summary>
            ''' <param name="obj">追加する値</param>
            ''' <returns>追加後の要素数</returns>
            Public Function addValue(ByVal obj As String) As Integer

                ' Only FTDouble and FTInteger columns are checked, and IsNumeric rejects empty
                ' text. For example "12.5" passes, while "" and "abc" set the flag; the value is
                ' stored in either case.
                If (Me.m_oField.type = FieldType.FTDouble Or Me.m_oField.type = FieldType.FTInteger) AndAlso _
                             Not IsNumeric(obj) Then

                    Me.m_bExistInvalidData = True
                End If
                ' ArrayList.Add returns the zero-based position of the new item, so the first
                ' value yields 0 and the third yields 2.
                Return m_arRawValue.Add(obj)
            End Function


            ''' <summary>
            ''' データのソート
            ''' </summary>
            ''' <param name="bAcsend">昇順のソートであることを表すフラグ（デフォルトは、Trueとする。FalseはDesc順）</param>
            ''' <remarks>値を変更する。</remarks>
            Public Sub sort(Optional ByVal bAcsend As Boolean = True)
                ' The values are strings. Numeric columns sort by value, so "9" comes before "10",
                ' with any value that is not a number first; other columns sort as text.
                If Me.m_oField.type = FieldType.FTDouble Or Me.m_oField.type = FieldType.FTInteger Then
                    ' When only one side is numeric, comparing the IsNumeric Booleans puts False
                    ' before True. Two non-numbers compare as equal, and ArrayList.Sort is not
                    ' stable, so their relative order may change. For example, {"10", "x", "9"}
                    ' becomes {"x", "9", "10"}.
                    Me.m_arRawValue.Sort(Comparer(Of Object).Create(Function(x, y) If(IsNumeric(x) And IsNumeric(y), CDbl(x).CompareTo(CDbl(y)), IsNumeric(x).CompareTo(IsNumeric(y)))))
                    ' Descending order comes from reversing the ascending result, which moves the
                    ' non-numeric values to the end.
                    If Not bAcsend Then Me.m_arRawValue.Reverse()
                ElseIf bAcsend Then
                    ' The default comparer orders strings by the current culture and is
                    ' case-sensitive, unlike the case-insensitive reverser used for descending
                    ' order. The two directions therefore need not mirror each other when values
                    ' differ only by case.
                    Me.m_arRawValue.Sort()
                Else
                    Dim reverser As DBFFieldDataReverser = New DBFFieldDataReverser()

                    Me.m_arRawValue.Sort(reverser)
                End If

            End Sub

            Public Class DBFFieldDataReverser
                Implements IComparer

                ''' <summary>
                ''' Swapping x and y inverts the case-insensitive order, which gives descending text
                ''' order.
                ''' </summary>
                Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
                    Dim compa As CaseInsensitiveComparer = New CaseInsensitiveComparer()

                    Return compa.Compare(y, x)

                End Function
            End Class

            ''' <summary>
            ''' Builds the distinct values by comparing each item only with the one before it, so
            ''' duplicates are removed only when adjacent, as after sort; unsorted {"1", "1", "2",
            ''' "1"} gives {"1", "2", "1"}. With bInvalid False, empty values are dropped, and so
            ''' are non-numbers in numeric columns; with True they are kept.
            ''' </summary>
            Public Function filterValue_unique(Optional ByVal bInvalid As Boolean = False) As ArrayList
                Dim rstValue As ArrayList
                Dim prevValue As String = String.Empty

                Dim i As Integer
                rstValue = New ArrayList()
                ' The first loop looks for the first acceptable value, adds it and exits, leaving
                ' i at that value's index for the second loop.
                For i = 0 To Me.m_arRawValue.Count - 1
                    prevValue = CStr(m_arRawValue(i))

                    If String.IsNullOrEmpty(prevValue) Then
                        If Not bInvalid Then
                            Continue For
                        Else

                            rstValue.Add(prevValue)
                            Exit For
                        End If

                    End If

                    If (Me.m_oField.type = FieldType.FTDouble Or Me.m_oField.type = FieldType.FTInteger) AndAlso _
                                Not bInvalid AndAlso Not IsNumeric(prevValue) Then
                        Continue For
                    End If

                    rstValue.Add(prevValue)
                    Exit For
                Next
                ' Resumes just after the first accepted value. If the first loop ran to the end
                ' without exiting, i is already past the last index and this loop does nothing; an
                ' empty list also skips both loops.
                For i = i + 1 To Me.m_arRawValue.Count - 1
                    ' String.Equals does an ordinal, case-sensitive comparison. Because prevValue
                    ' is updated even for values that are then skipped, a run of identical skipped
                    ' values is examined only once.
                    If Not prevValue.Equals(Me.m_arRawValue.Item(i)) Then
                        prevValue = CStr(m_arRawValue(i))

                        If String.IsNullOrEmpty(prevValue) Then
                            If bInvalid Then

                                ' With bInvalid True, each run of empty values contributes one
                                ' empty entry.
                                rstValue.Add(prevValue)
                            End If
                            Continue For
                        End If
                        If (Me.m_oField.type = FieldType.FTDouble Or Me.m_oField.type = FieldType.FTInteger) AndAlso _
                               Not bInvalid AndAlso Not IsNumeric(prevValue) Then
                            Continue For
                        End If

                        rstValue.Add(prevValue)
                    End If
                Next
                Return rstValue
            End Function
        End Class

    End Class
End Namespace
