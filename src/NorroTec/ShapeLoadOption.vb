' Holds the options for reading shape data (M-value handling, hatch pattern and scale, shape layer
' and colour, attribute names and placement, text creation) and carries most of them between
' sessions in the current user's registry. The constructor runs Init for defaults. LoadSettings
' then reads each saved entry, mostly falling back to the field's current value when an entry is
' absent, and SaveSettings writes the same entries back as integers, strings and numbered value
' lists. AddMru keeps a newest-first history of paths, and loading makes its first entry the
' current file name. The text-creation settings and the two expression lists stay in memory only.
Imports System.Collections.Specialized
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput

Imports norroTec.SYVAVIA.Acadlib

Namespace NorroTec
''' <summary>
''' シェープファイル読込みオプション
''' </summary>
''' <remarks></remarks>
Public Class ShapeLoadOption

    ' *** 定数定義 ******************************************************************************

    ''' <summary>
    ''' テキスト縦位置－上
    ''' </summary>
    ''' <remarks></remarks>
    Public Const POS_VERT_TOP As Byte = &H1
    ''' <summary>
    ''' テキスト縦位置－中
    ''' </summary>
    ''' <remarks></remarks>
    Public Const POS_VERT_MID As Byte = &H2
    ''' <summary>
    ''' テキスト縦位置－下
    ''' </summary>
    ''' <remarks></remarks>
    Public Const POS_VERT_BOTTOM As Byte = &H4
    ''' <summary>
    ''' テキスト横位置－左
    ''' </summary>
    ''' <remarks></remarks>
    Public Const POS_HORZ_LEFT As Byte = &H10
    ''' <summary>
    ''' テキスト横位置－中
    ''' </summary>
    ''' <remarks></remarks>
    Public Const POS_HORZ_CENTER As Byte = &H20
    ''' <summary>
    ''' テキスト横位置－右
    ''' </summary>
    ''' <remarks></remarks>
    Public Const POS_HORZ_RIGHT As Byte = &H40

    ' *** メンバ変数定義 ************************************************************************

    Private m_szSHPFilename As String
    ''' <summary>
    ''' The newest path is first. AddMru moves a path already listed to the front rather than
    ''' adding it twice, never trims the list, and SaveSettings writes only the first eight entries.
    ''' </summary>
    Private m_arMru As StringCollection                     ' シェープファイル履歴
    ''' <summary>
    ''' Stored in the registry as 1 or 0, and LoadSettings treats any value other than 1 as False.
    ''' The other Boolean fields that are saved follow the same rule.
    ''' </summary>
    Private m_bLoadMValueAsAttrib As Boolean                ' M値(3次元)を属性として与えるか？
    ''' <summary>
    ''' Saved as its integer value and converted back without checking that the number names a
    ''' FieldType member.
    ''' </summary>
    Private m_eMValueFieldType As Shapelib.FieldType        ' M値の型
    ''' <summary>
    ''' No range is enforced; the number goes to and from the registry unchanged.
    ''' </summary>
    Private m_nMValueDec As Integer                         ' M値の小数点以下桁数
    ''' <summary>
    ''' Never left empty after LoadSettings, since a missing or blank stored value falls back to
    ''' "SOLID", the Init default.
    ''' </summary>
    Private m_szHatchPattern As String                      ' ハッチパターン
    ''' <summary>
    ''' Holds 0, 1 or 2 only by convention; neither the setter nor LoadSettings checks the range.
    ''' </summary>
    Private m_nShapeLayerMode As Integer                    ' シェープのレイヤ：0=作成、1=メニュー指定、2=式に従う
    Private m_nShapeLayerMethod As Integer                  ' シェープのレイヤ指定方法：0=メニュー指定、1=属性名
    ''' <summary>
    ''' Persisted through its own RegSave and RegLoad with the name "Shape", under IDS_REG_KEY
    ''' rather than the IDS_REG_KEY2 key that holds the other values.
    ''' </summary>
    Private m_oShapeLayerProperty As LayerMinimumProperty   ' シェープのレイヤプロパティ：メニュー指定
    ''' <summary>
    ''' Held in memory only, as LoadSettings and SaveSettings skip this list and the colour list.
    ''' ClearExp empties both in place.
    ''' </summary>
    Private m_arShapeLayerExp As ArrayList                  ' シェープのレイヤプロパティ：属性名
    ''' <summary>
    ''' SaveSettings writes this only when it is non-empty. Clearing it therefore leaves the older
    ''' saved name in the registry, and that name comes back on the next load.
    ''' </summary>
    Private m_szCurrentFieldName As String                  ' 現設定値：各レコードの属性の値
    ''' <summary>
    ''' Only its colour method and colour index are persisted, so anything else the Color carries is
    ''' not kept between sessions.
    ''' </summary>
    Private m_oShapeColor As Color                          ' シェープの色
    Private m_nShapeColorMode As Integer                    ' シェープの色：0=シェープデータ、1=メニュー指定、2=式に従う
    Private m_nShapeColorMethod As Integer                  ' シェープの色指定方法：0=メニュー指定、1=属性名
    Private m_arShapeColorExp As ArrayList                  ' シェープの色：属性名
    Private m_bHatchScaleAuto As Boolean                    ' ハッチパターンのスケール：True=自動、
    Private m_dHatchScale As Double                         ' ハッチパターンのファクタ値
    Private m_bLoadAttrib As Boolean                        ' 属性の指定：
    ''' <summary>
    ''' Saved as values named "0", "1" and so on in list order; blank names are dropped when loaded.
    ''' </summary>
    Private m_arAttribName As StringCollection              ' 属性名
    Private m_nAttribMode As Integer                        ' 属性の対象
    ''' <summary>
    ''' Persisted by its own RegSave and RegLoad under IDS_REG_KEY with the name "Attrib".
    ''' </summary>
    Private m_oAttdefStyleProperty As TextStyleMinimumProperty  ' 属性の文字スタイル
    Private m_bAttdefColorSameAsShape As Boolean            ' 属性の色＝シェープと同じ色にする
    Private m_eAttdefPosition As TextPositionProperty.TextPositionInBoundBlock   ' 属性のテキスト位置：境界ブロックに対して
    Private m_eAttdefStack As TextPositionProperty.MultiTextStack                ' 属性のテキスト位置：２行以上の場合

    ''' <summary>
    ''' This field and every text setting below it get values only from Init and the properties. No
    ''' registry entry backs them, so each new instance starts from the Init values.
    ''' </summary>
    Private m_bCreateText As Boolean                        ' テキストも作成するか？
    Private m_arTextAttribName As StringCollection          ' テキストの属性名
    Private m_oTextStyleProperty As TextStyleMinimumProperty    ' テキストのスタイルプロパティ
    Private m_nTextLayerMode As Integer                     ' テキストのレイヤ：0=作成、1=メニュー指定、2=式に従う
    Private m_oTextLayerProperty As LayerMinimumProperty    ' テキストのレイヤプロパティ：メニュー指定
    Private m_bTextColorSameAsShape As Boolean              ' テキストの色＝シェープと同じ色にする
    Private m_eTextPosition As TextPositionProperty.TextPositionInBoundBlock    ' テキストのテキスト位置：境界ブロックに対して
    Private m_eTextStack As TextPositionProperty.MultiTextStack                 ' テキストのテキスト位置：２行以上の場合

    ' *** コンストラクタ ************************************************************************

    Public Sub New()
        ' Init supplies the defaults, and LoadSettings later uses most of these values as
        ' fallbacks for entries it cannot find.
        Init()
    End Sub

    ' *** プロパティ定義 ************************************************************************

    ''' <summary>
    ''' シェープファイル名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shpfilename() As String
        Get
            ' Not persisted itself; LoadSettings sets it from the newest history entry when the
            ' history is not empty.
            Return m_szSHPFilename
        End Get
        Set(ByVal value As String)
            m_szSHPFilename = value
        End Set
    End Property

    ''' <summary>
    ''' シェープファイル履歴
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property mru() As StringCollection
        Get
            ' Returns the live collection rather than a copy, so adding to it directly skips the
            ' duplicate removal done by AddMru.
            Return m_arMru
        End Get
        Set(ByVal value As StringCollection)
            ' AddMru, LoadSettings and SaveSettings call members on this collection, so it must
            ' not be set to Nothing.
            m_arMru = value
        End Set
    End Property

    ''' <summary>
    ''' M値(3次元)を属性として与えるか？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsLoadMValueAsAttrib() As Boolean
        Get
            Return m_bLoadMValueAsAttrib
        End Get
        Set(ByVal value As Boolean)
            m_bLoadMValueAsAttrib = value
        End Set
    End Property

    ''' <summary>
    ''' M値の型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property mvalueFieldType() As Shapelib.FieldType
        Get
            Return m_eMValueFieldType
        End Get
        Set(ByVal value As Shapelib.FieldType)
            m_eMValueFieldType = value
        End Set
    End Property

    ''' <summary>
    ''' M値
    ''' </summary>
    ''' <value></value>
    ''' <returns>小数点以下桁数</returns>
    ''' <remarks></remarks>
    Public Property mvalueDec() As Integer
        Get
            Return m_nMValueDec
        End Get
        Set(ByVal value As Integer)
            m_nMValueDec = value
        End Set
    End Property

    ''' <summary>
    ''' ハッチパターン
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property hatchPattern() As String
        Get
            Return m_szHatchPattern
        End Get
        Set(ByVal value As String)
            m_szHatchPattern = value
        End Set
    End Property

    ''' <summary>
    ''' シェープのレイヤプロパティ：メニュー指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeLayerProperty() As LayerMinimumProperty
        Get
            Return m_oShapeLayerProperty
        End Get
        Set(ByVal value As LayerMinimumProperty)
            m_oShapeLayerProperty = value
        End Set
    End Property

    ''' <summary>
    ''' シェープのレイヤプロパティ：式に従う場合の指定方法
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeLayerMethod() As Integer
        Get
            Return m_nShapeLayerMethod
        End Get
        Set(ByVal value As Integer)
            m_nShapeLayerMethod = value
        End Set
    End Property

    ''' <summary>
    ''' シェープのレイヤ：0=作成、1=メニュー指定、2=式に従う
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeLayerMode() As Integer
        Get
            Return m_nShapeLayerMode
        End Get
        Set(ByVal value As Integer)
            m_nShapeLayerMode = value
        End Set
    End Property

    ''' <summary>
    ''' シェープのレイヤプロパティ：属性名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeLayerExp() As ArrayList
        Get
            Return m_arShapeLayerExp
        End Get
        Set(ByVal value As ArrayList)
            ' ClearExp clears whichever list is assigned here, so a caller's own ArrayList passed
            ' in is emptied too.
            m_arShapeLayerExp = value
        End Set
    End Property

    ''' <summary>
    ''' 現設定値：各レコードの属性の値
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property currentFieldName() As String
        Get
            Return m_szCurrentFieldName
        End Get
        Set(ByVal value As String)
            m_szCurrentFieldName = value
        End Set
    End Property

    ''' <summary>
    ''' シェープの色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeColor() As Color
        Get
            Return m_oShapeColor
        End Get
        Set(ByVal value As Color)
            m_oShapeColor = value
        End Set
    End Property

    ''' <summary>
    ''' シェープの色：0=シェープデータ、1=メニュー指定、2=式に従う
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeColorMode() As Integer
        Get
            Return m_nShapeColorMode
        End Get
        Set(ByVal value As Integer)
            m_nShapeColorMode = value
        End Set
    End Property

    ''' <summary>
    ''' シェープの色指定方法：0=メニュー指定、1=属性名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeColorMethod() As Integer
        Get
            Return m_nShapeColorMethod
        End Get
        Set(ByVal value As Integer)
            m_nShapeColorMethod = value
        End Set
    End Property

    ''' <summary>
    ''' シェープの色：属性名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property shapeColorExp() As ArrayList
        Get
            Return m_arShapeColorExp
        End Get
        Set(ByVal value As ArrayList)
            m_arShapeColorExp = value
        End Set
    End Property

    ''' <summary>
    ''' ハッチパターンのスケール：自動か？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsHatchScaleAuto() As Boolean
        Get
            Return m_bHatchScaleAuto
        End Get
        Set(ByVal value As Boolean)
            m_bHatchScaleAuto = value
        End Set
    End Property

    ''' <summary>
    ''' ハッチパターンのファクタ値
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property hatchScale() As Double
        Get
            Return m_dHatchScale
        End Get
        Set(ByVal value As Double)
            m_dHatchScale = value
        End Set
    End Property

    ''' <summary>
    ''' 属性の指定：属性を設定するか？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsLoadAttrib() As Boolean
        Get
            Return m_bLoadAttrib
        End Get
        Set(ByVal value As Boolean)
            m_bLoadAttrib = value
        End Set
    End Property

    ''' <summary>
    ''' 属性名のコレクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property attribNames() As StringCollection
        Get
            Return m_arAttribName
        End Get
        Set(ByVal value As StringCollection)
            ' LoadSettings and SaveSettings call Clear, Add and Count on this collection, so it
            ' must not be Nothing.
            m_arAttribName = value
        End Set
    End Property

    ''' <summary>
    ''' 属性の対象
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property attribMode() As Integer
        Get
            Return m_nAttribMode
        End Get
        Set(ByVal value As Integer)
            m_nAttribMode = value
        End Set
    End Property

    ''' <summary>
    ''' 属性の文字スタイルの主なプロパティ値
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property attdefStyleProperty() As TextStyleMinimumProperty
        Get
            Return m_oAttdefStyleProperty
        End Get
        Set(ByVal value As TextStyleMinimumProperty)
            m_oAttdefStyleProperty = value
        End Set
    End Property

    ''' <summary>
    ''' 属性の色＝シェープと同じ色にする
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsAttdefColorSameAsShape() As Boolean
        Get
            Return m_bAttdefColorSameAsShape
        End Get
        Set(ByVal value As Boolean)
            m_bAttdefColorSameAsShape = value
        End Set
    End Property

    ''' <summary>
    ''' 属性のテキスト位置：境界ブロックに対して
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property attdefPosition() As TextPositionProperty.TextPositionInBoundBlock
        Get
            Return m_eAttdefPosition
        End Get
        Set(ByVal value As TextPositionProperty.TextPositionInBoundBlock)
            m_eAttdefPosition = value
        End Set
    End Property

    ''' <summary>
    ''' 属性のテキスト位置：２行以上の場合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property attdefStack() As TextPositionProperty.MultiTextStack
        Get
            Return m_eAttdefStack
        End Get
        Set(ByVal value As TextPositionProperty.MultiTextStack)
            m_eAttdefStack = value
        End Set
    End Property

    ''' <summary>
    ''' テキストも作成するか？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsCreateText() As Boolean
        Get
            Return m_bCreateText
        End Get
        Set(ByVal value As Boolean)
            m_bCreateText = value
        End Set
    End Property

    ''' <summary>
    ''' テキストの属性名のコレクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property textAttribName() As StringCollection
        Get
            Return m_arTextAttribName
        End Get
        Set(ByVal value As StringCollection)
            m_arTextAttribName = value
        End Set
    End Property

    ''' <summary>
    ''' テキストの文字スタイル：主なプロパティ値
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property textStyleProperty() As TextStyleMinimumProperty
        Get
            Return m_oTextStyleProperty
        End Get
        Set(ByVal value As TextStyleMinimumProperty)
            m_oTextStyleProperty = value
        End Set
    End Property

    ''' <summary>
    ''' テキストのレイヤ：0=作成、1=メニュー指定、2=式に従う
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property textLayerMode() As Integer
        Get
            Return m_nTextLayerMode
        End Get
        Set(ByVal value As Integer)
            m_nTextLayerMode = value
        End Set
    End Property

    ''' <summary>
    ''' テキストのレイヤプロパティ：メニュー指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property textLayerProperty() As LayerMinimumProperty
        Get
            Return m_oTextLayerProperty
        End Get
        Set(ByVal value As LayerMinimumProperty)
            m_oTextLayerProperty = value
        End Set
    End Property

    ''' <summary>
    ''' テキストの色＝シェープと同じ色にする
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsTextColorSameAsShape() As Boolean
        Get
            Return m_bTextColorSameAsShape
        End Get
        Set(ByVal value As Boolean)
            m_bTextColorSameAsShape = value
        End Set
    End Property

    ''' <summary>
    ''' テキストのテキスト位置：境界ブロックに対して
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property textPosition() As TextPositionProperty.TextPositionInBoundBlock
        Get
            Return m_eTextPosition
        End Get
        Set(ByVal value As TextPositionProperty.TextPositionInBoundBlock)
            m_eTextPosition = value
        End Set
    End Property

    ''' <summary>
    ''' テキストのテキスト位置：２行以上の場合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property textStack() As TextPositionProperty.MultiTextStack
        Get
            Return m_eTextStack
        End Get
        Set(ByVal value As TextPositionProperty.MultiTextStack)
            m_eTextStack = value
        End Set
    End Property


    ' *** メソッド ******************************************************************************

    '==============================================================================
    ' 機能：構造体メンバー変数を初期化する
    ' 引数：なし
    ' 戻値：なし
    ' 備考：
    '==============================================================================
    Public Sub Init()
        ' Every collection and property object is replaced by a new instance, so references
        ' obtained earlier through the properties stop tracking this object. m_szSHPFilename is
        ' not reset.
        m_bLoadMValueAsAttrib = True
        m_eMValueFieldType = Shapelib.FieldType.FTString
        m_nMValueDec = 0
        m_arMru = New StringCollection
        ' Also the value LoadSettings restores when the stored pattern is blank.
        m_szHatchPattern = "SOLID"
        m_oShapeLayerProperty = New LayerMinimumProperty("")
        m_nShapeLayerMode = 0
        m_nShapeLayerMethod = 0
        m_arShapeLayerExp = New ArrayList
        m_szCurrentFieldName = String.Empty
        ' Index 256 with ByAci. LoadSettings does not fall back to this value but to index 7 when
        ' no colour is saved.
        m_oShapeColor = Color.FromColorIndex(ColorMethod.ByAci, 256)
        m_nShapeColorMode = 0
        m_nShapeColorMethod = 0
        m_arShapeColorExp = New ArrayList
        ' Auto scaling and the factor are saved as separate entries, so the factor is kept even
        ' while auto is on.
        m_bHatchScaleAuto = True
        m_dHatchScale = 1.0
        m_bLoadAttrib = True
        m_nAttribMode = 0
        m_arAttribName = New StringCollection
        m_oAttdefStyleProperty = New Global.norroTec.SYVAVIA.Acadlib.TextStyleMinimumProperty
        m_bAttdefColorSameAsShape = False
        ' Attribute and text placement both default to TPBB_MC with vertical stacking.
        m_eAttdefPosition = TextPositionProperty.TextPositionInBoundBlock.TPBB_MC
        m_eAttdefStack = TextPositionProperty.MultiTextStack.MTS_VERT

        m_bCreateText = False
        m_arTextAttribName = New StringCollection
        m_oTextStyleProperty = New Global.norroTec.SYVAVIA.Acadlib.TextStyleMinimumProperty
        m_nTextLayerMode = 0
        m_oTextLayerProperty = New LayerMinimumProperty("")
        m_bTextColorSameAsShape = False
        m_eTextPosition = TextPositionProperty.TextPositionInBoundBlock.TPBB_MC
        m_eTextStack = TextPositionProperty.MultiTextStack.MTS_VERT
    End Sub

    ''' <summary>
    ''' 式をクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearExp()
        ' Clears the two lists in place, so callers holding the same ArrayList objects see them
        ' emptied.
        m_arShapeLayerExp.Clear()
        m_arShapeColorExp.Clear()
    End Sub

    '==============================================================================
    ' 機能：シェープファイル履歴にパスを追加する
    ' 引数：path I   :パス
    ' 戻値：なし
    ' 備考：
    '==============================================================================
    Public Sub AddMru(ByVal path As String)
        ' An existing copy of the path is removed before it is inserted at the front. For example,
        ' adding A, then B, then A gives A, B, and only the first eight survive SaveSettings.
        m_arMru.Remove(path)
        ' The Remove before this compares strings case-sensitively, so paths differing only in
        ' letter case stay as separate entries.
        m_arMru.Insert(0, path)
    End Sub

    '==============================================================================
    ' 機能：レジストリから設定を読み込む
    ' 引数：なし
    ' 戻値：True=成功, False=失敗
    ' 備考：
    '==============================================================================
    Public Function LoadSettings() As Boolean
        ' The result is False only when the key is missing. An exception is shown in a message box
        ' and leaves the result True, with the fields read before it already updated.
        LoadSettings = True
        Dim reg As Microsoft.Win32.RegistryKey = Nothing
        Try
            Dim regChild As Microsoft.Win32.RegistryKey = Nothing
            Dim szValue As String
            Dim keys As String()
            Dim szKey As String
            Dim nValue As Integer
            Dim i As Integer
            Try
                ' OpenSubKey opens the key read-only and returns Nothing, rather than throwing,
                ' when the key does not exist.
                reg = My.Computer.Registry.CurrentUser.OpenSubKey(My.Resources.IDS_REG_KEY2)
                If reg Is Nothing Then
                    LoadSettings = False
                    ' Exit Try leaves every field as it was. The outer Finally still runs but has
                    ' no key to close.
                    Exit Try
                End If
                ' M値(3次元)を属性として与えるか？
                If m_bLoadMValueAsAttrib Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                ' The current flag is the fallback. A stored 1 means True and any other number,
                ' such as 2, means False.
                nValue = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_LOAD_MVALUE, nValue))
                If nValue = 1 Then
                    m_bLoadMValueAsAttrib = True
                Else
                    m_bLoadMValueAsAttrib = False
                End If
                ' M値の型
                m_eMValueFieldType = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_MVALUE_FIELDTYPE, CInt(m_eMValueFieldType)))
                ' M値の小数点以下桁数
                m_nMValueDec = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_MVALUE_DEC, m_nMValueDec))
                ' シェープファイルの履歴
                m_arMru.Clear()
                ' The list was just cleared, so a missing history subkey leaves it empty and
                ' leaves shpfilename untouched.
                regChild = reg.OpenSubKey(My.Resources.IDS_REG_ENTRY_MRU)
                If regChild IsNot Nothing Then
                    keys = regChild.GetValueNames
                    ' The names come in no set order under Mono; by number, "0" (the newest) is first.
                    Array.Sort(keys, Function(x, y) Val(x).CompareTo(Val(y)))
                    ' Comparing with Val puts "10" after "2", which a text sort would not. A name
                    ' that is not a number counts as 0.
                    For Each szKey In keys
                        ' Value names are taken in that numeric order, not as GetValueNames returns
                        ' them. Empty or missing values are skipped rather than kept as blank entries.
                        szValue = CStr(regChild.GetValue(szKey, Nothing))
                        If Not String.IsNullOrEmpty(szValue) Then
                            m_arMru.Add(szValue)
                        End If
                    Next szKey
                    regChild.Close()
                    If 0 < m_arMru.Count Then
                        ' The newest path becomes the current file name, replacing whatever
                        ' shpfilename held.
                        m_szSHPFilename = m_arMru(0)
                    End If
                End If
                ' ハッチパターン
                m_szHatchPattern = CStr(reg.GetValue(My.Resources.IDS_REG_ENTRY_HATCH_PATTERN, m_szHatchPattern))
                ' A blank stored value falls back to "SOLID", so later code never sees an empty
                ' pattern from here.
                If String.IsNullOrEmpty(m_szHatchPattern) Then
                    m_szHatchPattern = "SOLID"
                End If
                ' シェープのレイヤプロパティ：プロパティ
                m_oShapeLayerProperty.RegLoad(My.Resources.IDS_REG_KEY, "Shape")
                ' シェープのレイヤ：0=作成、1=メニュー指定、2=式に従う
                m_nShapeLayerMode = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_LAYER_MODE, m_nShapeLayerMode))
                ' シェープのレイヤプロパティ：式に従う指定方法：0=現設定値を入力、1=属性名を入力
                m_nShapeLayerMethod = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_LAYER_METHOD, m_nShapeLayerMethod))
                ' 式：現設定値の属性名
                m_szCurrentFieldName = CStr(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_ATTRIB_NAME, m_szCurrentFieldName))
                ' シェープの色
                nValue = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_ACADCOLORMETHOD, ColorMethod.ByAci))
                ' Unlike the other entries, the colour falls back to a fixed ByAci and index 7,
                ' not to the current m_oShapeColor.
                i = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_ACADCOLORINDEX, 7))
                ' A true colour is stored as ByColor with its index only; it loads as that ACI index.
                If nValue = ColorMethod.ByColor Then nValue = ColorMethod.ByAci
                ' CShort throws for an index outside the Short range, which ends the load through
                ' the Catch.
                m_oShapeColor = Color.FromColorIndex(CType(nValue, ColorMethod), CShort(i))
                ' シェープの色：0=シェープデータ、1=メニュー指定、2=式に従う
                m_nShapeColorMode = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_COLOR_MODE, m_nShapeColorMode))
                ' シェープの色指定方法：0=現設定値を入力、1=属性名を入力
                m_nShapeColorMethod = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_SHAPE_COLOR_METHOD, m_nShapeColorMethod))
                ' ハッチパターンのスケール
                If m_bHatchScaleAuto Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                nValue = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_HATCH_SCALE_AUTO, nValue))
                If nValue = 1 Then
                    m_bHatchScaleAuto = True
                Else
                    m_bHatchScaleAuto = False
                End If
                ' ハッチパターンのスケール：ファクタ
                m_dHatchScale = CDbl(reg.GetValue(My.Resources.IDS_REG_ENTRY_HATCH_SCALE, m_dHatchScale))
                ' 属性を設定するか？
                If m_bLoadAttrib Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                ' Same 1-or-0 rule as the M-value flag, with the current flag as the fallback.
                nValue = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_LOAD_ATTRIB, nValue))
                If nValue = 1 Then
                    m_bLoadAttrib = True
                Else
                    m_bLoadAttrib = False
                End If
                ' 属性名
                m_arAttribName.Clear()
                ' Unlike the history, these names are added in the order GetValueNames returns
                ' them, with no numeric sort, and blank values are skipped.
                regChild = reg.OpenSubKey(My.Resources.IDS_REG_ID_ATTRIB_NAMES)
                If regChild IsNot Nothing Then
                    keys = regChild.GetValueNames
                    For Each szKey In keys
                        szValue = CStr(regChild.GetValue(szKey, Nothing))
                        If Not String.IsNullOrEmpty(szValue) Then
                            m_arAttribName.Add(szValue)
                        End If
                    Next szKey
                    regChild.Close()
                End If
                ' 属性の対象：0=すべて、1=ポイント
                m_nAttribMode = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_ATTRIB_MODE, m_nAttribMode))
                ' 属性の文字スタイル：文字スタイル
                m_oAttdefStyleProperty.RegLoad(My.Resources.IDS_REG_KEY, "Attrib")
                ' 属性の色＝シェープと同じ色にする
                If m_bAttdefColorSameAsShape Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                nValue = CInt(reg.GetValue(My.Resources.IDS_REG_ENTRY_ATTDEF_COLOR_SAME_AS_SHAPE, nValue))
                If nValue = 1 Then
                    m_bAttdefColorSameAsShape = True
                Else
                    m_bAttdefColorSameAsShape = False
                End If
                ' 属性：テキスト位置、境界ブロックに対して
                m_eAttdefPosition = CType(reg.GetValue(My.Resources.IDS_REG_ENTRY_ATTRIB_TEXTPOS_BBLOCK, _
                    CInt(m_eAttdefPosition)), TextPositionProperty.TextPositionInBoundBlock)
                ' 属性：テキスト位置、2行以上の場合
                m_eAttdefStack = CType(reg.GetValue(My.Resources.IDS_REG_ENTRY_ATTRIB_TEXTPOS_STACK, _
                    CInt(m_eAttdefStack)), TextPositionProperty.MultiTextStack)
            Catch ex As Exception
                ' The message box takes the place of propagation, so the caller sees only the
                ' Boolean result.
                SYVAVIA.WelviDorlib.ErrMsgBox("LoadSettings", ex.Message, _
                    My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        Finally
            ' Runs after success, after an exception and after the missing-key exit; the child
            ' keys are closed inside the Try.
            If reg IsNot Nothing Then
                reg.Close()
            End If
        End Try
    End Function

    '==============================================================================
    ' 機能：レジストリに設定を保存する
    ' 引数：なし
    ' 戻値：なし
    ' 備考：
    '==============================================================================
    Public Sub SaveSettings()
        Dim reg As Microsoft.Win32.RegistryKey = Nothing
        Try
            Dim regChild As Microsoft.Win32.RegistryKey = Nothing
            Dim szValue As String
            Dim nValue As Integer
            Dim i As Integer
            Dim nSize As Integer
            Try
                ' CreateSubKey opens the key for writing or creates it, so saving works even when
                ' nothing has been stored yet.
                reg = My.Computer.Registry.CurrentUser.CreateSubKey(My.Resources.IDS_REG_KEY2)
                ' Exit Sub still passes through the outer Finally.
                If reg Is Nothing Then Exit Sub
                ' M値(3次元)を属性として与えるか？
                If m_bLoadMValueAsAttrib Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                ' Written as 1 or 0, the form LoadSettings reads back.
                reg.SetValue(My.Resources.IDS_REG_ENTRY_LOAD_MVALUE, nValue)
                ' M値の型
                reg.SetValue(My.Resources.IDS_REG_ENTRY_MVALUE_FIELDTYPE, CInt(m_eMValueFieldType))
                ' M値の小数点以下桁数
                reg.SetValue(My.Resources.IDS_REG_ENTRY_MVALUE_DEC, m_nMValueDec)
                ' シェープファイルの履歴
                ' The old entries are dropped first, so a shorter history leaves none behind.
                reg.DeleteSubKey(My.Resources.IDS_REG_ENTRY_MRU, False)
                ' For example, 10 paths give nSize 8 and then 7, so values "0" to "7" hold
                ' m_arMru(0) to m_arMru(7). With no paths the subkey is not recreated, and
                ' LoadSettings finds an empty history.
                nSize = m_arMru.Count
                If 0 < nSize Then
                    If 8 < nSize Then
                        nSize = 8
                    End If
                    nSize = nSize - 1
                    regChild = reg.CreateSubKey(My.Resources.IDS_REG_ENTRY_MRU)
                    If regChild IsNot Nothing Then
                        For i = 0 To nSize
                            szValue = m_arMru(i)
                            regChild.SetValue(i.ToString, szValue)
                        Next
                        regChild.Close()
                    End If
                End If
                ' ハッチパターン
                If Not String.IsNullOrEmpty(m_szHatchPattern) Then
                    ' An empty pattern is not written, so the last stored pattern stays in the
                    ' registry.
                    reg.SetValue(My.Resources.IDS_REG_ENTRY_HATCH_PATTERN, m_szHatchPattern)
                End If
                ' シェープのレイヤプロパティ：プロパティ
                m_oShapeLayerProperty.RegSave(My.Resources.IDS_REG_KEY, "Shape")
                ' シェープのレイヤ：0=作成、1=メニュー指定、2=式に従う
                reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_LAYER_MODE, m_nShapeLayerMode)
                ' シェープのレイヤプロパティ：式に従う指定方法：0=現設定値を入力、1=属性名を入力
                reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_LAYER_METHOD, m_nShapeLayerMethod)
                ' 式：現設定値の属性名
                If Not String.IsNullOrEmpty(m_szCurrentFieldName) Then
                    reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_ATTRIB_NAME, m_szCurrentFieldName)
                End If
                ' シェープの色
                reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_ACADCOLORMETHOD, CInt(m_oShapeColor.ColorMethod))
                ' Only the index is written here; the colour method is saved beside it.
                ' LoadSettings rebuilds the colour from both through FromColorIndex, with ByAci in
                ' place of ByColor.
                reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_ACADCOLORINDEX, m_oShapeColor.ColorIndex)
                ' シェープの色：0=シェープデータ、1=メニュー指定、2=式に従う
                reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_COLOR_MODE, m_nShapeColorMode)
                ' シェープの色指定方法：0=現設定値を入力、1=属性名を入力
                reg.SetValue(My.Resources.IDS_REG_ENTRY_SHAPE_COLOR_METHOD, m_nShapeColorMethod)
                ' ハッチパターンのスケール
                If m_bHatchScaleAuto Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                reg.SetValue(My.Resources.IDS_REG_ENTRY_HATCH_SCALE_AUTO, nValue)
                ' ハッチパターンのスケール：ファクタ
                reg.SetValue(My.Resources.IDS_REG_ENTRY_HATCH_SCALE, m_dHatchScale)
                ' 属性を設定するか？
                If m_bLoadAttrib Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                reg.SetValue(My.Resources.IDS_REG_ENTRY_LOAD_ATTRIB, nValue)
                ' 属性名
                reg.DeleteSubKey(My.Resources.IDS_REG_ID_ATTRIB_NAMES, False)
                ' The subkey is recreated even for an empty list. With no names nSize is -1 and
                ' the loop writes nothing, so LoadSettings finds an empty key.
                regChild = reg.CreateSubKey(My.Resources.IDS_REG_ID_ATTRIB_NAMES)
                If regChild IsNot Nothing Then
                    nSize = m_arAttribName.Count - 1
                    For i = 0 To nSize
                        ' Value names follow list positions, so three names become "0", "1" and
                        ' "2".
                        regChild.SetValue(i.ToString, m_arAttribName(i))
                    Next
                    regChild.Close()
                End If
                ' 属性の対象：0=すべて、1=ポイント
                reg.SetValue(My.Resources.IDS_REG_ENTRY_ATTRIB_MODE, m_nAttribMode)
                ' 属性の文字スタイル：文字スタイル
                m_oAttdefStyleProperty.RegSave(My.Resources.IDS_REG_KEY, "Attrib")
                ' 属性の色＝シェープと同じ色にする
                If m_bAttdefColorSameAsShape Then
                    nValue = 1
                Else
                    nValue = 0
                End If
                reg.SetValue(My.Resources.IDS_REG_ENTRY_ATTDEF_COLOR_SAME_AS_SHAPE, nValue)
                ' 属性：テキスト位置、境界ブロックに対して
                reg.SetValue(My.Resources.IDS_REG_ENTRY_ATTRIB_TEXTPOS_BBLOCK, CInt(m_eAttdefPosition))
                ' 属性：テキスト位置、2行以上の場合
                reg.SetValue(My.Resources.IDS_REG_ENTRY_ATTRIB_TEXTPOS_STACK, CInt(m_eAttdefStack))
            Catch ex As Exception
                ' Entries written before the failure stay in the registry, so a save can end
                ' part-way through.
                SYVAVIA.WelviDorlib.ErrMsgBox("SaveSettings", ex.Message, _
                    My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
        Finally
            ' Closing the parent key happens on every exit, including Exit Sub and an exception.
            If reg IsNot Nothing Then
                reg.Close()
            End If
        End Try
    End Sub

End Class
End Namespace
