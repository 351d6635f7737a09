Option Strict On

Imports OSGeo.OGR

' Workers of DuplicateRemovalTool that the entry points of AlneRix/CYVOVOOutRun.6.vb call.

Namespace DataAccess
Partial Module DuplicateRemovalTool

    ' Rules of the attribute transfer (the value after a field in the entry's field list): copy the
    ' source value, copy it only when it is not null, or write it only where the output's value is
    ' null. A field listed without a rule copies the value.
    Friend Const TransferRuleValueEqual As String = "ValueEqual"
    Friend Const TransferRuleNullNot As String = "NullNot"
    Friend Const TransferRuleNullEqual As String = "NullEqual"

    ''' <summary>
    ''' Writes every target feature with the source fields of dicTargetFieldMap (field => rule, see
    ''' TransferRule*) taken from the source feature that overlaps it most (for targets other than
    ''' polygons, the first source feature it meets). bKeepTargetFields (the entry passes True) keeps
    ''' the target's own fields in the output; a mapped field the target already has is written into.
    ''' </summary>
    Public Function CTransferAttributes(ByVal pSourceDS As DatasetHandle, ByVal pTargetDS As DatasetHandle,
                                        ByVal sOutFName As String,
                                        ByVal dicTargetFieldMap As Dictionary(Of String, String),
                                        ByVal bKeepTargetFields As Boolean) As DatasetHandle
        Dim pSrcLayer As Layer = pSourceDS.ActiveLayer
        Dim pTgtLayer As Layer = pTargetDS.ActiveLayer
        Dim h As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pTgtLayer.GetGeomType(), pTgtLayer.GetSpatialRef())
        If h Is Nothing Then Return Nothing
        Try
            If bKeepTargetFields Then h.CopyFields(pTargetDS)
            Dim oSrcDefn As FeatureDefn = pSrcLayer.GetLayerDefn()
            For Each sField As String In dicTargetFieldMap.Keys
                If h.ActiveLayer.GetLayerDefn().GetFieldIndex(sField) < 0 Then
                    h.ActiveLayer.CreateField(oSrcDefn.GetFieldDefn(oSrcDefn.GetFieldIndex(sField)), 1)
                End If
            Next
            Dim oOutDefn As FeatureDefn = h.ActiveLayer.GetLayerDefn()
            pTgtLayer.ResetReading()
            Dim fTgt As Feature = pTgtLayer.GetNextFeature()
            While fTgt IsNot Nothing
                Using fOut As New Feature(oOutDefn)
                    Dim gTgt As Geometry = fTgt.GetGeometryRef()
                    fOut.SetGeometry(gTgt)
                    If bKeepTargetFields Then DatasetHandle.CopyAttributes(fTgt, fOut)
                    Dim fSrc As Feature = LargestOverlap(pSrcLayer, gTgt)
                    If fSrc IsNot Nothing Then
                        For Each kv As KeyValuePair(Of String, String) In dicTargetFieldMap
                            TransferValue(fSrc, kv.Key, kv.Value, fOut)
                        Next
                        fSrc.Dispose()
                    End If
                    h.ActiveLayer.CreateFeature(fOut)
                End Using
                fTgt.Dispose()
                fTgt = pTgtLayer.GetNextFeature()
            End While
            pSrcLayer.SetSpatialFilter(Nothing)
            Return h
        Catch
            CloseOutput(h)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Appends the base dataset and then every listed dataset, in list order, into a new dataset of
    ''' the base's geometry type, spatial reference and fields (attributes go by field name). A
    ''' listed dataset that cannot be opened or holds another kind of geometry stops the merge before
    ''' anything is written. The merged names are logged after sOutput, separated by sListFlag.
    ''' </summary>
    Public Function CMergeMulti(ByVal pBaseDS As DatasetHandle, ByVal lstMergeDTName As List(Of String),
                                ByVal sOutFName As String, ByVal sOutput As String, ByVal sListFlag As String) As DatasetHandle
        Dim lstMerge As New List(Of DatasetHandle)
        Try
            For Each sName As String In lstMergeDTName
                Dim p As DatasetHandle = DatasetHandle.OpenDataset(sName, "")
                If p Is Nothing Then
                    GeneralConstants.WriteToLogFile("Cannot open " & sName & ". " & NativeMethods.GetLastErrorMessage(), "CMergeMulti", False)
                    Return Nothing
                End If
                lstMerge.Add(p)
                If DatasetKind.sDatasetType(p) <> DatasetKind.sDatasetType(pBaseDS) Then
                    GeneralConstants.WriteToLogFile(sName & " holds another geometry type than the base dataset.", "CMergeMulti", False)
                    Return Nothing
                End If
            Next
            Dim h As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pBaseDS.ActiveLayer.GetGeomType(), pBaseDS.ActiveLayer.GetSpatialRef())
            If h Is Nothing Then Return Nothing
            Try
                h.CopyFields(pBaseDS)
                AppendLayerFeatures(pBaseDS, h)
                For Each p As DatasetHandle In lstMerge
                    AppendLayerFeatures(p, h)
                Next
            Catch
                CloseOutput(h)
                Throw
            End Try
            GeneralConstants.WriteToLogFile(sOutput & String.Join(sListFlag, lstMergeDTName), "CMergeMulti", False)
            Return h
        Finally
            For Each p As DatasetHandle In lstMerge
                p.Dataset.Dispose()
            Next
        End Try
    End Function

    ''' <summary>
    ''' Writes one dataset into the workspace for each value of sField among the separator
    ''' polygons (each separator feature's FID when sField is empty), named sPrefix plus that value.
    ''' It holds the input features cut to the separator polygons of that value. Nothing is written
    ''' when sField is not a field of the separators or one of the outputs exists already.
    ''' </summary>
    Public Function CSplitByLocation(ByVal pInDS As DatasetHandle, ByVal pSeparatorDS As DatasetHandle,
                                     ByVal sOutWorkspaceName As String, ByVal sField As String,
                                     ByVal sPrefix As String) As Boolean
        Dim pSepLayer As Layer = pSeparatorDS.ActiveLayer
        Dim iField As Integer = -1
        If Not String.IsNullOrEmpty(sField) Then
            iField = pSepLayer.GetLayerDefn().GetFieldIndex(sField)
            If iField < 0 Then
                GeneralConstants.WriteToLogFile(sField & " is not a field of the separator dataset.", "CSplitByLocation", False)
                Return False
            End If
        End If
        ' The separator polygons of each output, joined into one geometry.
        Dim dicZones As New Dictionary(Of String, Geometry)(StringComparer.OrdinalIgnoreCase)
        pSepLayer.ResetReading()
        Dim fSep As Feature = pSepLayer.GetNextFeature()
        While fSep IsNot Nothing
            Dim sValue As String = If(iField < 0, CStr(fSep.GetFID()), fSep.GetFieldAsString(iField))
            Dim sOut As String = WorkspaceLayerName(sOutWorkspaceName, sPrefix & sValue)
            Dim gZone As Geometry = fSep.GetGeometryRef()
            If gZone IsNot Nothing Then
                If dicZones.ContainsKey(sOut) Then
                    dicZones(sOut) = dicZones(sOut).Union(gZone)
                Else
                    dicZones(sOut) = gZone.Clone()
                End If
            End If
            fSep.Dispose()
            fSep = pSepLayer.GetNextFeature()
        End While
        If Not NoOutputExists(dicZones.Keys, "CSplitByLocation") Then Return False

        Dim pInLayer As Layer = pInDS.ActiveLayer
        For Each kv As KeyValuePair(Of String, Geometry) In dicZones
            Dim h As DatasetHandle = DatasetHandle.CreateOutput(kv.Key, pInLayer.GetGeomType(), pInLayer.GetSpatialRef())
            If h Is Nothing Then Return False
            Try
                h.CopyFields(pInDS)
                pInLayer.SetSpatialFilter(kv.Value)
                pInLayer.ResetReading()
                Dim f As Feature = pInLayer.GetNextFeature()
                While f IsNot Nothing
                    Dim g As Geometry = f.GetGeometryRef()
                    Dim gCut As Geometry = PartsOfDimension(g.Intersection(kv.Value), g.GetDimension())
                    If gCut IsNot Nothing Then
                        FeatureGenerator.WriteGeneratedFeature(h, gCut, f)
                    End If
                    f.Dispose()
                    f = pInLayer.GetNextFeature()
                End While
            Finally
                pInLayer.SetSpatialFilter(Nothing)
                CloseOutput(h)
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes one dataset into the workspace per distinct value of sField, named sPrefix plus the
    ''' value, holding the input features with that value. Nothing is written when sField is not a
    ''' field of the input or one of the outputs exists already.
    ''' </summary>
    Public Function CSplitByAttributes(ByVal pInDS As DatasetHandle, ByVal sOutWorkspaceName As String,
                                       ByVal sField As String, ByVal sPrefix As String) As Boolean
        Dim pInLayer As Layer = pInDS.ActiveLayer
        Dim iField As Integer = pInLayer.GetLayerDefn().GetFieldIndex(If(sField, ""))
        If iField < 0 Then
            GeneralConstants.WriteToLogFile(sField & " is not a field of the input dataset.", "CSplitByAttributes", False)
            Return False
        End If
        Dim dicGroups As New Dictionary(Of String, List(Of Feature))(StringComparer.OrdinalIgnoreCase)
        Try
            pInLayer.ResetReading()
            Dim f As Feature = pInLayer.GetNextFeature()
            While f IsNot Nothing
                Dim sOut As String = WorkspaceLayerName(sOutWorkspaceName, sPrefix & f.GetFieldAsString(iField))
                If Not dicGroups.ContainsKey(sOut) Then dicGroups(sOut) = New List(Of Feature)
                dicGroups(sOut).Add(f)
                f = pInLayer.GetNextFeature()
            End While
            If Not NoOutputExists(dicGroups.Keys, "CSplitByAttributes") Then Return False

            For Each kv As KeyValuePair(Of String, List(Of Feature)) In dicGroups
                Dim h As DatasetHandle = DatasetHandle.CreateOutput(kv.Key, pInLayer.GetGeomType(), pInLayer.GetSpatialRef())
                If h Is Nothing Then Return False
                Try
                    h.CopyFields(pInDS)
                    For Each fIn As Feature In kv.Value
                        Using fOut As New Feature(h.ActiveLayer.GetLayerDefn())
                            If fIn.GetGeometryRef() IsNot Nothing Then fOut.SetGeometry(fIn.GetGeometryRef())
                            DatasetHandle.CopyAttributes(fIn, fOut)
                            h.ActiveLayer.CreateFeature(fOut)
                        End Using
                    Next
                Finally
                    CloseOutput(h)
                End Try
            Next
            Return True
        Finally
            For Each lst As List(Of Feature) In dicGroups.Values
                For Each fIn As Feature In lst
                    fIn.Dispose()
                Next
            Next
        End Try
    End Function

    ''' <summary>
    ''' Clips ("CLIP_") or erases ("ERASE_") each listed dataset with the clip polygons. Each result
    ''' goes into the workspace as sOperationPrefix, sSuffix (the wizard's prefix) and the input's
    ''' layer name, with the input's fields. bForceTopology writes the pieces as multi-part
    ''' geometries of the input's kind (points stay points). An input that cannot be opened or
    ''' whose output exists is skipped and makes the result False; the others are still written.
    ''' </summary>
    Public Function CBatchClip(ByVal pClipDS As DatasetHandle, ByVal lstInDTName As List(Of String),
                               ByVal sOutWorkspaceName As String, ByVal sSuffix As String,
                               ByVal sOperationPrefix As String, ByVal bForceTopology As Boolean) As Boolean
        Dim bErase As Boolean = sOperationPrefix.StartsWith("ERASE", StringComparison.OrdinalIgnoreCase)
        Dim bAllDone As Boolean = True
        For Each sName As String In lstInDTName
            Dim pIn As DatasetHandle = DatasetHandle.OpenDataset(sName, "")
            If pIn Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot open " & sName & ". " & NativeMethods.GetLastErrorMessage(), "CBatchClip", False)
                bAllDone = False
                Continue For
            End If
            Try
                Dim sOut As String = WorkspaceLayerName(sOutWorkspaceName, sOperationPrefix & sSuffix & pIn.ActiveLayer.GetName())
                If Not NoOutputExists({sOut}, "CBatchClip") Then
                    bAllDone = False
                    Continue For
                End If
                Dim h As DatasetHandle = OverlayLayer(pIn, pClipDS, sOut, Not bErase, bForceTopology)
                If h Is Nothing Then
                    bAllDone = False
                    Continue For
                End If
                CloseOutput(h)
            Finally
                pIn.Dataset.Dispose()
            End Try
        Next
        Return bAllDone
    End Function

    ''' <summary>
    ''' Writes the parts of each input's features that the other input does not cover, each with
    ''' its own feature's attributes: the input's fields, and with bAllAttributes also the merge
    ''' dataset's fields the input lacks. bForceTopology writes multi-part geometries. The number
    ''' of features written is logged between sSubsysName and sSubsysCode.
    ''' </summary>
    Public Function CSymmetricalDifference(ByVal pInDS As DatasetHandle, ByVal pMergeDS As DatasetHandle,
                                           ByVal sOutFName As String, ByVal bAllAttributes As Boolean,
                                           ByVal sSubsysName As String, ByVal sSubsysCode As String,
                                           ByVal bForceTopology As Boolean) As DatasetHandle
        Dim h As DatasetHandle = CreateOverlayTarget(sOutFName, pInDS, If(bAllAttributes, pMergeDS, Nothing), bForceTopology)
        If h Is Nothing Then Return Nothing
        Try
            pInDS.ActiveLayer.SymDifference(pMergeDS.ActiveLayer, h.ActiveLayer, OverlayForceOptions(bForceTopology))
        Catch
            CloseOutput(h)
            Throw
        End Try
        GeneralConstants.WriteToLogFile(sSubsysName & CStr(h.ActiveLayer.GetFeatureCount(1)) & sSubsysCode, "CSymmetricalDifference", False)
        Return h
    End Function

    ''' <summary>
    ''' Merges the two datasets; iMergeOption settles the areas they share (the wizard's priority of
    ''' the reference): -1 neither keeps it (Erase), 0 the first (input) dataset's feature keeps it
    ''' (Low), 1 the last (merge) dataset's (High), and 2 writes it as a new feature of its own with
    ''' both features' attributes (Same).
    ''' Fields: the input's, and with bAllAttributes also the merge dataset's fields the input
    ''' lacks. bForceTopology writes multi-part geometries. Another option writes nothing.
    ''' </summary>
    Public Function CAdvancedMerge(ByVal pInDS As DatasetHandle, ByVal pMergeDS As DatasetHandle,
                                   ByVal sOutFName As String, ByVal iMergeOption As Short,
                                   ByVal bAllAttributes As Boolean, ByVal bForceTopology As Boolean) As DatasetHandle
        If iMergeOption < -1 OrElse iMergeOption > 2 Then Return Nothing
        Dim h As DatasetHandle = CreateOverlayTarget(sOutFName, pInDS, If(bAllAttributes, pMergeDS, Nothing), bForceTopology)
        If h Is Nothing Then Return Nothing
        Dim sOptions As String() = OverlayForceOptions(bForceTopology)
        Try
            Select Case iMergeOption
                Case -1
                    pInDS.ActiveLayer.SymDifference(pMergeDS.ActiveLayer, h.ActiveLayer, sOptions)
                Case 0
                    pMergeDS.ActiveLayer.Update(pInDS.ActiveLayer, h.ActiveLayer, sOptions)
                Case 1
                    pInDS.ActiveLayer.Update(pMergeDS.ActiveLayer, h.ActiveLayer, sOptions)
                Case 2
                    pInDS.ActiveLayer.Union(pMergeDS.ActiveLayer, h.ActiveLayer, sOptions)
            End Select
        Catch
            CloseOutput(h)
            Throw
        End Try
        Return h
    End Function

    ''' <summary>
    ''' The source feature (owned by the caller) that shares the largest area with gTarget; for a
    ''' target that is no polygon, the first one it meets. Nothing when none does.
    ''' </summary>
    Private Function LargestOverlap(ByVal pSrcLayer As Layer, ByVal gTarget As Geometry) As Feature
        If gTarget Is Nothing Then Return Nothing
        Dim fBest As Feature = Nothing
        Dim dBest As Double = 0
        pSrcLayer.SetSpatialFilter(gTarget)
        pSrcLayer.ResetReading()
        Dim f As Feature = pSrcLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            Dim dArea As Double = -1
            If g IsNot Nothing AndAlso g.Intersects(gTarget) Then dArea = g.Intersection(gTarget).Area()
            If dArea > dBest OrElse (fBest Is Nothing AndAlso dArea = 0 AndAlso gTarget.GetDimension() < 2) Then
                If fBest IsNot Nothing Then fBest.Dispose()
                fBest = f
                dBest = dArea
            Else
                f.Dispose()
            End If
            f = pSrcLayer.GetNextFeature()
        End While
        Return fBest
    End Function

    ''' <summary>
    ''' Writes the source field sField into fOut by its rule (TransferRule*).
    ''' </summary>
    Private Sub TransferValue(ByVal fSrc As Feature, ByVal sField As String, ByVal sRule As String, ByVal fOut As Feature)
        Dim iSrc As Integer = fSrc.GetFieldIndex(sField)
        Dim iOut As Integer = AttributeTransferTool.OutputFieldIndex(fOut.GetDefnRef(), sField)
        If iSrc < 0 OrElse iOut < 0 Then Return
        Dim bSrcNull As Boolean = Not fSrc.IsFieldSetAndNotNull(iSrc) OrElse fSrc.GetFieldAsString(iSrc).Length = 0
        If String.Equals(sRule, TransferRuleNullNot, StringComparison.OrdinalIgnoreCase) AndAlso bSrcNull Then Return
        If String.Equals(sRule, TransferRuleNullEqual, StringComparison.OrdinalIgnoreCase) AndAlso
            fOut.IsFieldSetAndNotNull(iOut) AndAlso fOut.GetFieldAsString(iOut).Length > 0 Then Return
        If fSrc.IsFieldSetAndNotNull(iSrc) Then
            fOut.SetField(iOut, fSrc.GetFieldAsString(iSrc))
        Else
            fOut.SetFieldNull(iOut)
        End If
    End Sub

    ''' <summary>
    ''' Copies every feature of pSrc into hOut (attributes by field name).
    ''' </summary>
    Private Sub AppendLayerFeatures(ByVal pSrc As DatasetHandle, ByVal hOut As DatasetHandle)
        Dim oDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        pSrc.ActiveLayer.ResetReading()
        Dim f As Feature = pSrc.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Using fOut As New Feature(oDefn)
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing Then fOut.SetGeometry(g)
                DatasetHandle.CopyAttributes(f, fOut)
                hOut.ActiveLayer.CreateFeature(fOut)
            End Using
            f.Dispose()
            f = pSrc.ActiveLayer.GetNextFeature()
        End While
    End Sub

    ''' <summary>
    ''' Output of an overlay: pIn's spatial reference and geometry type (its multi-part type when
    ''' bMulti) and fields, then the fields of pOther (may be Nothing) that pIn lacks. OGR's layer
    ''' overlays fill such a prepared layer by field name.
    ''' </summary>
    Private Function CreateOverlayTarget(ByVal sOutFName As String, ByVal pIn As DatasetHandle, ByVal pOther As DatasetHandle, ByVal bMulti As Boolean) As DatasetHandle
        Dim eType As wkbGeometryType = pIn.ActiveLayer.GetGeomType()
        Dim eFlat As wkbGeometryType = Ogr.GT_Flatten(eType)
        If bMulti AndAlso Ogr.GT_IsSubClassOf(eFlat, wkbGeometryType.wkbGeometryCollection) = 0 AndAlso
            Ogr.GT_GetCollection(eFlat) <> wkbGeometryType.wkbUnknown Then
            eType = Ogr.GT_SetModifier(Ogr.GT_GetCollection(eFlat), Ogr.GT_HasZ(eType), Ogr.GT_HasM(eType))
        End If
        Dim h As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eType, pIn.ActiveLayer.GetSpatialRef())
        If h Is Nothing Then Return Nothing
        h.CopyFields(pIn)
        If pOther IsNot Nothing Then
            Dim oDefn As FeatureDefn = pOther.ActiveLayer.GetLayerDefn()
            For i As Integer = 0 To oDefn.GetFieldCount() - 1
                If h.ActiveLayer.GetLayerDefn().GetFieldIndex(oDefn.GetFieldDefn(i).GetName()) < 0 Then
                    h.ActiveLayer.CreateField(oDefn.GetFieldDefn(i), 1)
                End If
            Next
        End If
        Return h
    End Function

    Private Function OverlayForceOptions(ByVal bMulti As Boolean) As String()
        Return If(bMulti, New String() {"PROMOTE_TO_MULTI=YES"}, New String() {})
    End Function

    ''' <summary>
    ''' The parts of g of dimension iDim (an overlay may give a collection that mixes polygons with
    ''' the lines or points where shapes touch); Nothing when there are none.
    ''' </summary>
    Private Function PartsOfDimension(ByVal g As Geometry, ByVal iDim As Integer) As Geometry
        If g Is Nothing OrElse g.IsEmpty() Then Return Nothing
        If Ogr.GT_Flatten(g.GetGeometryType()) <> wkbGeometryType.wkbGeometryCollection Then
            Return If(g.GetDimension() = iDim, g, Nothing)
        End If
        Dim gParts As New Geometry(If(iDim = 0, wkbGeometryType.wkbMultiPoint, If(iDim = 1, wkbGeometryType.wkbMultiLineString, wkbGeometryType.wkbMultiPolygon)))
        For i As Integer = 0 To g.GetGeometryCount() - 1
            If g.GetGeometryRef(i).GetDimension() = iDim Then gParts.AddGeometry(g.GetGeometryRef(i))
        Next
        Return If(gParts.IsEmpty(), Nothing, gParts)
    End Function

    ''' <summary>
    ''' Name of the output sName in a workspace: a layer of a .gdb/.gpkg/.sqlite container, else a
    ''' shapefile in the folder. Characters a file name cannot hold become "_".
    ''' </summary>
    Friend Function WorkspaceLayerName(ByVal sWorkspace As String, ByVal sName As String) As String
        Dim sWs As String = sWorkspace.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar).TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim sSafe As String = sName.Trim()
        For Each c As Char In "\/:*?""<>|"
            sSafe = sSafe.Replace(c, "_"c)
        Next
        If sSafe.Length = 0 Then sSafe = "_"
        Select Case IO.Path.GetExtension(sWs).ToLowerInvariant()
            Case ".gdb", ".gpkg", ".sqlite"
                Return IO.Path.Combine(sWs, sSafe)
        End Select
        Return IO.Path.Combine(sWs, sSafe & ".shp")
    End Function

    ''' <summary>
    ''' True when none of the outputs exists; else logs the first that does.
    ''' </summary>
    Private Function NoOutputExists(ByVal lstOut As IEnumerable(Of String), ByVal sSource As String) As Boolean
        For Each sOut As String In lstOut
            If DatasetHandle.OutputExists(sOut) Then
                GeneralConstants.WriteToLogFile("The output " & sOut & " exists already.", sSource, False)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Closes an output handle (layer, then dataset).
    ''' </summary>
    Private Sub CloseOutput(ByVal h As DatasetHandle)
        h.ActiveLayer.Dispose()
        h.Dataset.Dispose()
    End Sub

End Module
End Namespace
