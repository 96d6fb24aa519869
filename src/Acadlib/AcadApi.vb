' Wraps the AutoCAD .NET database API in small helpers. They look up and create layers, linetypes,
' text styles, registered applications, dictionaries, extended data and Xrecords, build entities
' and blocks, and write messages to the command line. Helpers that read or write database objects
' each open their own transaction on HostApplicationServices.WorkingDatabase and commit it. They
' catch Autodesk.AutoCAD.Runtime.Exception and print it through AcadPrompt rather than rethrowing.
' Entity creation comes in pairs: a ...Object function returns a new entity that is not yet in any
' database, and its partner passes that entity to AddObject2DB to append it to model space.
Imports System.Windows.Forms
Imports System.Collections.Specialized

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors

Namespace Acadlib
Public Module AcadApi
    ''' <summary>
    ''' Returns the name of the linetype record behind ltypeId. The result is an empty string when
    ''' the id is null, when the object is not a LinetypeTableRecord, or when opening it fails; in
    ''' the last case the error is also printed through AcadPrompt.
    ''' </summary>
    Function GetLTypeName(ByVal ltypeId As ObjectId) As String
        Dim Name As String = ""

        If ltypeId.IsNull Then
            Return Name
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim obj As DBObject = acTrans.GetObject(ltypeId, OpenMode.ForRead)
                If TypeOf obj Is LinetypeTableRecord Then
                    Dim ltrec As LinetypeTableRecord = obj
                    Name = ltrec.Name
                End If

                ' Read-only transactions are committed too; leaving the Using block without Commit
                ' would abort the transaction instead.
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Error text is a newline, the resource caption, then the method name and
                ' AutoCAD's message in parentheses; every helper in this module uses the same
                ' layout.
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM & _
                    "( GetLTypeName - " & ex.Message & " )"
                AcadPrompt(szMsg)
                Name = String.Empty
            End Try
        End Using

        Return Name
    End Function

    ''' <summary>
    ''' Looks a linetype name up in the linetype table and returns its id. The table indexer throws
    ''' for a name that is not loaded, so an unknown name ends in the catch block, which prints the
    ''' error and returns ObjectId.Null. CreateLinetype loads a missing linetype before looking it
    ''' up.
    ''' </summary>
    Function GetLTypeId(ByVal ltypeName As String) As ObjectId
        Dim ltypeId As ObjectId = ObjectId.Null

        If String.IsNullOrEmpty(ltypeName) Then
            Return ObjectId.Null
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim acLineTypeTbl As LinetypeTable = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForWrite)
                ltypeId = acLineTypeTbl(ltypeName)
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM & _
                    "( GetLTypeId - " & ex.Message & " )"
                AcadPrompt(szMsg)
                ltypeId = ObjectId.Null
            End Try
        End Using

        Return ltypeId
    End Function


    ''' <summary>
    ''' Converts a display string such as "0.25 mm" to the LineWeight at the same index in the
    ''' parallel array eLWeight. Both sides are lowercased before comparing, so "BYLAYER" matches
    ''' "ByLayer" and yields LineWeight.ByLayer. Text that matches no entry returns
    ''' ByLineWeightDefault. The argument must not be Nothing, because ToLower is called on it.
    ''' </summary>
    Function GetLWeight(ByVal szLWeight As String) As LineWeight
        Dim nRet As LineWeight = LineWeight.ByLineWeightDefault
        ' The arrays are parallel: entry i of lwName names entry i of eLWeight, and
        ' GetLWeightString returns the same strings. A new weight must therefore go at the same
        ' position in both arrays and into the Select Case below.
        Dim lwName() As String = { _
          "ByBlock", _
          "ByLayer", _
          "既定", _
          "0.00 mm", _
          "0.05 mm", _
          "0.09 mm", _
          "0.13 mm", _
          "0.15 mm", _
          "0.18 mm", _
          "0.20 mm", _
          "0.25 mm", _
          "0.30 mm", _
          "0.35 mm", _
          "0.40 mm", _
          "0.50 mm", _
          "0.53 mm", _
          "0.60 mm", _
          "0.70 mm", _
          "0.80 mm", _
          "0.90 mm", _
          "1.00 mm", _
          "1.06 mm", _
          "1.20 mm", _
          "1.40 mm", _
          "1.58 mm", _
          "2.00 mm", _
          "2.11 mm" _
        }

        Dim eLWeight() As LineWeight = _
        { _
          LineWeight.ByBlock, _
          LineWeight.ByLayer, _
          LineWeight.ByLineWeightDefault, _
          LineWeight.LineWeight000, _
          LineWeight.LineWeight005, _
          LineWeight.LineWeight009, _
          LineWeight.LineWeight013, _
          LineWeight.LineWeight015, _
          LineWeight.LineWeight018, _
          LineWeight.LineWeight020, _
          LineWeight.LineWeight025, _
          LineWeight.LineWeight030, _
          LineWeight.LineWeight035, _
          LineWeight.LineWeight040, _
          LineWeight.LineWeight050, _
          LineWeight.LineWeight053, _
          LineWeight.LineWeight060, _
          LineWeight.LineWeight070, _
          LineWeight.LineWeight080, _
          LineWeight.LineWeight090, _
          LineWeight.LineWeight100, _
          LineWeight.LineWeight106, _
          LineWeight.LineWeight120, _
          LineWeight.LineWeight140, _
          LineWeight.LineWeight158, _
          LineWeight.LineWeight200, _
          LineWeight.LineWeight211 _
        }

        ' count is the last index, so the loop can visit all 27 entries; Exit For stops at the
        ' first match.
        Dim count As Integer = lwName.Length - 1
        For i = 0 To count
            Dim Name As String = lwName(i)
            Name = Name.ToLower()
            szLWeight = szLWeight.ToLower()
            If String.Compare(Name, szLWeight) = 0 Then
                nRet = eLWeight(i)
                Exit For
            End If
        Next

        Return nRet
    End Function

    ''' <summary>
    ''' Inverse of GetLWeight, using the same display strings so a value round-trips. For example,
    ''' LineWeight.LineWeight050 gives "0.50 mm", and GetLWeight("0.50 mm") gives LineWeight050
    ''' back.
    ''' </summary>
    Function GetLWeightString(ByVal eLWeight As LineWeight) As String
        Dim Name As String

        Select Case eLWeight
            Case LineWeight.ByBlock
                Name = "ByBlock"
            Case LineWeight.ByLayer
                Name = "ByLayer"
            Case LineWeight.ByLineWeightDefault
                Name = "既定"
            Case LineWeight.LineWeight000
                Name = "0.00 mm"
            Case LineWeight.LineWeight005
                Name = "0.05 mm"
            Case LineWeight.LineWeight009
                Name = "0.09 mm"
            Case LineWeight.LineWeight013
                Name = "0.13 mm"
            Case LineWeight.LineWeight015
                Name = "0.15 mm"
            Case LineWeight.LineWeight018
                Name = "0.18 mm"
            Case LineWeight.LineWeight020
                Name = "0.20 mm"
            Case LineWeight.LineWeight025
                Name = "0.25 mm"
            Case LineWeight.LineWeight030
                Name = "0.30 mm"
            Case LineWeight.LineWeight035
                Name = "0.35 mm"
            Case LineWeight.LineWeight040
                Name = "0.40 mm"
            Case LineWeight.LineWeight050
                Name = "0.50 mm"
            Case LineWeight.LineWeight053
                Name = "0.53 mm"
            Case LineWeight.LineWeight060
                Name = "0.60 mm"
            Case LineWeight.LineWeight070
                Name = "0.70 mm"
            Case LineWeight.LineWeight080
                Name = "0.80 mm"
            Case LineWeight.LineWeight090
                Name = "0.90 mm"
            Case LineWeight.LineWeight100
                Name = "1.00 mm"
            Case LineWeight.LineWeight106
                Name = "1.06 mm"
            Case LineWeight.LineWeight120
                Name = "1.20 mm"
            Case LineWeight.LineWeight140
                Name = "1.40 mm"
            Case LineWeight.LineWeight158
                Name = "1.58 mm"
            Case LineWeight.LineWeight200
                Name = "2.00 mm"
            Case LineWeight.LineWeight211
                Name = "2.11 mm"
            ' Any value not listed above becomes the prefix followed by the enum's formatted
            ' value; GetLWeight finds no entry for such text and would return ByLineWeightDefault.
            Case Else
                Name = String.Format("LineWeight {0}", eLWeight)
        End Select

        Return Name
    End Function

    ''' <summary>
    ''' Builds a menu-macro string. The two Chr(3) characters (Ctrl+C) cancel any running command,
    ''' the underscore selects the global command name, and the trailing space acts as Enter. For
    ''' "LINE" the result is Chr(3) &amp; Chr(3) &amp; "_LINE ".
    ''' </summary>
    Function CreateAcadCommandMacro(ByVal szCommand As String) As String
        Dim szMacro As String = Chr(3) + Chr(3) + "_" + szCommand + " "

        Return szMacro
    End Function

    ''' <summary>
    ''' Writes msg to the command line of the active document; every error path in this module ends
    ''' here. The editor is taken from MdiActiveDocument without a check, so an open document is
    ''' required.
    ''' </summary>
    Sub AcadPrompt(ByVal msg As String)
        Dim acEdit As Autodesk.AutoCAD.EditorInput.Editor
        Dim acAppAcadDoc As Autodesk.AutoCAD.ApplicationServices.Document

        acAppAcadDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        acEdit = acAppAcadDoc.Editor

        acEdit.WriteMessage(msg)
    End Sub

    ''' <summary>
    ''' Sets a layer's lock state to bLock, so the default call unlocks it, and returns the state
    ''' the layer had before. Passing the returned value back restores the layer: for a locked
    ''' layer, UnLockLayer(id) unlocks it and returns True, and UnLockLayer(id, True) locks it
    ''' again.
    ''' </summary>
    Function UnLockLayer(ByVal layerId As ObjectId, Optional ByVal bLock As Boolean = False) As Boolean
        Dim bOld As Boolean
        ' Assigning Nothing to a Boolean gives False, which is the result when the id is not a
        ' layer or opening it fails.
        bOld = Nothing

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                ' Opened ForWrite because IsLocked changes below; an object of another type is
                ' opened but left untouched, and the transaction still commits.
                Dim obj As DBObject = acTrans.GetObject(layerId, OpenMode.ForWrite)
                If TypeOf obj Is LayerTableRecord Then
                    Dim lrec As LayerTableRecord = obj
                    bOld = lrec.IsLocked
                    lrec.IsLocked = bLock
                End If

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM & _
                    "( UnLockLayer - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        Return bOld
    End Function

    ''' <summary>
    ''' Prints each TypedValue of rb on its own line as type code and value; a value with type code
    ''' 1000 and text "abc" prints "1000=abc". A Nothing buffer prints nothing and still returns
    ''' True; only an AutoCAD exception while printing makes the result False.
    ''' </summary>
    Function ListResBuf(ByVal rb As ResultBuffer) As Boolean
        ListResBuf = False

        Try
            If Not IsNothing(rb) Then
                For Each tv As TypedValue In rb
                    AcadPrompt(vbCrLf & String.Format("{0}={1}", tv.TypeCode, tv.Value))
                Next
            End If
            ListResBuf = True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                "( ListResBuf - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

    End Function

    ''' <summary>
    ''' Prints the extended data attached to objId under appname, using ListResBuf. The result is
    ''' True whenever the object could be read, whether or not it carries data for that application.
    ''' </summary>
    Function ListXData(ByVal appname As String, ByVal objId As ObjectId) As Boolean
        ListXData = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim obj As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                ' GetXDataForApplication yields Nothing when the object has no data for appname,
                ' so the check below is what lets such objects pass quietly.
                Dim rb As ResultBuffer = obj.GetXDataForApplication(appname)

                If Not IsNothing(rb) Then
                    ListResBuf(rb)
                    rb.Dispose()
                End If

                acTrans.Commit()
                ListXData = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( ListXData - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        Return ListXData
    End Function

    ''' <summary>
    ''' Assigns rb as the object's extended data and returns True after the commit. The application
    ''' names inside rb must already be registered (see RegApp); otherwise AutoCAD rejects the
    ''' assignment, and this prints the error and returns False.
    ''' </summary>
    Function AddXData(ByVal objId As ObjectId, ByVal rb As ResultBuffer) As Boolean
        AddXData = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim obj As DBObject = acTrans.GetObject(objId, OpenMode.ForWrite)
                obj.XData = rb
                acTrans.Commit()
                AddXData = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( AddXData - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        Return AddXData
    End Function

    ''' <summary>
    ''' Appends obj to the model space block of the working database and returns its new id, or
    ''' ObjectId.Null on failure. Every Create... function hands its freshly built entity to this
    ''' method. obj must be a new entity that no database owns yet.
    ''' </summary>
    Function AddObject2DB(ByVal obj As DBObject) As ObjectId
        Dim objId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                ' BLOCK TABLERECORDの取得
                Dim acBlkTbl As BlockTable
                ' The block table is only read, to find the model space record; that record is
                ' opened ForWrite because AppendEntity changes it.
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                                OpenMode.ForWrite)
                ' オブジェクトの挿入 Bolck TableへAdd
                objId = acBlkTblRec.AppendEntity(obj)
                ' AddNewlyCreatedDBObject registers the appended object with the transaction,
                ' which AutoCAD requires for every object added to the database inside a
                ' transaction.
                acTrans.AddNewlyCreatedDBObject(obj, True)

                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                    "( AddObject2DB - " & ex.Message & " )"
                AcadPrompt(szMsg)
                objId = ObjectId.Null
            End Try
        End Using

        Return objId
    End Function

    ''' <summary>
    ''' Registers appname in the RegApp table, which extended data needs before it can be attached.
    ''' Returns True only when a new record was added. For a name that is already registered it
    ''' returns False and leaves appregId unchanged, because regAppId stays Null and the assignment
    ''' after the transaction is skipped.
    ''' </summary>
    Function RegApp(ByRef appregId As ObjectId, ByVal appname As String) As Boolean
        RegApp = False

        Dim regAppId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim rec As RegAppTableRecord = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim regAppTable As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                If Not regAppTable.Has(appname) Then
                    ' The table is opened ForRead for the Has check and upgraded to write only
                    ' when a record has to be added.
                    regAppTable.UpgradeOpen()
                    rec = New RegAppTableRecord()
                    rec.Name = appname
                    ' Add returns the id of the new record; a non-null id here is what later lets
                    ' appregId be written.
                    regAppId = regAppTable.Add(rec)
                    acTrans.AddNewlyCreatedDBObject(rec, True)
                    RegApp = True
                End If
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not rec Is Nothing And Not regAppId.IsNull Then
                    rec.Dispose()
                End If

                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( RegApp - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        If Not regAppId.IsNull Then
            appregId = regAppId
        End If

        Return RegApp
    End Function

    ''' <summary>
    ''' Convenience overload for callers that only need the application registered and not its
    ''' record id.
    ''' </summary>
    Function RegApp(ByVal appname As String) As Boolean
        Dim unUse As ObjectId
        Return RegApp(unUse, appname)
    End Function

    ''' <summary>
    ''' Ensures an entry named dictname exists in the dictionary parent_dictId and returns its id
    ''' through dictId. Returns True only when a new DBDictionary was created; an existing entry
    ''' returns its id with False. dictId is assigned after the transaction in every path that
    ''' reaches the end.
    ''' </summary>
    Function AddNamedObjectDictionary(ByRef dictId As ObjectId, ByVal parent_dictId As ObjectId, ByVal dictname As String) As Boolean
        AddNamedObjectDictionary = False

        Dim new_dictId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim ndict As DBDictionary = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim pdict As DBDictionary = acTrans.GetObject(parent_dictId, OpenMode.ForWrite)
                ' An existing entry is returned as is, whatever kind of object it holds; it is not
                ' checked to be a dictionary.
                If pdict.Contains(dictname) Then
                    new_dictId = pdict.GetAt(dictname)
                Else
                    ndict = New DBDictionary()
                    ' SetAt stores the new dictionary under dictname and returns its id; the
                    ' parent is already open for write.
                    new_dictId = pdict.SetAt(dictname, ndict)
                    acTrans.AddNewlyCreatedDBObject(ndict, True)
                    AddNamedObjectDictionary = True
                End If
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not ndict Is Nothing And Not new_dictId.IsNull Then
                    ndict.Dispose()
                End If

                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( AddNamedObjectDictionary - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        dictId = new_dictId

        Return AddNamedObjectDictionary
    End Function

    ''' <summary>
    ''' Convenience overload that discards the entry's id.
    ''' </summary>
    Function AddNamedObjectDictionary(ByVal parent_dictId As ObjectId, ByVal dictname As String) As Boolean
        Dim unUse As ObjectId
        Return AddNamedObjectDictionary(unUse, parent_dictId, dictname)
    End Function

    ''' <summary>
    ''' Removes the entry dictname from the dictionary parent_dictId. Returns True only when such an
    ''' entry existed; a missing name is not an error and returns False.
    ''' </summary>
    Function RemoveNamedObjectDictionary(ByVal parent_dictId As ObjectId, ByVal dictname As String) As Boolean
        RemoveNamedObjectDictionary = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim pdict As DBDictionary = acTrans.GetObject(parent_dictId, OpenMode.ForWrite)
                If pdict.Contains(dictname) Then
                    pdict.Remove(dictname)
                    RemoveNamedObjectDictionary = True
                End If
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( RemoveNamedObjectDictionary - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        Return RemoveNamedObjectDictionary
    End Function

    ''' <summary>
    ''' Prints the data of the Xrecord stored under xrecname in objId's extension dictionary. When
    ''' the object has no extension dictionary it prints a notice and still returns True. A missing
    ''' xrecname makes GetAt throw, so the catch prints the error and the result is False.
    ''' </summary>
    Function ListXRecord2Ent(ByVal objId As ObjectId, ByVal xrecname As String) As Boolean
        ListXRecord2Ent = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim pent As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                Dim xdicId As ObjectId = pent.ExtensionDictionary
                If Not xdicId.IsNull Then
                    Dim xdic As DBDictionary = acTrans.GetObject(xdicId, OpenMode.ForRead)
                    Dim xdicItemId As ObjectId = xdic.GetAt(xrecname)
                    ' The entry is assumed to be an Xrecord, the shape AddXRecord2Ent stores.
                    Dim xrec As Xrecord = acTrans.GetObject(xdicItemId, OpenMode.ForRead)
                    Dim xrecData As ResultBuffer = xrec.Data
                    If Not IsNothing(xrecData) Then
                        ListResBuf(xrecData)
                        xrecData.Dispose()
                    End If
                Else
                    AcadPrompt(vbCrLf & "XRecord is Nothing. ")
                End If

                acTrans.Commit()
                ListXRecord2Ent = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( ListXRecord2Ent - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        Return ListXRecord2Ent
    End Function

    ''' <summary>
    ''' Adds an Xrecord holding rb under xrecname in the dictionary parent_dictId and returns its id
    ''' through xrecId. An existing entry of that name is kept unchanged and rb is not written to
    ''' it. The result is then False with the existing id; it is True only when a new Xrecord was
    ''' stored.
    ''' </summary>
    Function AddXRecord2Dict(ByRef xrecId As ObjectId, ByVal parent_dictId As ObjectId, _
                             ByVal xrecname As String, _
                             ByVal rb As ResultBuffer) As Boolean
        AddXRecord2Dict = False

        Dim new_recId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim xrec As Xrecord = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim pdict As DBDictionary = acTrans.GetObject(parent_dictId, OpenMode.ForWrite)
                If pdict.Contains(xrecname) Then
                    new_recId = pdict.GetAt(xrecname)
                Else
                    xrec = New Xrecord()
                    ' The data is placed on the Xrecord before it is added to the dictionary, so
                    ' the two are stored together on Commit.
                    xrec.Data = rb
                    new_recId = pdict.SetAt(xrecname, xrec)
                    acTrans.AddNewlyCreatedDBObject(xrec, True)
                    AddXRecord2Dict = True
                End If
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not xrec Is Nothing And Not new_recId.IsNull Then
                    xrec.Dispose()
                End If

                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( AddXRecord2Dict - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        xrecId = new_recId

        Return AddXRecord2Dict
    End Function

    ''' <summary>
    ''' Convenience overload that discards the Xrecord's id.
    ''' </summary>
    Function AddXRecord2Dict(ByVal parent_dictId As ObjectId, _
                             ByVal xrecname As String, _
                             ByVal rb As ResultBuffer) As Boolean
        Dim unUse As ObjectId
        Return AddXRecord2Dict(unUse, parent_dictId, xrecname, rb)
    End Function

    ''' <summary>
    ''' Stores rb as an Xrecord named xrecname in objId's extension dictionary, creating that
    ''' dictionary first when the object has none. Unlike AddXRecord2Dict there is no check for an
    ''' existing name: SetAt puts the new Xrecord under xrecname in place of any earlier entry.
    ''' Returns True after a successful commit, with the new id in xrecId.
    ''' </summary>
    Function AddXRecord2Ent(ByRef xrecId As ObjectId, ByVal objId As ObjectId, _
                            ByVal xrecname As String, _
                            ByVal rb As ResultBuffer) As Boolean
        AddXRecord2Ent = False

        Dim new_recid As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim xrec As Xrecord = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim pent As DBObject = acTrans.GetObject(objId, OpenMode.ForWrite)
                Dim xdicId As ObjectId = pent.ExtensionDictionary
                If xdicId.IsNull Then
                    ' The object is already open for write, which CreateExtensionDictionary needs;
                    ' the new dictionary's id is read back from ExtensionDictionary right after.
                    pent.CreateExtensionDictionary()
                    xdicId = pent.ExtensionDictionary
                    AddXRecord2Ent = True
                End If

                Dim xdic As DBDictionary = acTrans.GetObject(xdicId, OpenMode.ForWrite)
                xrec = New Xrecord()
                xrec.Data = rb
                new_recid = xdic.SetAt(xrecname, xrec)
                acTrans.AddNewlyCreatedDBObject(xrec, True)
                AddXRecord2Ent = True
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not xrec Is Nothing And Not new_recid.IsNull Then
                    xrec.Dispose()
                End If

                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( AddXRecord2Ent - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        xrecId = new_recid
        Return AddXRecord2Ent
    End Function

    ''' <summary>
    ''' Convenience overload that discards the Xrecord's id.
    ''' </summary>
    Function AddXRecord2Ent(ByVal objId As ObjectId, _
                            ByVal xrecname As String, _
                            ByVal rb As ResultBuffer) As Boolean
        Dim unUse As ObjectId
        Return AddXRecord2Ent(unUse, objId, xrecname, rb)
    End Function

    ''' <summary>
    ''' Returns the id of the text style named styleName, or ObjectId.Null when no such style exists
    ''' or reading the table fails. Has is checked first, so a missing name does not go through the
    ''' exception path.
    ''' </summary>
    Function GetTextStyleId(ByVal styleName As String) As ObjectId
        Dim retId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            retId = ObjectId.Null
            Try
                Dim acTxtStyleTbl As TextStyleTable
                acTxtStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                If acTxtStyleTbl.Has(styleName) Then
                    ' Get the style id
                    retId = acTxtStyleTbl(styleName)
                End If

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( GetTextStyleId - " & ex.Message & " )"
                AcadPrompt(szMsg)
                retId = ObjectId.Null
            End Try
        End Using

        Return retId
    End Function

    ''' <summary>
    ''' Appends one TextStyleMinimumProperty for every record in the text style table, holding the
    ''' style name and its TextSize. The collection is not cleared first, so entries already in it
    ''' stay. Returns True when at least one style was added.
    ''' </summary>
    Function GetTextStyleInfo(ByRef arTextStyle As Collection) As Boolean
        GetTextStyleInfo = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim acTxtStyleTbl As TextStyleTable
                acTxtStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' Step through each textstyle in the textstyle table
                Dim textStyleTblEnum As SymbolTableEnumerator = acTxtStyleTbl.GetEnumerator()
                textStyleTblEnum.Reset()
                Dim acTxtStylTblRec As TextStyleTableRecord
                While textStyleTblEnum.MoveNext()
                    ' ObjectId.GetObject opens the record through the top transaction, here
                    ' acTrans, so it is closed when acTrans ends.
                    acTxtStylTblRec = textStyleTblEnum.Current.GetObject(OpenMode.ForRead)
                    Dim prop As New TextStyleMinimumProperty
                    prop.stylename = acTxtStylTblRec.Name
                    prop.height = acTxtStylTblRec.TextSize
                    arTextStyle.Add(prop)
                    GetTextStyleInfo = True
                End While
                textStyleTblEnum.Dispose()
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( GetTextStyleInfo - " & ex.Message & " )"
                AcadPrompt(szMsg)
                GetTextStyleInfo = False
            End Try
        End Using

        Return GetTextStyleInfo
    End Function

    ''' <summary>
    ''' Reads one text style by name and returns its id, height, obliquing angle and width factor
    ''' through the ByRef arguments. styleId is reset to ObjectId.Null first. The other outputs are
    ''' written only when the style exists, which is also the only case that returns True.
    ''' </summary>
    Function GetTextStyleInfo(ByRef styleId As ObjectId, _
                              ByRef textHeight As Double, ByRef textAngle As Double, ByRef textScale As Double, _
                              ByVal styleName As String) As Boolean
        GetTextStyleInfo = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            styleId = ObjectId.Null
            Try
                Dim acTxtStyleTbl As TextStyleTable
                acTxtStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                If acTxtStyleTbl.Has(styleName) Then
                    ' Get the style id
                    styleId = acTxtStyleTbl(styleName)
                    ' Open the style 
                    Dim stylerec As TextStyleTableRecord = styleId.GetObject(OpenMode.ForRead)
                    textHeight = stylerec.TextSize
                    ' A TextSize of zero (within 0.000001, as tested by IsZero) means the style
                    ' has no fixed height, so PriorSize, the height last used with the style, is
                    ' returned instead. For example, TextSize 0 and PriorSize 2.5 give textHeight
                    ' 2.5.
                    If WelviDorlib.CommonModule.IsZero(textHeight, 0.000001) Then
                        textHeight = stylerec.PriorSize
                    End If
                    ' ObliquingAngle is in radians, and XScale is the width factor.
                    textAngle = stylerec.ObliquingAngle
                    textScale = stylerec.XScale

                    GetTextStyleInfo = True
                End If

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( GetTextStyleInfo - " & ex.Message & " )"
                AcadPrompt(szMsg)
                GetTextStyleInfo = False
            End Try
        End Using

        Return GetTextStyleInfo
    End Function

    ''' <summary>
    ''' Returns the id, color, linetype id, lineweight, lock and freeze state of the layer named
    ''' layername through the ByRef arguments. An empty or Nothing name returns False at once
    ''' without touching any output. Otherwise layerId is reset to Null, and the rest are written
    ''' only when the layer exists, the case that returns True.
    ''' </summary>
    Function GetLayerInfo(ByRef layerId As ObjectId, _
                          ByRef color As Color, ByRef ltypeId As ObjectId, ByRef lweight As LineWeight, _
                          ByRef bLock As Boolean, ByRef bFrozen As Boolean, _
                          ByVal layername As String) As Boolean
        GetLayerInfo = False
        If String.IsNullOrEmpty(layername) Then
            Return False
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            layerId = ObjectId.Null
            Try
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)

                If acLyrTbl.Has(layername) Then
                    layerId = acLyrTbl(layername)
                    Dim lrec As LayerTableRecord = acTrans.GetObject(layerId, OpenMode.ForRead)
                    color = lrec.Color
                    ltypeId = lrec.LinetypeObjectId
                    lweight = lrec.LineWeight
                    bLock = lrec.IsLocked
                    bFrozen = lrec.IsFrozen
                    GetLayerInfo = True
                End If

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                    "( GetLayerInfo - " & ex.Message & " )"
                AcadPrompt(szMsg)
                GetLayerInfo = False
            End Try
        End Using

        Return GetLayerInfo
    End Function

    ''' <summary>
    ''' Fills arHatchPatternInfo with the name and description of each pattern header in the pattern
    ''' file patFilename, located through AutoCAD's file search. The collection is cleared first.
    ''' The result is True only when at least one pattern was read.
    ''' </summary>
    Function GetHatchPatternInfo(ByRef arHatchPatternInfo As Collection, ByVal patFilename As String) As Boolean
        GetHatchPatternInfo = False

        Dim delimiter() As Char = New [Char]() {","c}

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        arHatchPatternInfo.Clear()
        Try
            ' The default pat file that holds all the standard AutoCAD hatch patterns is called
            ' acad.pat and you can find it in the folder (textsupportpath variable)
            Dim patPath As String = HostApplicationServices.Current.FindFile(patFilename, acCurDb, FindFileHint.PatternFile)
            Dim patReader As IO.TextReader = My.Computer.FileSystem.OpenTextFileReader(patPath, System.Text.Encoding.Default)
            Dim line As String
            Dim str As String
            ' Peek returns -1 at end of file, so the loop reads each line exactly once.
            While patReader.Peek() <> -1

                line = patReader.ReadLine()

                ' blank line
                If String.IsNullOrEmpty(line) Then
                    Continue While
                End If

                ' comment line
                If line.Chars(0) <> "*" Then
                    ' Every line not starting with '*' is skipped here, including the numeric
                    ' definition rows that follow each header, not only comments.
                    Continue While
                End If

                ' For a header "*P1, first pattern", TrimStart removes the leading asterisk and
                ' Split gives "P1" and " first pattern". After Trim, the name is "P1" and the
                ' description "first pattern". A description that itself contains commas keeps
                ' only the text before its first comma.
                str = line.TrimStart("*"c)
                Dim slst() As String
                slst = str.Split(delimiter)
                Dim nCnt As Integer = slst.Length
                ' A header with no comma gives a single field and is skipped, so patterns without
                ' a description are not listed.
                If nCnt < 2 Then
                    Continue While
                End If
                Dim prop As New HatchPatternMinimumProperty
                ' Only the first two fields are used; the loop leaves right after storing the
                ' description.
                For i = 0 To nCnt - 1
                    str = slst(i).Trim()
                    If i = 0 Then
                        ' パターン名
                        prop.name = str
                    ElseIf i = 1 Then
                        ' パターン説明
                        prop.description = str
                        Exit For
                    End If
                Next
                arHatchPatternInfo.Add(prop)
            End While
            patReader.Close()

            If 0 < arHatchPatternInfo.Count Then
                GetHatchPatternInfo = True
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_DATA & _
                "( GetHatchPatternInfo - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return GetHatchPatternInfo
    End Function

    ''' <summary>
    ''' Returns in layerId the id of the layer named layername, creating it with ACI color
    ''' colorIndex when it does not exist. The result is True only for a new layer; an existing
    ''' layer keeps its own color and returns False. layerId is assigned after the transaction.
    ''' </summary>
    Function CreateLayer(ByRef layerId As ObjectId, _
                         ByVal layername As String, _
                         Optional ByVal colorIndex As Short = 256) As Boolean
        CreateLayer = False

        Dim new_layerId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim lrec As LayerTableRecord = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim acLyrTbl As LayerTable
                ' The table is opened ForWrite up front because Add may be needed; an existing
                ' layer is not changed.
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite)

                If acLyrTbl.Has(layername) Then
                    new_layerId = acLyrTbl(layername)
                Else
                    lrec = New LayerTableRecord()
                    lrec.Name = layername
                    lrec.Color = Color.FromColorIndex(ColorMethod.ByAci, colorIndex)
                    new_layerId = acLyrTbl.Add(lrec)
                    acTrans.AddNewlyCreatedDBObject(lrec, True)
                    CreateLayer = True
                End If
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not lrec Is Nothing And Not new_layerId.IsNull Then
                    lrec.Dispose()
                End If

                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( CreateLayer - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        layerId = new_layerId

        Return CreateLayer
    End Function

    ''' <summary>
    ''' Like the overload above, but copies color, frozen, name, lock, linetype id and lineweight
    ''' from layerProp onto a new layer. An existing layer of that name is returned unchanged with
    ''' False, so layerProp is not applied to it. layerId is cleared to Null at the start and set
    ''' inside the transaction.
    ''' </summary>
    Function CreateLayer(ByRef layerId As ObjectId, _
                         ByVal layerProp As LayerMinimumProperty) As Boolean
        CreateLayer = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim lrec As LayerTableRecord = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            layerId = ObjectId.Null
            Try
                ' Open the Layer table record for read
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite)

                If acLyrTbl.Has(layerProp.layername) Then
                    layerId = acLyrTbl(layerProp.layername)
                Else
                    lrec = New LayerTableRecord()
                    lrec.Color = layerProp.color
                    lrec.IsFrozen = layerProp.frozen
                    lrec.Name = layerProp.layername
                    lrec.IsLocked = layerProp.lock
                    ' The linetype id is assigned as given, so it has to come from this database's
                    ' linetype table, such as an id returned by CreateLinetype or GetLTypeId.
                    lrec.LinetypeObjectId = layerProp.ltypeId
                    lrec.LineWeight = layerProp.lweight
                    layerId = acLyrTbl.Add(lrec)
                    acTrans.AddNewlyCreatedDBObject(lrec, True)
                    CreateLayer = True
                End If

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not lrec Is Nothing And Not layerId.IsNull Then
                    lrec.Dispose()
                End If

                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( CreateLayer - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        Return CreateLayer
    End Function

    ''' <summary>
    ''' Returns in ltypeId the id of the linetype ltname, loading it from the linetype file filename
    ''' (acad.lin by default) when the database does not have it yet. The result is True only when a
    ''' load happened. If the name is not in the file, the load or the lookup throws and ltypeId
    ''' ends as ObjectId.Null.
    ''' </summary>
    Function CreateLinetype(ByRef ltypeId As ObjectId, _
                            ByVal ltname As String, _
                            Optional ByVal filename As String = "acad.lin") As Boolean
        CreateLinetype = False

        Dim new_ltypeId As ObjectId = ObjectId.Null

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim acLineTypeTbl As LinetypeTable
                acLineTypeTbl = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForWrite)

                If Not acLineTypeTbl.Has(ltname) Then
                    acCurDb.LoadLineTypeFile(ltname, filename)
                    CreateLinetype = True
                End If
                ' The lookup runs in both branches, so an already loaded linetype also gets its id
                ' returned.
                new_ltypeId = acLineTypeTbl(ltname)
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ACADOBJ & _
                    "( CreateLinetype - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using

        ltypeId = new_ltypeId

        Return CreateLinetype
    End Function

    ''' <summary>
    ''' Builds a DBPoint at pt and applies entParam to it through SetParam. The point is in no
    ''' database yet, so the caller owns it and must add it (as CreatePoint does through
    ''' AddObject2DB) or dispose it. Returns Nothing when an AutoCAD exception occurs.
    ''' </summary>
    Function CreatePointObject(ByVal pt As Point3d, _
                               ByVal entParam As AcadEntityParam) As DBObject
        Dim pobj As DBPoint = Nothing

        Try
            pobj = New DBPoint(pt)
            entParam.SetParam(pobj)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not pobj Is Nothing Then
                pobj.Dispose()
                pobj = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePointObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return pobj
    End Function

    ''' <summary>
    ''' Builds the point with CreatePointObject and appends it to model space, returning its id or
    ''' ObjectId.Null when either step fails.
    ''' </summary>
    Function CreatePoint(ByVal pt As Point3d, ByVal entParam As AcadEntityParam) As ObjectId
        Dim objId As ObjectId = ObjectId.Null

        Dim pobj As DBPoint = Nothing
        Try
            pobj = CreatePointObject(pt, entParam)
            If Not pobj Is Nothing Then
                objId = AddObject2DB(pobj)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not pobj Is Nothing Then
                pobj.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePoint - " & ex.Message & " )"
            AcadPrompt(szMsg)
            objId = ObjectId.Null
        End Try

        Return objId
    End Function

    ''' <summary>
    ''' Builds one unsaved DBPoint per entry in points, all with the same entParam. A point that
    ''' fails to build is left out, so the result can hold fewer objects than points.
    ''' </summary>
    Function CreatePointObject(ByVal points As Point3dCollection, _
                               ByVal entParam As AcadEntityParam) As DBObjectCollection
        Dim objs As New DBObjectCollection
        Dim pObj As DBPoint = Nothing

        Try
            For Each pt As Point3d In points
                pObj = CreatePointObject(pt, entParam)
                If Not pObj Is Nothing Then
                    objs.Add(pObj)
                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePointObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return objs
    End Function

    ''' <summary>
    ''' Adds every point built by CreatePointObject to model space and collects the ids of those
    ''' that were added. Each AddObject2DB call runs its own transaction, so points added before a
    ''' later failure stay in the drawing.
    ''' </summary>
    Function CreatePoint(ByVal points As Point3dCollection, _
                         ByVal entParam As AcadEntityParam) As ObjectIdCollection
        Dim objIds = New ObjectIdCollection
        Dim pobjs As New DBObjectCollection

        Try
            ' Create point object collection
            pobjs = CreatePointObject(points, entParam)
            ' Add each point object to DB
            For Each pobj As DBPoint In pobjs
                If Not pobj Is Nothing Then
                    Dim objId As ObjectId = AddObject2DB(pobj)
                    If Not objId.IsNull Then
                        objIds.Add(objId)
                    End If
                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePoint - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return objIds
    End Function

    ''' <summary>
    ''' Builds an unsaved simple Polyline2d through points. When the last point equals the first
    ''' within MyTolerance.Tol, the repeated point is dropped and the polyline is marked closed
    ''' instead. For five points whose fifth equals the first, count goes from 4 to 3 and four
    ''' vertices are used. points must hold at least one point, since points(0) is read.
    ''' </summary>
    Function CreatePolyline2DObject(ByVal points As Point3dCollection, _
                                    ByVal entParam As AcadEntityParam) As DBObject
        Dim poly As Polyline2d = Nothing

        Dim bClosed As Boolean
        Dim dStartWidth As Double = 0.0
        Dim dEndWidth As Double = 0.0
        Dim dConstantWidth As Double = 0.0
        ' One zero width per vertex is added, and the constant, start and end widths are zero, so
        ' the polyline has no width anywhere.
        Dim dWidth As New DoubleCollection

        Try
            Dim count As Integer = points.Count - 1
            Dim ptFirst As Point3d = points(0)
            Dim ptLast As Point3d = points(count)
            Dim ps As Point3dCollection = New Point3dCollection
            Dim i As Integer

            If ptFirst.IsEqualTo(ptLast, MyTolerance.Tol) Then
                bClosed = True
                ' Decrementing count keeps the repeated closing point out of the vertex list; the
                ' closed flag supplies the segment back to the first vertex.
                count = count - 1
            Else
                bClosed = False
            End If

            For i = 0 To count
                ps.Add(points(i))
                dWidth.Add(0.0)
            Next

            ' SetParam runs after construction, so whatever it assigns is on the polyline when it
            ' is returned.
            poly = New Polyline2d(Poly2dType.SimplePoly, ps, dConstantWidth, bClosed, dStartWidth, dEndWidth, dWidth)
            entParam.SetParam(poly)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not poly Is Nothing Then
                poly.Dispose()
                poly = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePolyline2DObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return poly
    End Function

    ''' <summary>
    ''' Builds the polyline with CreatePolyline2DObject and appends it to model space, returning its
    ''' id or ObjectId.Null.
    ''' </summary>
    Function CreatePolyline2D(ByVal points As Point3dCollection, _
                              ByVal entParam As AcadEntityParam) As ObjectId
        Dim retid As ObjectId = ObjectId.Null
        Dim poly As Polyline2d = Nothing

        Try
            poly = CreatePolyline2DObject(points, entParam)
            If Not poly Is Nothing Then
                retid = AddObject2DB(poly)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not poly Is Nothing Then
                poly.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePolyline2D - " & ex.Message & " )"
            AcadPrompt(szMsg)
            retid = ObjectId.Null
        End Try

        Return retid
    End Function

    ''' <summary>
    ''' Uses the same closing rule as CreatePolyline2DObject, but builds a Polyline3d, which keeps
    ''' each point's Z coordinate and has no widths.
    ''' </summary>
    Function CreatePolyline3DObject(ByVal points As Point3dCollection, _
                                    ByVal entParam As AcadEntityParam) As DBObject
        Dim Poly As Polyline3d = Nothing

        Dim bClosed As Boolean

        Try
            Dim count As Integer = points.Count - 1
            Dim ptFirst As Point3d = points(0)
            Dim ptLast As Point3d = points(count)
            Dim ps As Point3dCollection = New Point3dCollection
            Dim i As Integer
            If ptFirst.IsEqualTo(ptLast, MyTolerance.Tol) Then
                bClosed = True
                count = count - 1
            Else
                bClosed = False
            End If
            For i = 0 To count
                ps.Add(points(i))
            Next

            Poly = New Polyline3d(Poly2dType.SimplePoly, ps, bClosed)
            entParam.SetParam(Poly)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not Poly Is Nothing Then
                Poly.Dispose()
                Poly = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePolyline3DObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return Poly
    End Function

    ''' <summary>
    ''' Builds the polyline with CreatePolyline3DObject and appends it to model space, returning its
    ''' id or ObjectId.Null.
    ''' </summary>
    Function CreatePolyline3D(ByVal points As Point3dCollection, _
                              ByVal entParam As AcadEntityParam) As ObjectId
        Dim retid As ObjectId = ObjectId.Null
        Dim poly As Polyline3d = Nothing

        Try
            poly = CreatePolyline3DObject(points, entParam)
            If Not poly Is Nothing Then
                retid = AddObject2DB(poly)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not poly Is Nothing Then
                poly.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreatePolyline3D - " & ex.Message & " )"
            AcadPrompt(szMsg)
            retid = ObjectId.Null
        End Try

        Return retid
    End Function

    ''' <summary>
    ''' Builds an unsaved, non-associative hatch bounded by the entity external_objId, with one
    ''' inner loop for each id in arInternalIds, filled with the predefined pattern pattern_name at
    ''' the given scale and angle. The boundary entities must already be in the database.
    ''' arInternalIds must not be Nothing; pass an empty collection for no inner loops. Returns
    ''' Nothing after printing a message when the hatch cannot be built or evaluated.
    ''' </summary>
    Function CreateHatchObject(ByVal external_objId As ObjectId, _
                               ByVal arInternalIds As ObjectIdCollection, _
                               ByVal entParam As AcadEntityParam, _
                               Optional ByVal pattern_name As String = "solid", _
                               Optional ByVal scale As Double = 1.0, _
                               Optional ByVal angle As Double = 0.0) As DBObject
        Dim hatchObj As Hatch = Nothing
        Dim szMsg As String = String.Empty
        Try
            Dim objIdColl As New ObjectIdCollection()
            objIdColl.Add(external_objId)

            hatchObj = New Hatch()
            ' Database defaults are set first, so values that SetParam assigns afterwards take
            ' precedence over them.
            hatchObj.SetDatabaseDefaults()
            entParam.SetParam(hatchObj)

            ' With Associative False, the hatch does not follow later edits of its boundary
            ' objects.
            hatchObj.Associative = False
            hatchObj.AppendLoop(HatchLoopTypes.External, objIdColl)
            ' 内側のループ定義追加
            If 0 < arInternalIds.Count Then
                ' One collection is reused for each inner id and cleared after each AppendLoop, so
                ' every id forms its own loop instead of one loop gathering them all.
                Dim internalIdColl As New ObjectIdCollection()
                For Each objId As ObjectId In arInternalIds
                    internalIdColl.Add(objId)
                    hatchObj.AppendLoop(HatchLoopTypes.[Default], internalIdColl)
                    internalIdColl.Clear()
                Next
            End If

            ' The hatch is placed in the plane with normal Z at elevation 0, whatever the
            ' boundaries' own elevation.
            hatchObj.Normal = Vector3d.ZAxis
            hatchObj.Elevation = 0.0

            ' Angle and scale are assigned before SetHatchPattern, which generates the pattern
            ' from the values current at that call.
            hatchObj.PatternAngle = angle
            hatchObj.PatternScale = scale
            hatchObj.SetHatchPattern(HatchPatternType.PreDefined, pattern_name)

            Try
                ' EvaluateHatch computes the fill here, so pattern errors surface before the hatch
                ' reaches the database. The ambiguous-output and too-dense cases get dedicated
                ' messages that include the scale.
                hatchObj.EvaluateHatch(False)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If ErrorStatus.AmbiguousOutput = ex.ErrorStatus Then
                    ' eAmbiguousOutput 5 (0x5, 0xFFFFFFFB)
                    szMsg = vbCrLf & String.Format(My.Resources.IDS_ERR_HATCH_AMBIGUOUS_OUTPUT, scale)
                ElseIf ErrorStatus.HatchTooDense = ex.ErrorStatus Then
                    ' eHatchTooDense 420 (0x1A4, 0xFFFFFE5C)
                    szMsg = vbCrLf & String.Format(My.Resources.IDS_ERR_HATCH_TOO_DENSE, scale)
                Else
                    szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                        "( CreateHatchObject - " & ex.Message & " )"
                End If

                ' The hatch never reached the database, so it is disposed here, and Nothing tells
                ' the caller that nothing was created.
                hatchObj.Dispose()
                hatchObj = Nothing
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateHatchObject - " & ex.Message & " )"
            If Not hatchObj Is Nothing Then
                hatchObj.Dispose()
                hatchObj = Nothing
            End If
        End Try

        ' Messages from either catch are printed once here, after any disposal.
        If Not String.IsNullOrEmpty(szMsg) Then
            AcadPrompt(szMsg)
        End If

        Return hatchObj
    End Function

    ''' <summary>
    ''' Builds the hatch with CreateHatchObject and appends it to model space. A Nothing result
    ''' means the error was already printed, and ObjectId.Null is returned.
    ''' </summary>
    Function CreateHatch(ByVal external_objId As ObjectId, _
                         ByVal arInternalIds As ObjectIdCollection, _
                         ByVal entParam As AcadEntityParam, _
                         Optional ByVal pattern_name As String = "solid", _
                         Optional ByVal scale As Double = 1.0, _
                         Optional ByVal angle As Double = 0.0) As ObjectId
        Dim hatchId As ObjectId = ObjectId.Null
        Dim hatchObj As Hatch = Nothing

        Try
            hatchObj = CreateHatchObject(external_objId, arInternalIds, entParam, pattern_name, scale, angle)
            If Not hatchObj Is Nothing Then
                hatchId = AddObject2DB(hatchObj)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not hatchObj Is Nothing Then
                hatchObj.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateHatch - " & ex.Message & " )"
            AcadPrompt(szMsg)
            hatchId = ObjectId.Null
        End Try


        Return hatchId
    End Function


    ''' <summary>
    ''' Builds an unsaved Line from spt to ept with entParam applied; the caller owns it until it is
    ''' added, as CreateLine does.
    ''' </summary>
    Function CreateLineObject(ByVal spt As Point3d, ByVal ept As Point3d, _
                              ByVal entParam As AcadEntityParam) As DBObject
        Dim lineObj As Line = Nothing

        Try
            lineObj = New Line(spt, ept)
            entParam.SetParam(lineObj)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not lineObj Is Nothing Then
                lineObj.Dispose()
                lineObj = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateLineObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return lineObj
    End Function

    ''' <summary>
    ''' Builds the line with CreateLineObject and appends it to model space, returning its id or
    ''' ObjectId.Null.
    ''' </summary>
    Function CreateLine(ByVal spt As Point3d, ByVal ept As Point3d, _
                        ByVal entParam As AcadEntityParam) As ObjectId
        Dim lineid As ObjectId = ObjectId.Null
        Dim lineObj As Line = Nothing

        Try
            lineObj = CreateLineObject(spt, ept, entParam)
            If Not lineObj Is Nothing Then
                lineid = AddObject2DB(lineObj)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not lineObj Is Nothing Then
                lineObj.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateLine - " & ex.Message & " )"
            AcadPrompt(szMsg)
            lineid = ObjectId.Null
        End Try

        Return lineid
    End Function

    ''' <summary>
    ''' Builds an unsaved Circle of radius rad centered at cen with its normal along Z, so it lies
    ''' parallel to the XY plane at cen's Z; entParam is applied afterwards.
    ''' </summary>
    Function CreateCircleObject(ByVal rad As Double, ByVal cen As Point3d, _
                                ByVal entParam As AcadEntityParam) As DBObject
        Dim circleObj As Circle = Nothing

        Try
            circleObj = New Circle(cen, Vector3d.ZAxis, rad)
            entParam.SetParam(circleObj)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not circleObj Is Nothing Then
                circleObj.Dispose()
                circleObj = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateCircleObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return circleObj
    End Function

    ''' <summary>
    ''' Builds the circle with CreateCircleObject and appends it to model space, returning its id or
    ''' ObjectId.Null.
    ''' </summary>
    Function CreateCircle(ByVal rad As Double, ByVal cen As Point3d, _
                          ByVal entParam As AcadEntityParam) As ObjectId
        Dim crv As Circle
        Dim circleid As ObjectId = ObjectId.Null
        crv = Nothing

        Try
            crv = CreateCircleObject(rad, cen, entParam)
            If Not crv Is Nothing Then
                circleid = AddObject2DB(crv)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not crv Is Nothing Then
                crv.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateCircle - " & ex.Message & " )"
            AcadPrompt(szMsg)
            circleid = ObjectId.Null
        End Try

        Return circleid
    End Function

    ''' <summary>
    ''' Creates a new block definition named after szBlockName, fills it with the given unsaved
    ''' entities and returns the block's id. szBlockName is ByRef and comes back as the name
    ''' actually used. Every object in arDBObject must be an entity that is not yet in a database,
    ''' because each is appended and registered with the transaction here.
    ''' </summary>
    Function CreateBlock(ByRef szBlockName As String, ByVal arDBObject As DBObjectCollection) As ObjectId
        Dim blkId As ObjectId = ObjectId.Null

        Dim acCurDb As Database
        Dim acBlkTblRec As BlockTableRecord = Nothing
        ' The Static counter is shared by all calls of this overload and never reset, so suffixes
        ' keep rising across calls. If "A" exists, the first clash gives "A_1"; a later clash on
        ' "B" then gives "B_2", not "B_1". The other CreateBlock overload has its own counter.
        Static cntEnd As Integer = 0

        acCurDb = HostApplicationServices.WorkingDatabase
        Using aTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try
                ' BLOCK TABLEの取得
                Dim acBlkTbl As BlockTable
                acBlkTbl = aTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

                ' ユニークなブロック名を求める
                Dim szTmp As String
                szTmp = szBlockName
                ' The loop retries with a higher suffix until the name is free, so if "A_1" also
                ' exists the search moves on to "A_2".
                While acBlkTbl.Has(szTmp)
                    cntEnd = cntEnd + 1
                    szTmp = szBlockName & "_" & cntEnd.ToString
                End While
                szBlockName = szTmp

                ' BLOCK TABLEへの追加
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = szBlockName
                blkId = acBlkTbl.Add(acBlkTblRec)
                aTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' BLOCK TABLERECORDへの追加
                Dim rtObj As DBObject
                For Each rtObj In arDBObject
                    acBlkTblRec.AppendEntity(CType(rtObj, Entity))
                    aTrans.AddNewlyCreatedDBObject(rtObj, True)
                Next

                aTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not acBlkTblRec Is Nothing Then
                    acBlkTblRec.Dispose()
                End If

                Dim szMsg As String
                szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                    "( CreateBlock1 - " & ex.Message & " )"
                AcadPrompt(szMsg)
                blkId = ObjectId.Null
            End Try
        End Using

        Return blkId
    End Function

    ''' <summary>
    ''' Creates a new block definition holding copies of the entities in arObjectId and returns its
    ''' id. szBlockName comes back as the unique name used, found by the same suffix rule with this
    ''' overload's own Static counter. With bErase True, the originals are erased after being
    ''' copied, so the entities move into the block.
    ''' </summary>
    Function CreateBlock(ByRef szBlockName As String, ByVal arObjectId As ObjectIdCollection, _
                         Optional ByVal bErase As Boolean = False) As ObjectId
        Dim acCurDb As Database
        Dim blkId As ObjectId = ObjectId.Null
        Dim acBlkTblRec As BlockTableRecord = Nothing
        Static cntEnd As Integer = 0

        acCurDb = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try
                ' BLOCK TABLEの取得
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

                ' ユニークなブロック名を求める
                Dim szTmp As String
                szTmp = szBlockName
                While acBlkTbl.Has(szTmp)
                    cntEnd = cntEnd + 1
                    szTmp = szBlockName & "_" & cntEnd.ToString
                End While
                szBlockName = szTmp

                ' BLOCK TABLEへの追加
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = szBlockName
                blkId = acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' オブジェクトをBLOCK TABLERECORDへコピー
                Dim objId As ObjectId
                Dim pe As Entity
                Dim oe As Entity
                For Each objId In arObjectId
                    ' Each source is opened ForWrite so it can be erased when bErase is set; Clone
                    ' yields a copy outside the database, which is then appended to the block.
                    pe = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                    ' The block record's Origin stays at its default, so inserting the block at
                    ' the world origin puts the copies where the originals were.
                    oe = CType(pe.Clone, Autodesk.AutoCAD.DatabaseServices.Entity)
                    If Not oe Is Nothing Then
                        acBlkTblRec.AppendEntity(oe)
                        acTrans.AddNewlyCreatedDBObject(oe, True)
                        If bErase = True Then
                            pe.Erase()
                        End If
                    End If
                Next

                ' トランザクションを終了する
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not acBlkTblRec Is Nothing Then
                    acBlkTblRec.Dispose()
                End If

                Dim szMsg As String
                szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                    "( CreateBlock2 - " & ex.Message & " )"
                AcadPrompt(szMsg)
                blkId = ObjectId.Null
            End Try
        End Using

        Return blkId
    End Function


    ''' <summary>
    ''' Inserts a reference to block blkId into model space at insPnt and returns its id. An
    ''' attribute reference is built for every AttributeDefinition in the block. The reference goes
    ''' on the layer named in entParam.layerProperty when that name is set; no other entParam
    ''' settings are applied to it.
    ''' </summary>
    Function InsertBlock(ByVal blkId As ObjectId, ByVal insPnt As Point3d, _
                         ByVal entParam As AcadEntityParam) As ObjectId
        Dim insertedId As ObjectId = ObjectId.Null
        Dim blkRef As BlockReference = Nothing

        Dim acCollAttdef As DBObjectCollection = New DBObjectCollection
        Dim acCurDb As Database
        acCurDb = HostApplicationServices.WorkingDatabase
        Using aTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try
                Dim acBlkTbl As BlockTable
                acBlkTbl = aTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = aTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                               OpenMode.ForWrite)
                Dim blkTblRec As BlockTableRecord
                blkTblRec = aTrans.GetObject(blkId, OpenMode.ForRead)
                blkRef = New BlockReference(insPnt, blkId)

                If Not entParam.layerProperty Is Nothing AndAlso _
                    Not String.IsNullOrEmpty(entParam.layerProperty.layername) Then
                    With blkRef
                        ' Passing .LayerId ByRef makes VB copy the id that CreateLayer returns
                        ' back into the blkRef property. The reference therefore lands on that
                        ' layer, whether it was just created or already existed.
                        CreateLayer(.LayerId, entParam.layerProperty)
                    End With
                End If

                ' パラメータ（属性）を追加する
                Dim objId As ObjectId
                Dim obj As Entity
                For Each objId In blkTblRec
                    ' The False argument keeps erased objects from being opened; iterating the
                    ' block record yields the ids of its entities, and only attribute definitions
                    ' are used.
                    obj = aTrans.GetObject(objId, OpenMode.ForRead, False)
                    If TypeOf obj Is AttributeDefinition Then
                        Dim attdef As AttributeDefinition
                        Dim attref As AttributeReference
                        attdef = CType(obj, AttributeDefinition)
                        attref = New AttributeReference
                        attref.SetPropertiesFrom(attdef)
                        With attref
                            ' Only the insertion point is added to each definition's position,
                            ' because the reference keeps its default scale of 1 and rotation 0.
                            ' An attribute defined at (2,1,0) in a block inserted at (10,5,0) is
                            ' placed at (12,6,0).
                            .Position = New Point3d(attdef.Position.X + blkRef.Position.X, _
                                                    attdef.Position.Y + blkRef.Position.Y, _
                                                    attdef.Position.Z + blkRef.Position.Z)
                            ' Height, rotation, tag and text are copied from the definition, so
                            ' each attribute starts with the definition's default value.
                            .Height = attdef.Height
                            .Rotation = attdef.Rotation
                            .Tag = attdef.Tag
                            .TextString = attdef.TextString
                        End With
                        acCollAttdef.Add(attref)
                    End If
                Next

                ' The reference is appended to model space before its attributes, since
                ' AppendAttribute needs a reference that already belongs to the database.
                insertedId = acBlkTblRec.AppendEntity(blkRef)

                Dim Attribute As AttributeReference
                For Each Attribute In acCollAttdef
                    blkRef.AttributeCollection.AppendAttribute(Attribute)
                    aTrans.AddNewlyCreatedDBObject(Attribute, True)
                Next

                aTrans.AddNewlyCreatedDBObject(blkRef, True)
                aTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                If Not blkRef Is Nothing Then
                    blkRef.Dispose()
                End If

                Dim szMsg As String
                szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                    "( InsertBlock - " & ex.Message & " )"
                AcadPrompt(szMsg)
                insertedId = ObjectId.Null
            End Try
        End Using

        Return insertedId
    End Function


    ''' <summary>
    ''' Builds an unsaved AttributeDefinition with tag szName, default value szValue, an empty
    ''' prompt and text style textStyleId, then applies entParam and the text fields of textStyle.
    ''' Color, height and justification are assigned after SetParam, so they replace any value
    ''' SetParam gave those properties.
    ''' </summary>
    Function CreateAttdefObject(ByVal ins_pos As Point3d, ByVal szValue As String, _
                                ByVal szName As String, _
                                ByVal textStyleId As ObjectId, _
                                ByVal textStyle As TextStyleMinimumProperty, _
                                ByVal entParam As AcadEntityParam) As DBObject
        Dim pAttdef As AttributeDefinition = Nothing

        Try
            pAttdef = New AttributeDefinition(ins_pos, szValue, szName, "", textStyleId)
            entParam.SetParam(pAttdef)
            ' テキストスタイル情報
            With pAttdef
                .Color = textStyle.color
                .Height = textStyle.height
                .HorizontalMode = textStyle.horizontalmode
                .VerticalMode = textStyle.verticalmode
                ' AlignmentPoint is also set to the insertion point, so a justification other than
                ' left/baseline still places the text at ins_pos.
                .AlignmentPoint = ins_pos
            End With

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not pAttdef Is Nothing Then
                pAttdef.Dispose()
                pAttdef = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateAttdefObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return pAttdef
    End Function

    ''' <summary>
    ''' Builds the attribute definition with CreateAttdefObject and adds it to model space rather
    ''' than to a block, returning its id or ObjectId.Null.
    ''' </summary>
    Function CreateAttdef(ByVal ins_pos As Point3d, ByVal szValue As String, _
                          ByVal szName As String, _
                          ByVal textStyleId As ObjectId, _
                          ByVal textStyle As TextStyleMinimumProperty, _
                          ByVal entParam As AcadEntityParam) As ObjectId
        Dim acAttdef As AttributeDefinition
        Dim retId As ObjectId = ObjectId.Null
        acAttdef = Nothing

        Try
            acAttdef = CreateAttdefObject(ins_pos, szValue, szName, textStyleId, textStyle, entParam)
            If Not acAttdef Is Nothing Then
                '　Block Tableへの追加
                retId = AddObject2DB(acAttdef)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not acAttdef Is Nothing Then
                acAttdef.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateAttdef - " & ex.Message & " )"
            AcadPrompt(szMsg)
            retId = ObjectId.Null
        End Try

        Return retId
    End Function

    ''' <summary>
    ''' Builds unsaved single-line text at ins_pos with text style textStyleId and the color, height
    ''' and justification from textStyle. As in CreateAttdefObject, these are set after SetParam and
    ''' override it.
    ''' </summary>
    Function CreateTextObject(ByVal ins_pos As Point3d, ByVal szValue As String, _
                              ByVal textStyleId As ObjectId, _
                              ByVal textStyle As TextStyleMinimumProperty, _
                              ByVal entParam As AcadEntityParam) As DBText
        Dim acText As DBText = Nothing

        Try
            acText = New DBText
            entParam.SetParam(acText)
            With acText
                .Position = ins_pos
                .TextString = szValue
                .TextStyle = textStyleId
                .Color = textStyle.color
                .Height = textStyle.height
                .HorizontalMode = textStyle.horizontalmode
                .VerticalMode = textStyle.verticalmode
                .AlignmentPoint = ins_pos
            End With

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not acText Is Nothing Then
                acText.Dispose()
                acText = Nothing
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateTextObject - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return acText
    End Function

    ''' <summary>
    ''' Builds the text with CreateTextObject and appends it to model space, returning its id or
    ''' ObjectId.Null.
    ''' </summary>
    Function CreateText(ByVal ins_pos As Point3d, ByVal szValue As String, _
                        ByVal textStyleId As ObjectId, _
                        ByVal textStyle As TextStyleMinimumProperty, _
                        ByVal entParam As AcadEntityParam) As ObjectId
        Dim acText As DBText
        Dim retId As ObjectId = ObjectId.Null
        acText = Nothing

        Try
            acText = CreateTextObject(ins_pos, szValue, textStyleId, textStyle, entParam)
            If Not acText Is Nothing Then
                retId = AddObject2DB(acText)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If Not acText Is Nothing Then
                acText.Dispose()
            End If

            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                "( CreateText - " & ex.Message & " )"
            AcadPrompt(szMsg)
            retId = ObjectId.Null
        End Try

        Return retId
    End Function

    ''' <summary>
    ''' Tells whether the polygon through arPoint runs clockwise in the XY plane. It sums the cross
    ''' products of every edge, including the closing edge from the last point back to the first,
    ''' and treats a negative sum as clockwise. For (0,0),(0,1),(1,1),(1,0) the edge terms are 0,
    ''' -1, -1 and 0, giving -2, so the result is True. A sum of exactly 0 returns False.
    ''' </summary>
    Function IsClockwise(ByVal arPoint As Point3dCollection) As Boolean

        Dim i, j As Integer
        Dim tp1, tp2 As Point2d
        Dim vec As Point3d
        Dim total As Double = 0.0
        ' Points are projected onto the XY plane through the origin, so Z values do not affect the
        ' sum.
        Dim pl As New Plane(Point3d.Origin, Vector3d.ZAxis)

        Try
            For i = 0 To arPoint.Count - 2
                j = i + 1
                vec = arPoint(i)
                tp1 = vec.Convert2d(pl)
                vec = arPoint(j)
                tp2 = vec.Convert2d(pl)
                total = total + (tp1.X * tp2.Y - tp2.X * tp1.Y)
            Next

            ' After the loop, i holds arPoint.Count - 1, the last index, so this adds the closing
            ' edge from the last point to the first. For a single point the loop does not run, i
            ' is 0 and the sum stays 0.
            vec = arPoint(i)
            tp1 = vec.Convert2d(pl)
            vec = arPoint(0)
            tp2 = vec.Convert2d(pl)
            total = total + (tp1.X * tp2.Y - tp2.X * tp1.Y)

            If total < 0.0 Then
                ' 右回り
                Return True
            End If

            Return False

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM & _
                "( IsClockWize - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

    End Function

    ''' <summary>
    ''' Shows AutoCAD's open-file dialog with the given caption, extension filter and dialog name,
    ''' suggesting the file-name part of prev_filename. Returns the chosen full path, or an empty
    ''' string when the user cancels or the dialog fails.
    ''' </summary>
    Function SelectFileUsingAcadDialog(ByVal prev_filename As String, _
                                       ByVal ext As String, _
                                       ByVal caption As String, _
                                       ByVal dlgname As String) As String
        Dim slctFilename As String = ""

        Dim filename As String = String.Empty

        Try
            If Not String.IsNullOrEmpty(prev_filename) Then
                ' Get only file name
                slctFilename = IO.Path.GetFileName(prev_filename)
            End If

            ' The flags keep the dialog to local files: remote files are not transferred, URLs are
            ' not offered, and the default folder is forced.
            Dim dlog As New Autodesk.AutoCAD.Windows.OpenFileDialog( _
                                    caption, _
                                    slctFilename, _
                                    ext, _
                                    dlgname, _
                                    Autodesk.AutoCAD.Windows.OpenFileDialog. _
                                        OpenFileDialogFlags.DoNotTransferRemoteFiles + _
                                    Autodesk.AutoCAD.Windows.OpenFileDialog. _
                                        OpenFileDialogFlags.ForceDefaultFolder + _
                                    Autodesk.AutoCAD.Windows.OpenFileDialog. _
                                        OpenFileDialogFlags.NoUrls)
            If dlog.ShowDialog = DialogResult.OK Then
                filename = dlog.Filename
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Dim szMsg As String
            szMsg = vbCrLf & My.Resources.IDS_ERR_CAPTION_ANALYZE_PARAM & _
                "( SelectFileUsingAcadDialog - " & ex.Message & " )"
            AcadPrompt(szMsg)
        End Try

        Return filename
    End Function


    ''' <summary>
    ''' Erases objId in the working database. Errors, such as the object lying on a locked layer,
    ''' are printed and swallowed, so the caller gets no return value to detect a failure.
    ''' </summary>
    Sub EraseDBObject(ByVal objId As ObjectId)
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim obj As DBObject = acTrans.GetObject(objId, OpenMode.ForWrite)
                obj.Erase()
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_RUNTIME & _
                    "( EraseDBObject - " & ex.Message & " )"
                AcadPrompt(szMsg)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills arResult with nNum block names of the form base_number that are not yet in the block
    ''' table, numbering from 1. The number is zero-padded to one digit more than Int(Log10(nNum)).
    ''' For nNum 12, Log10 is about 1.08, two zeros are added and the format becomes "{0}_{1:00}",
    ''' giving Base_01, Base_02 and so on; for nNum 5 it is "{0}_{1:0}".
    ''' </summary>
    Function GetUniqueBlockName(ByRef arResult As StringCollection, ByVal szBaseName As String, ByVal nNum As Integer) As Boolean
        GetUniqueBlockName = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim nDigit As Integer = Int(Math.Log10(nNum))
                Dim i, j As Integer
                Dim format As String = "{0}_{1:"

                For i = 0 To nDigit
                    format = format & "0"
                Next

                format = format & "}"
                arResult.Clear()
                j = 1
                Dim szName As String
                ' j keeps rising past taken names until nNum free names are collected: if Base_02
                ' exists, a list for nNum 12 starts Base_01, Base_03. The names are only checked,
                ' not reserved in the table.
                While nNum > arResult.Count
                    szName = String.Format(format, szBaseName, j)
                    If Not acBlkTbl.Has(szName) Then
                        arResult.Add(szName)
                    End If
                    j = j + 1
                End While

                acTrans.Commit()
                GetUniqueBlockName = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_CREATE_ENT & _
                    "( GetUniqueBlockName - " & ex.Message & " )"
                AcadPrompt(szMsg)
                GetUniqueBlockName = False
            End Try
        End Using

        Return GetUniqueBlockName
    End Function

    ''' <summary>
    ''' Lists the properties of entity objId on the command line through Entity.List. A non-entity
    ''' object is opened but not listed, and the result is still True; failing to open the object
    ''' gives False.
    ''' </summary>
    Function ReportEntity(ByVal objId As ObjectId) As Boolean
        ReportEntity = False

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim obj As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                If TypeOf obj Is Entity Then
                    Dim ent As Entity = obj
                    ent.List()
                End If

                acTrans.Commit()
                ReportEntity = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim szMsg As String = vbCrLf & My.Resources.IDS_ERR_CAPTION_RUNTIME & _
                    "( ReportEntity - " & ex.Message & " )"
                AcadPrompt(szMsg)
                ReportEntity = False
            End Try
        End Using
    End Function

End Module
End Namespace
