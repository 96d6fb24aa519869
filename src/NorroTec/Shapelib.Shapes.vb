' Exposes the native shapelib geometry API to .NET through Declare imports, plus enums and a
' struct-shaped class that mirror the library's C types. A caller opens or creates a file with
' SHPOpen or SHPCreate and passes the returned IntPtr handle to every later call until SHPClose.
' Geometry is read with SHPGetInfo and SHPReadObject, or built with SHPCreateObject or
' SHPCreateSimpleObject. Each object pointer from those calls is native memory that the caller
' releases with SHPDestroyObject. Native functions that return text are wrapped so their char
' pointers become managed strings, while path and mode strings are passed in as VBByRefStr ANSI
' buffers.
Imports System
Imports System.Runtime.InteropServices

Namespace NorroTec

    Partial Public Class Shapelib

        ''' <summary>
        ''' 図形IDの定義
        ''' MS_cShpFileUtil.bas
        ''' </summary>
        Public Enum ShapeType

            ''' <summary>
            ''' The values are the numeric shape codes passed unchanged to and from the native
            ''' calls, so they must not be renumbered. They are not contiguous, and the Z and M
            ''' forms are the base code plus 10 and plus 20: for example POLYLINE 3, POLYLINEZ 13
            ''' and POLYLINEM 23.
            ''' </summary>
            SHPT_NULL = 0
            SHPT_POINT = 1
            SHPT_POLYLINE = 3
            SHPT_POLYGON = 5
            SHPT_MULTIPOINT = 8
            SHPT_POINTZ = 11
            SHPT_POLYLINEZ = 13
            SHPT_POLYGONZ = 15
            SHPT_MULTIPOINTZ = 18
            SHPT_POINTM = 21
            SHPT_POLYLINEM = 23
            SHPT_POLYGONM = 25
            SHPT_MULTIPOINTM = 28
            ''' <summary>
            ''' MULTIPATCH has no plain, Z or M siblings and stands outside the plus-10 and plus-20
            ''' pattern.
            ''' </summary>
            SHPT_MULTIPATCH = 31
        End Enum

        ''' <summary>
        ''' Part kinds go element by element into the anPartType array of SHPCreateObject and into
        ''' SHPPartTypeName, so their numbers 0 to 5 must stay as declared.
        ''' </summary>
        Public Enum PartType

            SHPP_TRISTRIP = 0
            SHPP_TRIFAN = 1
            SHPP_OUTERRING = 2
            SHPP_INNERRING = 3
            SHPP_FIRSTRING = 4
            SHPP_RING = 5

        End Enum

        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order, so the class can be filled from
        ''' a pointer returned by SHPReadObject, for example with Marshal.PtrToStructure. Adding,
        ''' removing or reordering fields would shift every later offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Class SHPObject
            Public eType As ShapeType
            Public nShapeId As Integer
            Public nParts As Integer
            ''' <summary>
            ''' The IntPtr fields hold raw addresses inside the native object, so the arrays they
            ''' point to stay owned by it and are usable only until SHPDestroyObject is called on
            ''' that object.
            ''' </summary>
            Public paPartStart As IntPtr
            Public paPartType As IntPtr
            Public nVertices As Integer
            Public padfX As IntPtr
            Public padfY As IntPtr
            Public padfZ As IntPtr
            Public padfM As IntPtr
            ''' <summary>
            ''' All four minimums come before all four maximums, matching the native order. A
            ''' managed copy of these bounds does not change when the native object is later
            ''' updated.
            ''' </summary>
            Public dfXMin As Double
            Public dfYMin As Double
            Public dfZMin As Double
            Public dfMMin As Double
            Public dfXMax As Double
            Public dfYMax As Double
            Public dfZMax As Double
            Public dfMMax As Double
        End Class

        ''' <summary>
        ''' ファイルをオープンする
        ''' </summary>
        ''' <param name="szShapeFile">ファイルパス</param>
        ''' <param name="szAccess">アクセスモード</param>
        ''' <returns>値がTrueならオープン成功，Falseなら，オープン失敗</returns>
        ''' <remarks>
        ''' ファイルパスは，拡張子を持たない場合，.shpと.shxの拡張子が補われる．
        ''' ファイルパスに，.shpを持つ場合，.shxは自動的に拡張子が付加される．
        ''' </remarks>
        Declare Function SHPOpen Lib "shapelib.dll" ( _
              <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szShapeFile As String, _
              <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szAccess As String) _
                   As IntPtr

        ''' <summary>
        ''' 新しいシェイプファイルを作成する
        ''' </summary>
        ''' <param name="szShapeFile">ファイルパス</param>
        ''' <param name="nShapeType">シェイプタイプ</param>
        ''' <returns>ShapeFileのハンドラ</returns>
        Declare Function SHPCreate Lib "shapelib.dll" ( _
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szShapeFile As String, _
            ByVal nShapeType As ShapeType) As IntPtr

        ''' <summary>
        '''  シェイプファイルの情報を取得する．
        ''' </summary>
        ''' <param name="hSHP">シェイプファイルのハンドラ</param>
        ''' <param name="nEntities">シェイプ数</param>
        ''' <param name="nShapeType">シェイプタイプ</param>
        ''' <param name="adMinBound">バウンディングボックスの最小値</param>
        ''' <param name="adMaxBound">バウンディングボックスの最大値</param>
        Declare Sub SHPGetInfo Lib "shapelib.dll" ( _
            ByVal hSHP As IntPtr, ByRef nEntities As Integer, _
            ByRef nShapeType As ShapeType, _
            ByVal adMinBound() As Double, ByVal adMaxBound() As Double)

        ''' <summary>
        ''' シェイプファイルのインデックスからSHPObjectを取得する．
        ''' </summary>
        ''' <param name="hSHP">シェイプファイルのハンドラ</param>
        ''' <param name="nShape">図形インデックス</param>
        ''' <returns>SHPObjectのポインタ</returns>
        Declare Function SHPReadObject Lib "shapelib.dll" ( _
            ByVal hSHP As IntPtr, ByVal nShape As Integer) As IntPtr

        ''' <summary>
        ''' 図形をシェイプファイルに書き込む．
        ''' </summary>
        ''' <param name="hSHP">シェイプファイルのハンドラ</param>
        ''' <param name="nShape">図形インデックス</param>
        ''' <param name="pObject">SHPObjectのポインタ</param>
        ''' <returns>エラーが発生するとき，-1</returns>
        Declare Function SHPWriteObject Lib "shapelib.dll" ( _
            ByVal hSHP As IntPtr, ByVal nShape As Integer, ByVal pObject As IntPtr) _
            As Integer

        ''' <summary>
        ''' SHPObjectの領域を解放する．
        ''' </summary>
        ''' <param name="pObject">SHPObjectのポインタ</param>
        Declare Sub SHPDestroyObject Lib "shapelib.dll" ( _
            ByVal pObject As IntPtr)

        ''' <summary>
        ''' SHPObjectのエクステントを更新する．
        ''' </summary>
        ''' <param name="pObject">SHPObjectのポインタ</param>
        ''' <remarks>SHPWriteObject()をコールする前にコールすること．</remarks>
        Declare Sub SHPComputeExtents Lib "shapelib.dll" ( _
            ByVal pObject As IntPtr)

        ''' <summary>
        ''' 図形を作成する．
        ''' </summary>
        ''' <param name="nSHPType">シェイプタイプ</param>
        ''' <param name="nShapeId">シェイプID</param>
        ''' <param name="nParts">パート数</param>
        ''' <param name="anPartStart">パートの開始インデックス配列</param>
        ''' <param name="anPartType">パートタイプ配列</param>
        ''' <param name="nVertices">頂点数</param>
        ''' <param name="adX">X座標</param>
        ''' <param name="adY">Y座標</param>
        ''' <param name="adZ">Z座標</param>
        ''' <param name="adM">M座標</param>
        ''' <returns>SHPObjectへのポインタ</returns>
        Declare Function SHPCreateObject Lib "shapelib.dll" ( _
            ByVal nSHPType As ShapeType, _
            ByVal nShapeId As Integer, ByVal nParts As Integer, _
            ByVal anPartStart() As Integer, ByVal anPartType() As PartType, _
            ByVal nVertices As Integer, _
            ByVal adX() As Double, ByVal adY() As Double, _
            ByVal adZ() As Double, ByVal adM() As Double) _
            As IntPtr

        ''' <summary>
        ''' シンプルな形式のシェイプオブジェクトを作成する．
        ''' </summary>
        ''' <param name="nSHPType">シェイプタイプ</param>
        ''' <param name="nVertices">頂点数</param>
        ''' <param name="adX">X座標</param>
        ''' <param name="adY">Y座標</param>
        ''' <param name="adZ">Z座標</param>
        ''' <returns>SHPObjectへのポインタ</returns>
        Declare Function SHPCreateSimpleObject Lib "shapelib.dll" ( _
            ByVal nSHPType As ShapeType, ByVal nVertices As Integer, _
            ByVal adX() As Double, ByVal adY() As Double, ByVal adZ() As Double) _
            As IntPtr

        ''' <summary>
        ''' シェイプファイルのハンドラを開放する．
        ''' </summary>
        ''' <param name="hSHP">シェイプファイルのハンドラ</param>
        Declare Sub SHPClose Lib "shapelib.dll" (ByVal hSHP As IntPtr)

        ''' <summary>
        ''' シェイプ種類の文字列を取得する
        ''' </summary>
        ''' <param name="nSHPType">シェイプID</param>
        ''' <returns>シェイプ種類の文字列を返す．</returns>
        Private Declare Function __SHPTypeName Lib "shapelib.dll" Alias "SHPTypeName" ( _
            ByVal nSHPType As ShapeType) As IntPtr

        ''' <summary>
        ''' The native call returns a pointer to text, which this wrapper copies into a managed
        ''' String using the system ANSI code page. Nothing here frees that pointer, and a zero
        ''' pointer yields Nothing.
        ''' </summary>
        Public Shared Function SHPTypeName(ByVal nSHPType As ShapeType) As String
            Return Marshal.PtrToStringAnsi(__SHPTypeName(nSHPType))
        End Function

        ''' <summary>
        ''' パート種類の文字列を取得する．
        ''' </summary>
        ''' <param name="nPartType">パートタイプ</param>
        ''' <returns>パート種類の文字列を返す．</returns>
        Private Declare Function __SHPPartTypeName Lib "shapelib.dll" Alias "SHPPartTypeName" ( _
            ByVal nPartType As PartType) As IntPtr

        ''' <summary>
        ''' Uses the same copy-without-free conversion as SHPTypeName, keyed by the part kind
        ''' instead of the shape code.
        ''' </summary>
        Public Shared Function SHPPartTypeName(ByVal nPartType As PartType) As String
            Return Marshal.PtrToStringAnsi(__SHPPartTypeName(nPartType))
        End Function

    End Class

End Namespace
