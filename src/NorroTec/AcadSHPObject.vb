' Holds one shapefile record converted for AutoCAD. SetData copies the vertex arrays out of a
' native SHPObject into AcadSHPSinglePart objects, splitting them at the part start indices and
' marking polygon rings as outer or inner by their winding. It also keeps the record's header
' extents and M range. DBF attribute pairs are added afterwards through AddFieldValue and read
' back as a name-to-value dictionary. DrawPart draws every part and hatches each outer ring
' together with the inner rings that follow it. When field values exist, it also places
' attributes, M-value labels and plain text around the extents, then wraps the collected ids in a
' block or attaches XData or XRecords built by GetResbuf, so SetData and AddFieldValue must run
' before DrawPart.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports norroTec.SYVAVIA.Acadlib.AcadApi
Imports norroTec.SYVAVIA.WelviDorlib.CommonModule
Imports norroTec.SYVAVIA.Acadlib.ERROR_STATUS


Namespace NorroTec

    ''' <summary>
    ''' Shape record with its parts, extents and DBF values; the parts and extents are filled by
    ''' SetData and the field list by AddFieldValue, and DrawPart reads all of them.
    ''' </summary>
    Public Class AcadSHPObject
        Private m_eType As Shapelib.ShapeType '形状タイプ
        Private m_nShapeId As Integer '形状ID
        ''' <summary>
        ''' Items are AcadSHPSinglePart; SetData replaces the whole collection, so calling it again
        ''' does not add to earlier parts.
        ''' </summary>
        Private m_arPart As New Collection '各パートデータ(AcadSHPSinglePart)
        ''' <summary>
        ''' Set only from the header minimum and maximum in SetData, not from the copied vertices.
        ''' </summary>
        Private m_oBoundBlock As New BoundBlock3d 'データバウンディングボックス
        Private m_dMValueMin As Double '点のM値最小値
        Private m_dMValueMax As Double '点のM値最大値


        ''' <summary>
        ''' Stays Nothing until AddFieldValue or the setter runs; GetFieldValueDictionary and
        ''' GetResbuf both return Nothing in that state.
        ''' </summary>
        Private m_arDBFFieldVal As Collection = Nothing '各属性項目とデータ(DBFFieldValuePair)
        ''' <summary>
        ''' Default Point3d is the origin, so an object never passed through SetData reports a
        ''' zero-size extent at the origin.
        ''' </summary>
        Private m_pntMin As New Point3d 'shape最小値
        Private m_pntMax As New Point3d 'shape最大値
        '------------------------------------
        '機能:コンストラクタ
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Sub New()

        End Sub
        '------------------------------------
        '機能:コンストラクタ
        '引数:SHPObjectクラスオブジェクト
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Sub New(ByVal shpObj As Shapelib.SHPObject)
            SetData(shpObj)
        End Sub

        '------------------------------------
        '機能:SHPObjectからデータ設定
        '引数:SHPObjectクラスオブジェクト
        '戻値:なし
        '備考:頂点は呼び出し側がSHPDestroyObjectする前にコピーする
        '   :Z値はZタイプのみ、M値はMタイプのみ
        '------------------------------------
        Public Sub SetData(ByVal shpObj As Shapelib.SHPObject)
            ' Only Z types copy padfZ and only M types copy padfM; plain 2D types, and types not
            ' listed, leave Z at 0 with no M values and no ring type.
            Dim hasZ, hasM, isPolygon As Boolean
            Select Case shpObj.eType
                Case Shapelib.ShapeType.SHPT_POINTZ, Shapelib.ShapeType.SHPT_MULTIPOINTZ, Shapelib.ShapeType.SHPT_POLYLINEZ
                    hasZ = True
                Case Shapelib.ShapeType.SHPT_POLYGONZ
                    hasZ = True
                    isPolygon = True
                Case Shapelib.ShapeType.SHPT_POINTM, Shapelib.ShapeType.SHPT_MULTIPOINTM, Shapelib.ShapeType.SHPT_POLYLINEM
                    hasM = True
                Case Shapelib.ShapeType.SHPT_POLYGONM
                    hasM = True
                    isPolygon = True
                Case Shapelib.ShapeType.SHPT_POLYGON
                    isPolygon = True
            End Select
            m_eType = shpObj.eType
            m_nShapeId = shpObj.nShapeId
            ' A fresh collection is assigned so that reusing this object for another record starts
            ' with no parts.
            m_arPart = New Collection

            Dim nVertices As Integer = shpObj.nVertices
            ' With nVertices 0 each array is declared with upper bound -1, which gives an empty
            ' array, and the copy below is skipped.
            Dim adX(nVertices - 1), adY(nVertices - 1), adZ(nVertices - 1), adM(nVertices - 1) As Double
            If 0 < nVertices Then
                ' Marshal.Copy reads nVertices doubles from each native pointer into managed
                ' arrays, so later code never touches the native memory.
                System.Runtime.InteropServices.Marshal.Copy(shpObj.padfX, adX, 0, nVertices)
                System.Runtime.InteropServices.Marshal.Copy(shpObj.padfY, adY, 0, nVertices)
                If hasZ Then System.Runtime.InteropServices.Marshal.Copy(shpObj.padfZ, adZ, 0, nVertices)
                If hasM Then System.Runtime.InteropServices.Marshal.Copy(shpObj.padfM, adM, 0, nVertices)
            End If
            ' 点・マルチポイントはパートを持たないので全頂点で1パート
            Dim anPartStart() As Integer = {0}
            ' Records with parts replace the default start list; for example nParts 2 with starts
            ' {0,4} and 10 vertices gives parts of vertices 0..3 and 4..9.
            If 0 < shpObj.nParts Then
                ReDim anPartStart(shpObj.nParts - 1)
                System.Runtime.InteropServices.Marshal.Copy(shpObj.paPartStart, anPartStart, 0, shpObj.nParts)
            End If
            For iPart As Integer = 0 To anPartStart.Length - 1
                Dim iEnd As Integer = nVertices
                ' A part ends where the next part starts, and the last part ends at nVertices.
                If iPart < anPartStart.Length - 1 Then iEnd = anPartStart(iPart + 1)
                ' 頂点のないパートは作らない
                If iEnd <= anPartStart(iPart) Then Continue For
                Dim part As New AcadSHPSinglePart
                For iVertex As Integer = anPartStart(iPart) To iEnd - 1
                    ' Z comes from adZ, which is all zeros unless the type has Z.
                    part.coords.Add(New Point3d(adX(iVertex), adY(iVertex), adZ(iVertex)))
                    ' mValues stays empty for non-M types, and DrawPart relies on that when it
                    ' compares mValues and coords counts.
                    If hasM Then part.mValues.Add(adM(iVertex))
                Next
                ' ポリゴンは右回りが外周、左回りが穴
                If isPolygon Then
                    ' Follows the shapefile convention that clockwise rings are outer boundaries;
                    ' the result decides how DrawPart groups rings for hatching.
                    If IsClockwise(part.coords) Then
                        part.type = Shapelib.PartType.SHPP_OUTERRING
                    Else
                        part.type = Shapelib.PartType.SHPP_INNERRING
                    End If
                End If
                m_arPart.Add(part)
            Next

            ' The extents come from the record header fields, and Z is included even for 2D types,
            ' where it is whatever the header holds.
            m_pntMin = New Point3d(shpObj.dfXMin, shpObj.dfYMin, shpObj.dfZMin)
            m_pntMax = New Point3d(shpObj.dfXMax, shpObj.dfYMax, shpObj.dfZMax)
            m_dMValueMin = shpObj.dfMMin
            m_dMValueMax = shpObj.dfMMax
            ' The bound block is updated in place instead of being replaced, so a BoundBlock3d
            ' previously handed out through bbox sees the new box.
            m_oBoundBlock.Set(m_pntMin, m_pntMax)
        End Sub

        '------------------------------------
        '機能:バウンディングボックス上の文字挿入位置取得
        '引数:pnt=挿入位置(戻り)、min/max=バウンディングボックス、position=配置
        '戻値:なし
        '備考:左上(TL)～右下(BR)、中央は中間点
        '------------------------------------
        Private Shared Sub GetInsPos(ByRef pnt As Point3d, ByVal min As Point3d, ByVal max As Point3d, _
                                     ByVal position As TextPositionProperty.TextPositionInBoundBlock)
            ' The centre is the default, so the middle-column and middle-row positions need no
            ' case of their own.
            Dim x As Double = (min.X + max.X) / 2
            Dim y As Double = (min.Y + max.Y) / 2
            ' The X is chosen by the column of the position, left or right edge; for example min
            ' (0,0,5), max (10,4,9) and TPBB_TL give X 0.
            Select Case position
                Case TextPositionProperty.TextPositionInBoundBlock.TPBB_TL, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_ML, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_BL
                    x = min.X
                Case TextPositionProperty.TextPositionInBoundBlock.TPBB_TR, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_MR, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_BR
                    x = max.X
            End Select
            ' The Y is chosen by the row, top or bottom; with the same box, TL gives (0,4,5), BR
            ' gives (10,0,5) and the middle-centre position gives (5,2,5).
            Select Case position
                Case TextPositionProperty.TextPositionInBoundBlock.TPBB_TL, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_TC, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_TR
                    y = max.Y
                Case TextPositionProperty.TextPositionInBoundBlock.TPBB_BL, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_BC, _
                     TextPositionProperty.TextPositionInBoundBlock.TPBB_BR
                    y = min.Y
            End Select
            ' The Z is always taken from min, never from max.
            pnt = New Point3d(x, y, min.Z)
        End Sub

        '------------------------------------
        '機能:Shapeタイプ設定・取得
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Property type() As Shapelib.ShapeType
            Set(ByVal ArgValue As Shapelib.ShapeType)
                m_eType = ArgValue
            End Set
            Get
                Return m_eType
            End Get
        End Property

        '------------------------------------
        '機能:ShapeID設定・取得
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Property id() As Integer
            Set(ByVal ArgValue As Integer)
                m_nShapeId = ArgValue
            End Set
            Get
                Return m_nShapeId
            End Get
        End Property

        '------------------------------------
        '機能:AcadSHPSinglePart配列取得
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Property parts() As Collection
            Set(ByVal value As Collection)
                ' Replaces the part list wholesale; the extents and bound block are not
                ' recomputed.
                m_arPart = value
            End Set
            Get
                Return m_arPart
            End Get
        End Property

        '------------------------------------
        '機能:データバウンディングボックス取得
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Property bbox() As BoundBlock3d
            Set(ByVal value As BoundBlock3d)
                ' Setting this does not change shapeMinPoint or shapeMaxPoint, which DrawPart uses
                ' for label placement.
                m_oBoundBlock = value
            End Set
            Get
                Return m_oBoundBlock
            End Get
        End Property

        '------------------------------------
        '機能:点のM最小値設定・取得
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Property mValueMin() As Double
            Set(ByVal value As Double)
                m_dMValueMin = value
            End Set
            Get
                Return m_dMValueMin
            End Get
        End Property

        '------------------------------------
        '機能:点のM最大値設定・取得
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Property mValueMax() As Double
            Set(ByVal value As Double)
                m_dMValueMax = value
            End Set
            Get
                Return m_dMValueMax
            End Get
        End Property

        '------------------------------------
        '機能:各属性項目とデータコレクション設定・取得
        '引数:なし
        '戻値:なし
        '備考:各データは、dbfFieldValue型
        '------------------------------------
        Public Property dbfFieldValue() As Collection
            Set(ByVal value As Collection)
                m_arDBFFieldVal = value
            End Set
            Get
                Return m_arDBFFieldVal
            End Get
        End Property

        '------------------------------------
        '機能:Shape最小値
        '引数:なし
        '戻値:なし
        '備考:プロパティが設定されていない場合は、Point3d.Origin
        '------------------------------------
        Public ReadOnly Property shapeMinPoint() As Point3d
            Get
                ' Set only in SetData; DrawPart takes the label anchor from this point and
                ' shapeMaxPoint.
                Return m_pntMin
            End Get
        End Property

        '------------------------------------
        '機能:Shape最大値
        '引数:なし
        '戻値:なし
        '備考:プロパティが設定されていない場合は、Point3d.Origin
        '------------------------------------
        Public ReadOnly Property shapeMaxPoint() As Point3d
            Get
                Return m_pntMax
            End Get
        End Property

        '------------------------------------
        '機能:属性項目とデータ追加
        '引数:DBFFieldValuePairクラスオブジェクト
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Sub AddFieldValue(ByVal src As Shapelib.DBFFieldValuePair)
            ' The collection is created on first use, so m_arDBFFieldVal is non-empty only after
            ' at least one call.
            If m_arDBFFieldVal Is Nothing Then
                m_arDBFFieldVal = New Collection
            End If
            m_arDBFFieldVal.Add(src)
        End Sub

        '------------------------------------
        '機能:データクラスから属性項目とデータの辞書
        '引数:なし
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Function GetFieldValueDictionary() As StringDictionary
            ' Both the unset and the empty case return Nothing, which DrawPart treats as "no
            ' attribute output".
            If m_arDBFFieldVal Is Nothing Then Return Nothing
            If m_arDBFFieldVal.Count <= 0 Then Return Nothing
            Dim dict As StringDictionary = Nothing
            Try
                dict = New StringDictionary()
                For Each fval As Shapelib.DBFFieldValuePair In m_arDBFFieldVal
                    ' StringDictionary keys are case-insensitive, and a repeated field name
                    ' throws; the catch shows the error and the partly filled dictionary is still
                    ' returned.
                    dict.Add(fval.field.name, fval.value)
                Next
            Catch ex As System.Exception
                ErrMsgBox("GetFieldValueDictionary", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
            Return dict
        End Function

        '------------------------------------
        '機能:LayerProperty辞書
        '引数:レイヤープロパティコレクション
        '戻値:なし
        '備考:なし
        '------------------------------------
        Public Function GetLayerDictionary(ByVal arLayeProp As ArrayList) As Dictionary(Of String, SYVAVIA.Acadlib.LayerMinimumProperty)
            ' The result is keyed by layer name; a duplicate name throws inside the loop, and the
            ' dictionary holding the entries before it is returned after the message box.
            If arLayeProp.Count <= 0 Then Return Nothing
            Dim dict As Dictionary(Of String, SYVAVIA.Acadlib.LayerMinimumProperty) = Nothing
            Try
                dict = New Dictionary(Of String, SYVAVIA.Acadlib.LayerMinimumProperty)
                For Each prop As SYVAVIA.Acadlib.LayerMinimumProperty In arLayeProp
                    dict.Add(prop.layername, prop)
                Next
            Catch ex As System.Exception
                ErrMsgBox("GetLayerDictionary", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try
            Return dict
        End Function

        '------------------------------------
        '機能:パート描画
        '引数:optionValue=描画オプション
        '   :hatchScale=ハッチングの尺度
        '戻値:作成されたAutoCADエンティティのObjectID
        '備考:なし
        '------------------------------------
        Public Function DrawPart(ByVal optionValue As ShapeLoadOption, _
                                    ByVal hatchScale As Double, _
                                    Optional ByVal xrecname As String = "", _
                                    Optional ByVal szBlockname As String = "") As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            ' Replaced by each part's Draw result, so after the loop it holds the last part's ids,
            ' and that is what the function returns.
            Dim resultId As New ObjectIdCollection
            Dim outerHatchId As ObjectId
            Dim innerHatchIds As New ObjectIdCollection
            ' Gathers every entity made for this shape, including parts, hatches and attributes,
            ' as the content for the block or for XData/XRecord attachment.
            Dim hostIds As New ObjectIdCollection
            Dim arShapeColorExp As ArrayList
            Dim arShapeLayerExp As ArrayList
            Dim layerExp As ShapeLayerExpression
            Dim arWidth() As Double
            Dim attrib As AttributeReference
            Dim isUseFieldValue As Boolean
            ' A single parameter object is shared by all parts, so a layer or colour set for one
            ' part stays in effect for later parts unless an expression overrides it.
            Dim ent As New SYVAVIA.Acadlib.AcadEntityParam
            Dim shapeVal As Double
            Dim pntNext, pntMax, pntMin, pntIns As Point3d
            Dim color As ShapeColorExpression
            Dim verticalSpace As Double
            Dim textOffset As Double
            Dim formatString As String
            Dim decsize, j As Integer
            Dim curAttName, curAttValue As String
            Dim styleProp As SYVAVIA.Acadlib.TextStyleMinimumProperty
            Dim newAttId, textStyleId As ObjectId
            Dim dir As Vector3d
            Dim managedResBuf As ResultBuffer = Nothing

            Try
                Dim arPart As AcadSHPSinglePart
                ' Field values decide both the per-part layer and colour expressions and whether
                ' anything beyond geometry is produced.
                Dim dict As StringDictionary = GetFieldValueDictionary()
                If dict Is Nothing Then
                    isUseFieldValue = False
                Else
                    isUseFieldValue = True
                End If
                '共通描画設定作成
                '一つのshape設定なのでレイヤー指定はレイヤー設定で固定する
                'レイヤーは一つのshapeオブジェクトなので固定にする
                If optionValue.shapeLayerMode = SYVAVIA.Acadlib.LAYERSETTING_STATUS.LROP_CURRENT_XLS Then
                    ent.layerProperty = optionValue.shapeLayerProperty
                End If
                '一つのshape設定なのでカラー指定はカラー指定で固定する
                If optionValue.shapeColorMode = SYVAVIA.Acadlib.COLORSETTING_STATUS.COL_CURRENT_XLS Then
                    ent.color = optionValue.shapeColor
                End If
                textStyleId = GetTextStyleId(optionValue.attdefStyleProperty.stylename)
                arWidth = Nothing
                hostIds.Clear()

                For Each arPart In m_arPart
                    If isUseFieldValue Then
                        '条件用フィールド名設定
                        curAttName = optionValue.currentFieldName
                        'データからフィールド値を取得
                        curAttValue = dict(curAttName)
                        'レイヤーはフィールド値で指定している、かつカスタムの場合
                        If optionValue.shapeLayerMode = SYVAVIA.Acadlib.LAYERSETTING_STATUS.LROP_CUSTOM Then
                            arShapeLayerExp = optionValue.shapeLayerExp
                            For Each layerExp In arShapeLayerExp
                                ' The first expression that matches wins; if none matches, ent
                                ' keeps its previous layer.
                                If layerExp.ExpValue(curAttValue) Then
                                    ent.layerProperty = layerExp.layerproperty
                                    Exit For
                                End If
                            Next
                        End If
                        'カラーはフィールド値指定でカスタムの場合
                        If optionValue.shapeColorMode = SYVAVIA.Acadlib.COLORSETTING_STATUS.COL_CUSTOM Then
                            arShapeColorExp = optionValue.shapeColorExp
                            For Each color In arShapeColorExp
                                ' As with the layer, the first matching colour is used and no
                                ' match leaves the earlier colour in place.
                                If color.ExpValue(curAttValue) Then
                                    ent.color = color.color
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    'Shapeオブジェクト描画
                    resultId = arPart.Draw(m_eType, ent)
                    ' Rings are grouped in the order of the parts: an outer ring collects the
                    ' inner rings listed after it until the next outer ring appears.
                    If arPart.type = Shapelib.PartType.SHPP_OUTERRING Then
                        ' Only the first id returned for a ring is used as a hatch boundary. Each
                        ' outer ring gets its own hatch, with the inner rings that follow it; the
                        ' last one is hatched after the loop.
                        If Not outerHatchId.IsNull Then
                            ' Reaching a second outer ring closes the group of the previous one,
                            ' hatches it, and starts a new list of inner ids.
                            Dim ringHatchId As ObjectId = CreateHatch(outerHatchId, innerHatchIds, ent, optionValue.hatchPattern, hatchScale, 0.0)
                            If Not ringHatchId.IsNull Then hostIds.Add(ringHatchId)
                            innerHatchIds = New ObjectIdCollection
                        End If
                        outerHatchId = resultId(0)
                    ElseIf arPart.type = Shapelib.PartType.SHPP_INNERRING Then
                        ' An inner ring that appears before any outer ring is still collected and
                        ' is hatched with the first outer ring that comes later.
                        innerHatchIds.Add(resultId(0))
                    End If
                    For Each rid As ObjectId In resultId
                        hostIds.Add(rid)
                    Next
                Next

                'ハッチングのアセンブリ
                If Not outerHatchId.IsNull Then
                    'レイヤーはフィールド値で指定している場合は使用できない
                    'フィールド値に基づき動的変更にのこと
                    Dim hatchId As ObjectId = CreateHatch(outerHatchId, innerHatchIds, ent, optionValue.hatchPattern, hatchScale, 0.0)
                    If Not hatchId.IsNull Then
                        hostIds.Add(hatchId)
                    End If
                End If

                ' Without field values the work ends here, after geometry and hatching.
                If Not isUseFieldValue Then
                    Return resultId
                End If

                '属性または拡張データ
                If 0 < optionValue.attribNames.Count And optionValue.IsLoadAttrib Then
                    Select Case optionValue.attribMode
                        Case 0
                            If optionValue.IsAttdefColorSameAsShape Then
                                '描画色を文字ｈ色にコピー
                                optionValue.attdefStyleProperty.color = ent.color
                            End If
                            curAttValue = String.Empty
                            '文字列描画幅取得
                            If optionValue.attdefStack = TextPositionProperty.MultiTextStack.MTS_HORZ Then
                                verticalSpace = optionValue.attdefStyleProperty.height
                                j = 0
                                ReDim arWidth(optionValue.attribNames.Count - 1)

                                textOffset = 0
                                For Each tname As String In optionValue.attribNames
                                    curAttValue = dict(tname)
                                    If Not String.IsNullOrEmpty(curAttValue) Then
                                        If optionValue.attdefStack = TextPositionProperty.MultiTextStack.MTS_HORZ Then
                                            attrib = New AttributeReference
                                            ent.SetParam(attrib)
                                            ' Each temporary reference is placed at the origin
                                            ' with left-bottom alignment, so its extent maximum X
                                            ' is the width of its text.
                                            attrib.Position = Point3d.Origin
                                            attrib.Height = optionValue.attdefStyleProperty.height
                                            attrib.HorizontalMode = TextHorizontalMode.TextLeft
                                            attrib.VerticalMode = TextVerticalMode.TextBottom
                                            attrib.TextString = curAttValue
                                            ' An empty value leaves its slot at 0 and adds no
                                            ' width, but the gap count below still includes it.
                                            arWidth(j) = attrib.GeometricExtents.MaxPoint.X
                                            textOffset = textOffset + attrib.GeometricExtents.MaxPoint.X
                                            attrib.Dispose()
                                        End If
                                    End If
                                    j = j + 1
                                Next
                                textOffset = textOffset + verticalSpace * (optionValue.attribNames.Count - 1)
                                ' Left alignment starts at the anchor, right alignment ends the
                                ' row at it, and other modes centre it; for a width of 12,
                                ' centring gives -6.
                                Select Case optionValue.attdefStyleProperty.horizontalmode
                                    Case TextHorizontalMode.TextLeft
                                        textOffset = 0.0
                                    Case TextHorizontalMode.TextRight
                                        textOffset = -textOffset
                                    Case Else
                                        textOffset = -textOffset / 2
                                End Select
                            Else
                                ' Vertical stacks use a gap of 0.2 of the text height between
                                ' lines.
                                verticalSpace = optionValue.attdefStyleProperty.height * 0.2
                                Select Case optionValue.attdefStyleProperty.verticalmode
                                    Case TextVerticalMode.TextBottom
                                        ' With 3 names and height 1 the block is 1*2 + 0.2*2 = 2.4
                                        ' high, so bottom alignment starts at 2.4, centre at 1.2
                                        ' and top at 0.
                                        textOffset = optionValue.attdefStyleProperty.height * (optionValue.attribNames.Count - 1) + verticalSpace * (optionValue.attribNames.Count - 1)
                                    Case TextVerticalMode.TextTop
                                        textOffset = 0.0
                                    Case Else
                                        textOffset = (optionValue.attdefStyleProperty.height * (optionValue.attribNames.Count - 1) + verticalSpace * (optionValue.attribNames.Count - 1)) / 2
                                End Select
                            End If
                            'テキスト挿入基点設定
                            dir = shapeMaxPoint - shapeMinPoint
                            ' A zero-size extent, such as a single point, uses the minimum point
                            ' directly because there is no box to position within.
                            If Not dir.IsZeroLength Then
                                GetInsPos(pntIns, shapeMinPoint, shapeMaxPoint, optionValue.attdefPosition)
                            Else
                                pntIns = shapeMinPoint
                            End If

                            textStyleId = GetTextStyleId(optionValue.attdefStyleProperty.stylename)
                            j = 0
                            For Each tname As String In optionValue.attribNames
                                curAttValue = dict(tname)
                                If Not String.IsNullOrEmpty(curAttValue) Then
                                    ' Each label gets its own copy of the style, so forcing left
                                    ' alignment for a row does not change the shared option.
                                    styleProp = New SYVAVIA.Acadlib.TextStyleMinimumProperty(optionValue.attdefStyleProperty)
                                    If optionValue.attdefStack = TextPositionProperty.MultiTextStack.MTS_HORZ Then
                                        styleProp.horizontalmode = TextHorizontalMode.TextLeft
                                        ' Continuing the centred example, labels start at X-6, X-3
                                        ' and X+1, each one advancing by its width plus the gap.
                                        pntNext = New Point3d(pntIns.X + textOffset, pntIns.Y, pntIns.Z)
                                        textOffset = textOffset + arWidth(j) + verticalSpace
                                    Else
                                        ' The step is taken before placing, so with bottom
                                        ' alignment at 2.4 the lines go to Y+1.2, Y+0 and Y-1.2.
                                        textOffset = textOffset - styleProp.height - verticalSpace
                                        pntNext = New Point3d(pntIns.X, pntIns.Y + textOffset, pntIns.Z)
                                    End If
                                    ' The field name becomes the attribute tag and the value
                                    ' becomes its text.
                                    newAttId = CreateAttdef(pntNext, curAttValue, tname, textStyleId, styleProp, ent)
                                    If Not newAttId.IsNull Then
                                        hostIds.Add(newAttId)
                                    End If
                                End If
                                j = j + 1
                            Next
                            ' Only M shape types are labelled, and only when loading M values as
                            ' attributes is enabled.
                            If (m_eType = Shapelib.ShapeType.SHPT_MULTIPOINTM Or _
                                    m_eType = Shapelib.ShapeType.SHPT_POINTM Or _
                                    m_eType = Shapelib.ShapeType.SHPT_POLYGONM Or _
                                    m_eType = Shapelib.ShapeType.SHPT_POLYLINEM) AndAlso optionValue.IsLoadMValueAsAttrib Then
                                ' Builds a fixed-decimal format; mvalueDec 3 gives {0:0.000}, so
                                ' 2.5 prints as 2.500, and mvalueDec 0 gives {0:0}.
                                formatString = "{0:0"
                                If 0 < optionValue.mvalueDec Then
                                    decsize = optionValue.mvalueDec - 1
                                    formatString = formatString & "."
                                    For j = 0 To decsize
                                        formatString = formatString & "0"
                                    Next
                                End If
                                formatString = formatString & "}"

                                For Each arPart In m_arPart
                                    ' Parts whose M list does not match their vertex list one to
                                    ' one, including every part of a non-M record, get no M
                                    ' labels.
                                    If arPart.mValues.Count = arPart.coords.Count Then
                                        decsize = arPart.coords.Count - 1
                                        'ポリゴン・ポリラインで始点と終点が一致する場合は最後の点を除く
                                        If (m_eType = Shapelib.ShapeType.SHPT_POLYGONM Or _
                                                m_eType = Shapelib.ShapeType.SHPT_POLYLINEM) Then
                                            pntMin = arPart.coords(0)
                                            pntMax = arPart.coords(decsize)
                                            ' For example a closed polyline of 5 vertices whose
                                            ' first and last points match within tolerance is
                                            ' labelled at vertices 0 to 3 only, with tags M値1 to
                                            ' M値4.
                                            If pntMin.IsEqualTo(pntMax, SYVAVIA.Acadlib.MyTolerance.Tol) Then
                                                decsize = decsize - 1
                                            End If
                                        End If
                                        For j = 0 To decsize
                                            shapeVal = arPart.mValues(j)
                                            pntIns = arPart.coords(j)
                                            ' Tags are numbered from 1 per part, so different
                                            ' parts reuse the same tag names.
                                            curAttName = String.Format("M値{0}", j + 1)
                                            curAttValue = String.Format(formatString, shapeVal)
                                            ' M labels sit on their vertices and use the option's
                                            ' style directly, not a per-label copy.
                                            newAttId = CreateAttdef(pntIns, curAttValue, curAttName, textStyleId, optionValue.attdefStyleProperty, ent)
                                            If Not newAttId.IsNull Then
                                                hostIds.Add(newAttId)
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                            If String.IsNullOrEmpty(szBlockname) Then
                                ' Without a given name, the block is named after the shapefile
                                ' name without its extension.
                                szBlockname = System.IO.Path.GetFileNameWithoutExtension(optionValue.shpfilename)
                            End If
                            Dim blockid As ObjectId = CreateBlock(szBlockname, hostIds, True)
                            If Not blockid.IsNull Then
                                ' The block is inserted at the world origin with the shape's
                                ' entity settings.
                                InsertBlock(blockid, Point3d.Origin, ent)
                            End If
                        Case Else
                            ' The buffer is built once and shared by every id; it is disposed in
                            ' the Finally block.
                            managedResBuf = GetResbuf(optionValue)
                            If managedResBuf IsNot Nothing Then
                                For Each objId As ObjectId In hostIds
                                    ' Mode 1 writes XData and mode 2 writes an XRecord under
                                    ' xrecname; any other value attaches nothing.
                                    If optionValue.attribMode = 1 Then
                                        'xdata
                                        AddXData(objId, managedResBuf)
                                    ElseIf optionValue.attribMode = 2 Then
                                        'xrecord
                                        AddXRecord2Ent(Nothing, objId, xrecname, managedResBuf)
                                    End If
                                Next
                            End If
                    End Select
                End If

                '文字列挿入
                If 0 < optionValue.textAttribName.Count And optionValue.IsCreateText Then
                    If optionValue.IsTextColorSameAsShape Then
                        '描画色を文字ｈ色にコピー
                        optionValue.textStyleProperty.color = ent.color
                    End If
                    curAttValue = String.Empty
                    textStyleId = GetTextStyleId(optionValue.textStyleProperty.stylename)
                    If optionValue.textStack = TextPositionProperty.MultiTextStack.MTS_HORZ Then
                        verticalSpace = optionValue.textStyleProperty.height
                        ' As for the attributes, the row is the measured widths of the values plus
                        ' one gap of one text height between each pair of names, and the start is
                        ' set back from the row's width by the alignment.
                        ReDim arWidth(optionValue.textAttribName.Count - 1)
                        ' Here the gaps are counted first and each non-empty value's width is
                        ' added in the loop, giving the same total as the attribute layout.
                        textOffset = verticalSpace * (optionValue.textAttribName.Count - 1)
                        j = 0
                        For Each tname As String In optionValue.textAttribName
                            If Not String.IsNullOrEmpty(dict(tname)) Then
                                Using measure As DBText = CreateTextObject(Point3d.Origin, dict(tname), textStyleId, optionValue.textStyleProperty, ent)
                                    ' Here the width is measured from both ends of the extent, and
                                    ' the temporary text is disposed right after measuring.
                                    arWidth(j) = measure.GeometricExtents.MaxPoint.X - measure.GeometricExtents.MinPoint.X
                                End Using
                                textOffset = textOffset + arWidth(j)
                            End If
                            j = j + 1
                        Next
                        Select Case optionValue.textStyleProperty.horizontalmode
                            Case TextHorizontalMode.TextLeft
                                textOffset = 0.0
                            Case TextHorizontalMode.TextRight
                                textOffset = -textOffset
                            Case Else
                                textOffset = -textOffset / 2
                        End Select
                    Else
                        verticalSpace = optionValue.textStyleProperty.height * 0.2
                        Select Case optionValue.textStyleProperty.verticalmode
                            Case TextVerticalMode.TextBottom
                                textOffset = optionValue.textStyleProperty.height * (optionValue.textAttribName.Count - 1) + verticalSpace * (optionValue.textAttribName.Count - 1)
                            Case TextVerticalMode.TextTop
                                textOffset = 0.0
                            Case Else
                                textOffset = (optionValue.textStyleProperty.height * (optionValue.textAttribName.Count - 1) + verticalSpace * (optionValue.textAttribName.Count - 1)) / 2
                        End Select
                    End If
                    dir = shapeMaxPoint - shapeMinPoint
                    If Not dir.IsZeroLength Then
                        GetInsPos(pntIns, shapeMinPoint, shapeMaxPoint, optionValue.textPosition)
                    Else
                        pntIns = shapeMinPoint
                    End If
                    j = 0
                    For Each tname As String In optionValue.textAttribName
                        curAttValue = dict(tname)
                        If Not String.IsNullOrEmpty(curAttValue) Then
                            ' A copy of the style is taken per label, so a horizontal row is left
                            ' aligned from its start without changing the shared option.
                            styleProp = New SYVAVIA.Acadlib.TextStyleMinimumProperty(optionValue.textStyleProperty)
                            If optionValue.textStack = TextPositionProperty.MultiTextStack.MTS_HORZ Then
                                styleProp.horizontalmode = TextHorizontalMode.TextLeft
                                pntNext = New Point3d(pntIns.X + textOffset, pntIns.Y, pntIns.Z)
                                textOffset = textOffset + arWidth(j) + verticalSpace
                            Else
                                ' The option's height equals the copy's height, so the step
                                ' matches the attribute layout: 0.2 of the height plus the height
                                ' per line.
                                textOffset = textOffset - optionValue.textStyleProperty.height - verticalSpace
                                pntNext = New Point3d(pntIns.X, pntIns.Y + textOffset, pntIns.Z)
                            End If
                            CreateText(pntNext, curAttValue, textStyleId, styleProp, ent)
                        End If
                        j = j + 1
                    Next
                End If

            Catch ex As System.Exception
                ' Any failure is reported in a message box, and the function still returns
                ' whatever resultId holds at that point.
                ErrMsgBox("DrawPart", ex.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Finally
                ' The buffer exists only when the data path in the attribute section ran.
                If Not managedResBuf Is Nothing Then
                    managedResBuf.Dispose()
                End If
            End Try

            Return resultId
        End Function

        '------------------------------------
        '機能:ＡｕｔｏＣＡＤ登録用拡張データResultBuffer作成
        '引数:optionValue=shape登録オプション
        '戻値:作成されたResultBuffer、失敗の場合はnothing
        '備考:なし
        '------------------------------------
        Public Function GetResbuf(ByVal optionValue As ShapeLoadOption) As ResultBuffer
            Dim arMemberName As System.Collections.Specialized.StringCollection = optionValue.attribNames
            Dim resbuf As ResultBuffer = Nothing
            ' No field values or no selected names means there is nothing to attach, and the
            ' caller skips attachment.
            If m_arDBFFieldVal Is Nothing Then Return Nothing
            If arMemberName Is Nothing OrElse arMemberName.Count <= 0 Then Return Nothing

            Try
                Dim ar As AcadSHPSinglePart
                Dim vDbfVal, tmpValue, vAppVal, vCurGrpCodVal, vStartVal, vEndVal As TypedValue
                Dim RbValues(1) As TypedValue
                Dim v As Double
                ' The buffer opens with the application name and a "{", and every code path closes
                ' it with a matching "}" at the end.
                vAppVal = New TypedValue(DxfCode.ExtendedDataRegAppName, My.Resources.IDS_APPNAME_ACAD)
                vStartVal = New TypedValue(DxfCode.ExtendedDataControlString, "{")
                vEndVal = New TypedValue(DxfCode.ExtendedDataControlString, "}")
                RbValues(0) = vAppVal
                RbValues(1) = vStartVal
                resbuf = New ResultBuffer(RbValues)
                ' The M block is another "{…}" nested inside the outer one, with one inner "{…}"
                ' per part that has M values.
                If optionValue.IsLoadMValueAsAttrib And 0 < m_arPart.Count Then
                    'M値データ追加  1つのShape毎に1セットで作成
                    'XRECORDを使う場合は１つしか記録できないため
                    '一つのShapeオブジェクトに登録できるXDATA数
                    resbuf.Add(vStartVal)
                    For Each ar In m_arPart
                        '入れ子構造は３つ目の{}
                        tmpValue = New TypedValue(DxfCode.ExtendedDataAsciiString, "M値")
                        ' Each M value is written as a triple of field type, the label "M値" and
                        ' the real value, the same order as the field triples below.
                        vCurGrpCodVal = New TypedValue(DxfCode.ExtendedDataInteger32, optionValue.mvalueFieldType)
                        Dim arMvals As DoubleCollection = ar.mValues
                        If 0 < arMvals.Count Then
                            resbuf.Add(vStartVal)
                            For Each v In arMvals
                                vDbfVal = New TypedValue(DxfCode.ExtendedDataReal, v)
                                resbuf.Add(vCurGrpCodVal)
                                resbuf.Add(tmpValue)
                                resbuf.Add(vDbfVal)
                            Next
                            resbuf.Add(vEndVal)
                        End If
                    Next
                    resbuf.Add(vEndVal)
                End If

                '１つのShapeオブジェクトに登録できるXDATA
                'を追加する場合そのデータセット数
                '1つの属性項目データセットは項目名と属性値
                '分割された形状データ(SHPSinglePartデータ)で共通
                ' データ作成
                For Each fieldvalue As Shapelib.DBFFieldValuePair In m_arDBFFieldVal
                    Dim fd As Shapelib.DBFField = fieldvalue.field
                    ' Only fields named in attribNames are written, each as a triple of type code,
                    ' field name and value text.
                    If Not (arMemberName Is Nothing) AndAlso arMemberName.Contains(fd.name) Then
                        tmpValue = New TypedValue(DxfCode.ExtendedDataAsciiString, fd.name)
                        vCurGrpCodVal = New TypedValue(DxfCode.ExtendedDataInteger32, fd.type)
                        vDbfVal = New TypedValue(DxfCode.ExtendedDataAsciiString, fieldvalue.value)
                        resbuf.Add(vCurGrpCodVal)
                        resbuf.Add(tmpValue)
                        resbuf.Add(vDbfVal)
                    End If
                Next
                ' Closes the outer "{" opened with the application name.
                resbuf.Add(vEndVal)

            Catch ex As System.Exception
                ' On failure the partly built buffer is disposed before the error is shown.
                If Not resbuf Is Nothing Then
                    resbuf.Dispose()
                End If
                ErrMsgBox("AcadSHPObject::GetResbuf", ex.Message, My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ, MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            End Try

            Return resbuf
        End Function
    End Class
End Namespace
