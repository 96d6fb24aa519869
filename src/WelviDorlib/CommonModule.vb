' Loads shapefile geometry and its DBF attribute table into the working AutoCAD drawing, and
' offers smaller readers for headers, attribute columns and extents. ReadSHPandDBFFile opens both
' native handles and copies DBF field definitions into a named object dictionary through
' CreateDBFFieldNOD. It then wraps each non-null shape in an AcadSHPObject with that record's
' values, works out a hatch scale, and calls DrawPart on every collected shape. Each native object
' read with SHPReadObject is freed with SHPDestroyObject once copied, and each opened handle is
' closed with SHPClose or DBFClose. Errors are reported through ErrMsgBox and turned into a False
' result.
Imports norroTec.SYVAVIA.Acadlib.AcadApi
Imports norroTec.SYVAVIA.NorroTec.Shapelib
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Text
Imports System.Math
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Collections.Specialized
Imports norroTec.SYVAVIA.NorroTec

Namespace WelviDorlib
Module CommonModule
    ''' <summary>
    ''' Returns True when the magnitude is within tol, which defaults to 1e-6. For example, -5e-7
    ''' gives True and 2e-6 gives False.
    ''' </summary>
    Function IsZero(ByVal value As Double, _
                    Optional tol As Double = 0.000001) As Boolean
        IsZero = False
        If Abs(value) <= tol Then
            IsZero = True
        End If
    End Function
    ''' <summary>
    ''' Builds the text as the resource tag, then the function name, a line break and the message.
    ''' It returns the button the user pressed, so callers that pass Yes/No buttons can branch on
    ''' the answer.
    ''' </summary>
    Function ErrMsgBox(ByVal funcname As String, _
                       ByVal msg As String, _
                       ByVal caption As String, _
                       Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation, _
                       Optional ByVal button As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
        Dim fmt As String = My.Resources.IDS_ERR_FUNC_TAG & funcname & vbCrLf & msg
        Return MessageBox.Show(fmt, _
                               caption, _
                               button, _
                               icon)
    End Function

    '========================================================================================
    '== Dictionary Define
    '========================================================================================
    Function CreateDBFFieldNOD(ByVal arDBFFieldVal() As DBFFieldValuePair, _
                               ByVal dictname As String, _
                               ByVal bOutputMValue As Boolean, _
                               ByVal eMValueFieldType As FieldType, _
                               ByVal nMValueDec As Integer) As Boolean
        ' Builds a dictionary named dictname under the named objects dictionary, with one
        ' sub-dictionary per DBF field. Each sub-dictionary holds an XRecord "FIELD_ATTRIB" with
        ' three Int32 values in the order type, width, decimals. Any exception shows a message and
        ' yields False.
        CreateDBFFieldNOD = True
        Dim pDatabase As Database = HostApplicationServices.WorkingDatabase
        Dim idNod As ObjectId
        Dim idDict, idXRecord As ObjectId
        Dim i, cnt As Integer
        Dim pResBuf As ResultBuffer
        ' All dictionary work shares one transaction, committed only after the last field. On an
        ' exception the Using block disposes it uncommitted, so nothing from this call is kept.
        Using tran As Transaction = pDatabase.TransactionManager.StartTransaction
            Try
                '--- Create NOD ------------------------------------------------------------
                If Not AddNamedObjectDictionary(idNod, pDatabase.NamedObjectsDictionaryId, dictname) Then
                    ' When the first add reports failure, the entry named dictname is removed and
                    ' the add is tried once more. The retry's result is not checked.
                    RemoveNamedObjectDictionary(pDatabase.NamedObjectsDictionaryId, dictname)
                    AddNamedObjectDictionary(idNod, pDatabase.NamedObjectsDictionaryId, dictname)
                End If

                '--- Create ObjectData and XRecord ----------------------------------------
                Dim rbFieldAttrib As TypedValue()
                If bOutputMValue Then
                    ' The M-value entry comes before the DBF fields, and its width is always 10.
                    ' Only its type and decimals come from the caller.
                    AddNamedObjectDictionary(idDict, idNod, "M値")
                    Dim tvMtype As New TypedValue(CInt(DxfCode.Int32), eMValueFieldType)
                    Dim tvMwidth As New TypedValue(CInt(DxfCode.Int32), 10)
                    Dim tvMdec As New TypedValue(CInt(DxfCode.Int32), nMValueDec)
                    ' An upper bound of 2 gives three elements, and readers of FIELD_ATTRIB depend
                    ' on this type, width, decimals order.
                    rbFieldAttrib = New TypedValue(2) {tvMtype, tvMwidth, tvMdec}
                    pResBuf = New ResultBuffer(rbFieldAttrib)
                    AddXRecord2Dict(idXRecord, idDict, "FIELD_ATTRIB", pResBuf)
                End If
                ' An empty field array gives cnt = -1, so the loop is skipped and only the M-value
                ' entry, if any, is written. A Nothing array throws and ends in the False path.
                cnt = arDBFFieldVal.Length - 1
                For i = 0 To cnt
                    ' idDict and idXRecord are reused for every field; each pass points them at
                    ' the new field's sub-dictionary and record.
                    AddNamedObjectDictionary(idDict, idNod, arDBFFieldVal(i).field.name)
                    Dim tvDBFType As New TypedValue(CInt(DxfCode.Int32), arDBFFieldVal(i).field.type)
                    Dim tvDBFWidth As New TypedValue(CInt(DxfCode.Int32), arDBFFieldVal(i).field.width)
                    Dim tvDBFDec As New TypedValue(CInt(DxfCode.Int32), arDBFFieldVal(i).field.dec)
                    rbFieldAttrib = New TypedValue(2) {tvDBFType, tvDBFWidth, tvDBFDec}
                    pResBuf = New ResultBuffer(rbFieldAttrib)
                    AddXRecord2Dict(idXRecord, idDict, "FIELD_ATTRIB", pResBuf)
                Next
                tran.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMsgBox("CreateNOD", ex.Message, My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ)
                CreateDBFFieldNOD = False
            Catch ex As System.Exception
                ErrMsgBox("CreateNOD", ex.Message, My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ)
                CreateDBFFieldNOD = False
            End Try
        End Using
    End Function

    '========================================================================================
    '== Read SHAPE AND DBF File
    '========================================================================================
    Function ReadSHPandDBFFile(ByVal shp_filename As String, _
                               ByVal optionValue As ShapeLoadOption) As Boolean
        ' Stays False on every early exit, so True means that every collected shape went through
        ' DrawPart.
        ReadSHPandDBFFile = False
        Dim hSHP As IntPtr = IntPtr.Zero
        Dim hDBF As IntPtr = IntPtr.Zero
        Dim pMeter As ProgressMeter = Nothing
        Try
            ' Upper bound 3 gives four elements per bound array, the size SHPGetInfo fills.
            Dim adMinBound(3), adMaxBound(3) As Double
            Dim nEntities As Integer
            Dim nShapeType As ShapeType
            Dim pAcadSHPObject As AcadSHPObject
            Dim colAcadSHPObjt As New Collection
            Dim colBlockname As StringCollection = Nothing
            hSHP = IntPtr.Zero

            '------------------------------------------------------------------------------------
            '-- Open Shape and DBF File -------------------------------------------------------------
            hSHP = SHPOpen(shp_filename, "rb")
            ' Exit Function here still runs the Finally block, which closes only handles that are
            ' non-zero.
            If hSHP = IntPtr.Zero Then
                ErrMsgBox("ReadSHPandDBFFile", _
                          My.Resources.IDS_ERR_SHPFILE_HANDLE, _
                          My.Resources.IDS_ERR_CAPTION_SHPOPEN, _
                          MessageBoxIcon.Error)
                Exit Function
            End If
            hDBF = IntPtr.Zero
            ' The attribute table must sit beside the shape file with the same base name; for
            ' example, roads.shp pairs with roads.dbf.
            Dim dbf_filename As String = System.IO.Path.ChangeExtension(shp_filename, "dbf")
            hDBF = DBFOpen(dbf_filename, "rb")
            If hDBF = IntPtr.Zero Then
                ErrMsgBox("ReadSHPandDBFFile", _
                          My.Resources.IDS_ERR_DBFFILE_HANDLE, _
                          My.Resources.IDS_ERR_CAPTION_DBFOPEN, _
                          MessageBoxIcon.Error)
                Exit Function
            End If
            SHPGetInfo(hSHP, nEntities, nShapeType, adMinBound, adMaxBound)
            ' Files whose header type is null or multipatch are rejected before anything is
            ' written to the drawing.
            If nShapeType = ShapeType.SHPT_NULL Then
                MsgBox(My.Resources.IDS_ERR_SHAPETYPE_NULL)
                Exit Function
            End If
            If nShapeType = ShapeType.SHPT_MULTIPATCH Then
                MsgBox(My.Resources.IDS_ERR_SHAPETYPE_MULTIPATCH)
                Exit Function
            End If

            '====================================================================================
            '== Create DATABASE
            '====================================================================================
            '------------------------------------------------------------------------------------
            '-- Create DBFFIELD from DBF -------------------------------------------------------
            Dim nRecord As Integer = DBFGetRecordCount(hDBF)
            Dim nField As Integer = DBFGetFieldCount(hDBF)
            Dim i, iField As Integer
            Dim maxIField As Integer = nField - 1
            ' With zero fields maxIField is -1, and VB then creates an empty array, so the field
            ' loops below do nothing.
            Dim arDBFField(maxIField) As DBFFieldValuePair
            For iField = 0 To maxIField
                ' Capacity 12 covers a dBase field name of up to 11 characters plus its
                ' terminator.
                Dim fname As New StringBuilder(12)
                arDBFField(iField) = New DBFFieldValuePair
                Dim dbf_field As New DBFField
                With dbf_field
                    ' The call returns the field type and fills the name buffer, width and
                    ' decimals through its arguments.
                    .type = DBFGetFieldInfo(hDBF, _
                                           iField, _
                                           fname, _
                                           .width, _
                                           .dec)
                    .name = fname.ToString
                End With
                arDBFField(iField).field = dbf_field
            Next
            ' The dictionary tag is the prefixed base name; for example, C:\data\roads.shp gives
            ' "__DBFTAG_roads". The result of CreateDBFFieldNOD is ignored, so drawing goes ahead
            ' even if the dictionary could not be written.
            Dim dictname As String = System.IO.Path.GetFileNameWithoutExtension(shp_filename)
            Dim dictTag As String = "__DBFTAG_" & dictname
            CreateDBFFieldNOD(arDBFField, _
                              dictTag, _
                              optionValue.IsLoadMValueAsAttrib, _
                              optionValue.mvalueFieldType, _
                              optionValue.mvalueDec)

            '============================================================================================================
            '== Calculate HatchScale ----------------------------------------------------------------------------------
            '============================================================================================================
            If optionValue.attribMode <> 2 Then dictTag = String.Empty
            ' Starts at the largest double so the first shape's one-fifth size always wins the
            ' Math.Min. On this path, dictTag has just been cleared unless attribMode is 2.
            Dim hatchScale As Double = Double.MaxValue
            Dim i1 As Integer
            Dim maxI As Integer = nEntities - 1
            Dim pBound3d As Vector3d
            Dim tmpHatch As Double
            Dim pSHPObjectPtr As IntPtr
            ' The loop index doubles as the DBF record number, so shape i is paired with record i.
            ' A null shape is skipped and its record is never read.
            For i = 0 To maxI
                ' The native object is copied into a managed SHPObject. It is then freed on both
                ' branches, because no further code touches the pointer.
                pSHPObjectPtr = SHPReadObject(hSHP, i)
                Dim pSHPObject = New SHPObject
                Marshal.PtrToStructure(pSHPObjectPtr, pSHPObject)
                If pSHPObject.eType = ShapeType.SHPT_NULL Then
                    SHPDestroyObject(pSHPObjectPtr)
                    Continue For
                Else
                    ' The wrapper is built before SHPDestroyObject frees the native object that
                    ' was just marshalled.
                    pAcadSHPObject = New AcadSHPObject(pSHPObject)
                    SHPDestroyObject(pSHPObjectPtr)
                    For i1 = 0 To maxIField
                        ' Each value pair starts from a copy of the field definition, and every
                        ' value is read as a string whatever its DBF type.
                        Dim pFieldValue = New DBFFieldValuePair(arDBFField(i1))
                        pFieldValue.value = DBFReadStringAttribute(hDBF, i, i1)
                        pAcadSHPObject.AddFieldValue(pFieldValue)
                    Next
                    colAcadSHPObjt.Add(pAcadSHPObject)

                    '----- HatchScale = At least 5 hatch space fill -----------------------------------------
                    If optionValue.IsHatchScaleAuto Then
                        ' The auto scale is one fifth of the shorter positive side, taken as the
                        ' minimum over all shapes. For example, a 100 x 40 shape gives min(20, 8)
                        ' = 8, and a 30 x 0 line gives 6, so the scale becomes 6. A point has no
                        ' positive side and leaves tmpHatch at MaxValue. If every shape is a
                        ' point, hatchScale stays at Double.MaxValue.
                        pBound3d = pAcadSHPObject.shapeMaxPoint - pAcadSHPObject.shapeMinPoint
                        tmpHatch = Double.MaxValue
                        If 0.0 < pBound3d.X Then
                            tmpHatch = pBound3d.X / 5.0
                        End If
                        If 0.0 < pBound3d.Y Then
                            tmpHatch = Math.Min(tmpHatch, pBound3d.Y / 5.0)
                        End If
                        hatchScale = Math.Min(hatchScale, tmpHatch)
                    End If
                End If
            Next
            ' A manual scale from the options replaces the computed one.
            If Not optionValue.IsHatchScaleAuto Then hatchScale = optionValue.hatchScale

            ' The progress meter appears only when more than 100 shapes are to be drawn.
            If 100 < colAcadSHPObjt.Count Then
                pMeter = New ProgressMeter()
                pMeter.SetLimit(colAcadSHPObjt.Count)
                pMeter.Start("シェープファイルの読み込み中...")
            End If

            '----- Get Unique blockname -------------------------------------------------------------------------
            If (optionValue.IsLoadAttrib And optionValue.attribMode = 0) Then
                ' Block names are made only when attributes are loaded with attribMode 0. One name
                ' is made per collected shape and later picked by position in the draw loop.
                colBlockname = New StringCollection
                GetUniqueBlockName(colBlockname, dictname, colAcadSHPObjt.Count)
            End If

            '----- DrawPart -------------------------------------------------------------------------------------
            Dim blockname As String
            ' i now counts positions in colAcadSHPObjt, not file records, so it stays in step with
            ' colBlockname even when null shapes were skipped.
            i = 0
            For Each pAcadSHPObject In colAcadSHPObjt
                If colBlockname IsNot Nothing Then
                    blockname = colBlockname.Item(i)
                Else
                    blockname = String.Empty
                End If
                ' dictTag is empty unless attribMode is 2, and blockname is empty unless block
                ' names were generated.
                pAcadSHPObject.DrawPart(optionValue, hatchScale, dictTag, blockname)
                If pMeter IsNot Nothing Then pMeter.MeterProgress()
                i += 1
            Next
            ' On success the meter is stopped, disposed and cleared here, so the Finally block
            ' doesn't stop it again.
            If pMeter IsNot Nothing Then
                pMeter.Stop()
                pMeter.Dispose()
                pMeter = Nothing
            End If
            ReadSHPandDBFFile = True
            Exit Function
        Catch e As System.Exception
            ' Any exception in reading, dictionary creation or drawing ends here with False, and
            ' the Finally block still closes both handles.
            ErrMsgBox("ReadSHPandDBFFile", e.Message, My.Resources.IDS_ERR_CAPTION_RUNTIME, MessageBoxIcon.Error)
            Exit Function
        Finally
            If hSHP <> IntPtr.Zero Then SHPClose(hSHP)
            If hDBF <> IntPtr.Zero Then DBFClose(hDBF)
            ' A meter still running after an error is stopped here.
            If pMeter IsNot Nothing Then
                pMeter.Stop()
                pMeter.Dispose()
            End If
        End Try
    End Function

    '========================================================================================
    '== Read SHAPE File
    '========================================================================================
    Function ReadSHPFile(ByVal shp_filename As String, _
                               ByVal optionValue As ShapeLoadOption) As Boolean
        ' Draws geometry only: no DBF is opened and DrawPart gets an empty tag and block name. The
        ' hatch scale follows the same one-fifth rule as ReadSHPandDBFFile. The result is False
        ' only when opening fails or processing throws.
        ReadSHPFile = True
        Dim adMinBound(3), adMaxBound(3) As Double
        Dim colAcadSHPObjt As New Collection
        Dim nEntities As Integer
        Dim nShapeType As ShapeType
        Dim iEntities As Integer
        Dim pAcadSHPObject As AcadSHPObject
        Dim hatchScale, tmpHatch As Double
        Dim pBound3d As Vector3d
        Dim hSHP As IntPtr = IntPtr.Zero
        Try
            ' The open call sits in its own Try, so an exception raised by it is reported
            ' separately from a zero handle.
            hSHP = SHPOpen(shp_filename, "rb")
        Catch e As System.Exception
            ErrMsgBox("ReadSHPFile", e.Message, My.Resources.IDS_ERR_CAPTION_SHPOPEN, MessageBoxIcon.Error)
            Return False
        End Try
        If hSHP = IntPtr.Zero Then
            ErrMsgBox("ReadSHPFile", My.Resources.IDS_ERR_SHPFILE_HANDLE, My.Resources.IDS_ERR_CAPTION_SHPOPEN, MessageBoxIcon.Error)
            Return False
        End If

        Try
            SHPGetInfo(hSHP, nEntities, nShapeType, adMinBound, adMaxBound)
            hatchScale = Double.MaxValue
            Dim maxI As Integer = nEntities - 1
            Dim pSHPObjectPtr As IntPtr
            For iEntities = 0 To maxI
                pSHPObjectPtr = SHPReadObject(hSHP, iEntities)
                Dim pSHPObject = New SHPObject
                Marshal.PtrToStructure(pSHPObjectPtr, pSHPObject)
                ' With no attribute table, skipping null shapes has no record pairing to preserve.
                If pSHPObject.eType = ShapeType.SHPT_NULL Then
                    SHPDestroyObject(pSHPObjectPtr)
                    Continue For
                Else
                    pAcadSHPObject = New AcadSHPObject(pSHPObject)
                    colAcadSHPObjt.Add(pAcadSHPObject)
                    SHPDestroyObject(pSHPObjectPtr)
                    If optionValue.IsHatchScaleAuto Then
                        pBound3d = pAcadSHPObject.shapeMaxPoint - pAcadSHPObject.shapeMinPoint
                        tmpHatch = Double.MaxValue
                        If 0.0 < pBound3d.X Then
                            tmpHatch = pBound3d.X / 5.0
                        End If
                        If 0.0 < pBound3d.Y Then
                            tmpHatch = Math.Min(tmpHatch, pBound3d.Y / 5.0)
                        End If
                        hatchScale = Math.Min(hatchScale, tmpHatch)
                    End If
                End If
            Next
            If Not optionValue.IsHatchScaleAuto Then hatchScale = optionValue.hatchScale
            ' Drawing starts only after all shapes are read, so the scale used is the minimum over
            ' the whole file.
            For Each pAcadSHPObject In colAcadSHPObjt
                pAcadSHPObject.DrawPart(optionValue, hatchScale, "", "")
            Next
        Catch e As System.Exception
            ' A failure while reading or drawing still reaches the SHPClose below, because the
            ' Catch doesn't return.
            ErrMsgBox("ReadSHPFile", e.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Error)
            ReadSHPFile = False
        End Try

        '-- Close Shape File ----------------------------------------------------------------------
        SHPClose(hSHP)

    End Function

    Function ReadSHPFileHeader(ByVal shp_filename As String, _
                               ByRef nEntities As Integer, _
                               ByRef nShapeType As ShapeType, _
                               ByRef szShapeTypeString As String, _
                               ByVal adMinBound() As Double, _
                               ByVal adMaxBound() As Double) As Boolean
        ' Reads only the header: the entity count, shape type and its name through the ByRef
        ' arguments, and the bounds into the caller's arrays. Those arrays are references, so
        ' SHPGetInfo writes into them and they need at least four elements each.
        ReadSHPFileHeader = True
        Dim hSHP As IntPtr = IntPtr.Zero

        '-- Open Shape and DBF File --------------------------------------------------------------------
        Try
            hSHP = SHPOpen(shp_filename, "rb")
        Catch e As System.Exception
            ErrMsgBox("ReadSHPFileHeader", e.Message, My.Resources.IDS_ERR_CAPTION_SHPOPEN, MessageBoxIcon.Error)
            Return False
        End Try
        If hSHP = IntPtr.Zero Then
            ErrMsgBox("ReadSHPFileHeader", My.Resources.IDS_ERR_SHPFILE_HANDLE, My.Resources.IDS_ERR_CAPTION_SHPOPEN, MessageBoxIcon.Error)
            Return False
        End If

        Try
            SHPGetInfo(hSHP, nEntities, nShapeType, adMinBound, adMaxBound)
            ' Gives a readable name for the header type, for use in display.
            szShapeTypeString = SHPTypeName(nShapeType)
        Catch e As System.Exception
            ErrMsgBox("ReadSHPFileHeader", e.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Error)
            ReadSHPFileHeader = False
        End Try

        SHPClose(hSHP)
    End Function

    '========================================================================================
    '== Minimum Extents
    '========================================================================================
    ''' <summary>
    ''' Gives the extents of the smallest shape in the file: the one whose shorter side, a zero
    ''' side ignored, is the least, as the auto hatch scale of ReadSHPandDBFFile takes it. False
    ''' when the file can't be read or no shape has an extent (points only).
    ''' </summary>
    Function GetMinimumExtents(ByVal shp_filename As String, _
                               ByRef ext As Extents3d) As Boolean
        ' Unlike the loaders, this method doesn't skip null-type shapes; it passes over a record
        ' only when SHPReadObject returns a zero pointer.
        GetMinimumExtents = False
        Dim adMinBound(3), adMaxBound(3) As Double
        Dim nEntities As Integer
        Dim nShapeType As ShapeType
        Dim pAcadSHPObject As AcadSHPObject
        Dim pBound3d As Vector3d
        Dim minSize As Double = Double.MaxValue
        Dim tmpSize As Double
        Dim hSHP As IntPtr = SHPOpen(shp_filename, "rb")
        ' An unopenable file returns False without a message, unlike the other readers.
        If hSHP = IntPtr.Zero Then Return False
        Try
            SHPGetInfo(hSHP, nEntities, nShapeType, adMinBound, adMaxBound)
            For i As Integer = 0 To nEntities - 1
                Dim pSHPObjectPtr As IntPtr = SHPReadObject(hSHP, i)
                If pSHPObjectPtr = IntPtr.Zero Then Continue For
                Dim pSHPObject = New SHPObject
                Marshal.PtrToStructure(pSHPObjectPtr, pSHPObject)
                pAcadSHPObject = New AcadSHPObject(pSHPObject)
                SHPDestroyObject(pSHPObjectPtr)
                pBound3d = pAcadSHPObject.shapeMaxPoint - pAcadSHPObject.shapeMinPoint
                tmpSize = Double.MaxValue
                ' The shape's size is its shorter positive side. For example, 100 x 40 gives 40,
                ' and 30 x 0 gives 30.
                If 0.0 < pBound3d.X Then tmpSize = pBound3d.X
                If 0.0 < pBound3d.Y Then tmpSize = Math.Min(tmpSize, pBound3d.Y)
                ' The strict comparison keeps the first shape on ties. ext is assigned only
                ' together with a True result, so on False the caller's value is left unchanged.
                If tmpSize < minSize Then
                    minSize = tmpSize
                    ext = New Extents3d(pAcadSHPObject.shapeMinPoint, pAcadSHPObject.shapeMaxPoint)
                    GetMinimumExtents = True
                End If
            Next
        Catch e As System.Exception
            ErrMsgBox("GetMinimumExtents", e.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Error)
            GetMinimumExtents = False
        Finally
            SHPClose(hSHP)
        End Try
    End Function

    '========================================================================================
    '== Read DBF File
    '========================================================================================
    Function ReadDBFFile(ByVal dbf_filename As String, _
                         ByVal arDBFFieldData As ArrayList, _
                         ByRef nField As Integer, _
                         ByRef nRecord As Integer) As Boolean
        ' Reads every field definition and every record value. Only fields with at least one
        ' usable value are added to the caller's ArrayList. nField and nRecord are set before
        ' parsing, so they hold counts even when the result is False.
        ReadDBFFile = True
        Dim hDBF As IntPtr = IntPtr.Zero
        Try
            hDBF = DBFOpen(dbf_filename, "rb")
        Catch e As System.Exception
            ErrMsgBox("ReadDBFFile", e.Message, My.Resources.IDS_ERR_CAPTION_DBFOPEN, MessageBoxIcon.Error)
            Return False
        End Try
        If hDBF = IntPtr.Zero Then
            ErrMsgBox("ReadDBFFile", My.Resources.IDS_ERR_DBFFILE_HANDLE, My.Resources.IDS_ERR_CAPTION_DBFOPEN, MessageBoxIcon.Error)
            Return False
        End If

        nRecord = DBFGetRecordCount(hDBF)
        nField = DBFGetFieldCount(hDBF)

        Try
            Dim iField, iRecord As Integer
            Dim fvalue As String
            Dim maxIField, maxRecord, cntNo_AutoItemValue As Integer
            Dim dblAutoItemVal As Double
            Dim nAutoItemVal As Long
            cntNo_AutoItemValue = 0
            maxIField = nField - 1
            maxRecord = nRecord - 1
            For iField = 0 To maxIField
                Dim fname As New StringBuilder(12)
                Dim dbf_field As New DBFField
                With dbf_field
                    .type = DBFGetFieldInfo(hDBF, _
                                           iField, _
                                           fname, _
                                           .width, _
                                           .dec)
                    .name = fname.ToString
                End With

                '---- initialize DBFFieldData class object -----------------------------------
                Dim pDBFData As New DBFFieldData
                pDBFData.field = dbf_field
                ' The usable-value count restarts for each field, so each column is judged on its
                ' own records.
                cntNo_AutoItemValue = 0

                '---- Read field value of all records ----------------------------------------
                For iRecord = 0 To maxRecord
                    fvalue = DBFReadStringAttribute(hDBF, iRecord, iField)
                    pDBFData.addValue(fvalue)
                    '---- Count value anothar NO_AUTOITEMVALUE -------------------------------- 
                    If Not String.IsNullOrEmpty(fvalue) Then
                        Select Case pDBFData.field.type
                            Case FieldType.FTDouble
                                If Not Double.TryParse(fvalue, dblAutoItemVal) Then Exit Select
                                cntNo_AutoItemValue += 1
                            Case FieldType.FTInteger
                                If Not Long.TryParse(fvalue, nAutoItemVal) Then Exit Select
                                cntNo_AutoItemValue += 1
                            Case Else
                                cntNo_AutoItemValue += 1
                        End Select
                    End If
                    ' The warning for a type outside the five known ones is printed once per
                    ' record, so a 500-record column gives 500 lines. Its values still count
                    ' through Case Else, so the column is kept.
                    If Not pDBFData.field.type = FieldType.FTDate And _
                       Not pDBFData.field.type = FieldType.FTDouble And _
                       Not pDBFData.field.type = FieldType.FTInteger And _
                       Not pDBFData.field.type = FieldType.FTLogical And _
                       Not pDBFData.field.type = FieldType.FTString Then
                        '
                        ' field type is FTInvalid
                        '
                        fvalue = vbCrLf & String.Format("Warning DBF:{0}({1}) is Unknown FieldType({2}).", _
                                                        pDBFData.field.name, _
                                                        iRecord, _
                                                        pDBFData.field.type)
                        AcadPrompt(fvalue)
                    End If
                Next iRecord
                ' Fields read before an exception stay in the caller's list, even though the
                ' result is then False.
                If 0 < cntNo_AutoItemValue Then arDBFFieldData.Add(pDBFData)
            Next iField
        Catch e As System.Exception
            ErrMsgBox("ReadDBFFile", e.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Error)
            ReadDBFFile = False
        End Try

        '-- Close DBF File ----------------------------------------------------------------------
        DBFClose(hDBF)

    End Function

    '========================================================================================
    '== Read DBF File Header
    '========================================================================================
    Function ReadDBFFileHeader(ByVal dbf_filename As String, _
                         ByVal arDBFField As Collection, _
                         ByRef nRecord As Integer) As Boolean
        ' Appends each field definition to the caller's Collection in file order and returns the
        ' record count through nRecord. No record values are read.
        ReadDBFFileHeader = True
        Dim hDBF As IntPtr = IntPtr.Zero
        Try
            hDBF = DBFOpen(dbf_filename, "rb")
        Catch e As System.Exception
            ErrMsgBox("ReadDBFFileHeader", e.Message, My.Resources.IDS_ERR_CAPTION_DBFOPEN, MessageBoxIcon.Error)
            Return False
        End Try
        If hDBF = IntPtr.Zero Then
            ErrMsgBox("ReadDBFFileHeader", My.Resources.IDS_ERR_DBFFILE_HANDLE, My.Resources.IDS_ERR_CAPTION_DBFOPEN, MessageBoxIcon.Error)
            Return False
        End If

        nRecord = DBFGetRecordCount(hDBF)
        Dim nField As Integer = DBFGetFieldCount(hDBF)

        Try
            Dim iField As Integer
            Dim maxIField As Integer = nField - 1
            For iField = 0 To maxIField
                Dim fname As New StringBuilder(12)
                Dim dbf_field As New DBFField
                With dbf_field
                    .type = DBFGetFieldInfo(hDBF, _
                                           iField, _
                                           fname, _
                                           .width, _
                                           .dec)
                    .name = fname.ToString
                End With
                ' A failure partway through leaves the fields already added in the collection.
                arDBFField.Add(dbf_field)
            Next iField
        Catch e As System.Exception
            ErrMsgBox("ReadDBFFileHeader", e.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA, MessageBoxIcon.Error)
            ReadDBFFileHeader = False
        End Try

        '-- Close DBF File ----------------------------------------------------------------------
        DBFClose(hDBF)

    End Function

    '========================================================================================
    '== Select File
    '========================================================================================
    Function SelectFile(ByVal prev_filename As String, _
                        ByVal ext As String, _
                        ByVal caption As String, _
                        ByVal filter As String) As String
        ' Starts in the folder of prev_filename with its name preselected, or in My Documents when
        ' none is given. It returns the chosen path, or an empty string when the dialog is not
        ' confirmed.
        Using pDialog As New OpenFileDialog
        ' Only the dialog setup is guarded. For example, a prev_filename with invalid path
        ' characters makes GetDirectoryName throw, and after the message the dialog still opens
        ' with whatever settings were applied.
        Try
            If String.IsNullOrEmpty(prev_filename) Then
                pDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Else
                pDialog.InitialDirectory = System.IO.Path.GetDirectoryName(prev_filename)
                pDialog.FileName = System.IO.Path.GetFileName(prev_filename)
            End If
            pDialog.DefaultExt = ext
            pDialog.Title = caption
            pDialog.Filter = filter
        Catch e As System.Exception
            ErrMsgBox("SelectFile", e.Message, My.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM)
        End Try
        ' Any result other than OK, such as Cancel, returns an empty string rather than the last
        ' name set.
        If pDialog.ShowDialog() <> DialogResult.OK Then
            Return String.Empty
        Else
            Return pDialog.FileName
        End If
        End Using
    End Function
End Module
End Namespace
