Option Strict On

Imports OSGeo.OGR

' Workers of DuplicateRemovalTool that the entry points of AlneRix/CYVOVOOutRun.7.vb call.

Namespace DataAccess
Partial Module DuplicateRemovalTool

    ''' <summary>
    ''' Intersects polygons without topology, carrying both attribute sets: every piece of each
    ''' intersection is written, also the lines and points where shapes only touch (see
    ''' IntersectLayers).
    ''' </summary>
    Public Function IntersectPolygons(ByVal pInDataset As DatasetHandle, ByVal pIntersectDataset As DatasetHandle,
                                      ByVal sOutFName As String) As DatasetHandle
        Return IntersectLayers(pInDataset, pIntersectDataset, sOutFName, False)
    End Function

    ''' <summary>
    ''' Appends the merge dataset's features after the input's into a new dataset of the input's
    ''' geometry type and spatial reference. Fields: the input's, and with bAllAttributes also the
    ''' merge dataset's fields the input lacks (attributes go by field name). bForceTopology writes
    ''' multi-part geometries. A merge dataset of another kind of geometry writes nothing. The
    ''' number of features written is logged between sSubsysName and sSubsysCode (the entry passes
    ''' "", "" and True).
    ''' </summary>
    Public Function MergeLayers(ByVal pInDataset As DatasetHandle, ByVal pMrgDataset As DatasetHandle,
                                ByVal sOutFName As String, ByVal bAllAttributes As Boolean,
                                ByVal sSubsysName As String, ByVal sSubsysCode As String,
                                ByVal bForceTopology As Boolean) As DatasetHandle
        If DatasetKind.sDatasetType(pMrgDataset) <> DatasetKind.sDatasetType(pInDataset) Then
            GeneralConstants.WriteToLogFile("The merge dataset holds another geometry type than the input dataset.", "MergeLayers", False)
            Return Nothing
        End If
        Dim h As DatasetHandle = CreateOverlayTarget(sOutFName, pInDataset, If(bAllAttributes, pMrgDataset, Nothing), bForceTopology)
        If h Is Nothing Then Return Nothing
        Try
            FormatConverter.AppendFeatures(pInDataset.ActiveLayer, h.ActiveLayer)
            FormatConverter.AppendFeatures(pMrgDataset.ActiveLayer, h.ActiveLayer)
        Catch
            CloseOutput(h)
            Throw
        End Try
        GeneralConstants.WriteToLogFile(sSubsysName & CStr(h.ActiveLayer.GetFeatureCount(1)) & sSubsysCode, "MergeLayers", False)
        Return h
    End Function

    ''' <summary>
    ''' Erases the erase polygons from the input polygons without topology (see OverlayLayer);
    ''' sMessage and the number of features written are logged under sFuncName.
    ''' </summary>
    Public Function ErasePolygons(ByVal pInDataset As DatasetHandle, ByVal pEraseDataset As DatasetHandle,
                                  ByVal sOutFName As String, ByVal sFuncName As String, ByVal sMessage As String,
                                  ByVal bForceTopology As Boolean) As DatasetHandle
        Return LogWritten(OverlayLayer(pInDataset, pEraseDataset, sOutFName, False, bForceTopology), sFuncName, sMessage)
    End Function

    ''' <summary>
    ''' Clips the input polygons to the clip polygons without topology (see OverlayLayer); sMessage
    ''' and the number of features written are logged under sFuncName.
    ''' </summary>
    Public Function ClipPolygons(ByVal pInDataset As DatasetHandle, ByVal pClipDataset As DatasetHandle,
                                 ByVal sOutFName As String, ByVal sFuncName As String, ByVal sMessage As String,
                                 ByVal bForceTopology As Boolean) As DatasetHandle
        Return LogWritten(OverlayLayer(pInDataset, pClipDataset, sOutFName, True, bForceTopology), sFuncName, sMessage)
    End Function

    ''' <summary>
    ''' Clips (bClip True) or erases (False) features of a type other than Polygon/LineString
    ''' (points, multi-part layers) with the overlay polygons (see OverlayLayer); sMessage and the
    ''' number of features written are logged under sFuncName.
    ''' </summary>
    Public Function OverlayLines(ByVal pInDataset As DatasetHandle, ByVal pOverlayDataset As DatasetHandle,
                                 ByVal sOutFName As String, ByVal bClip As Boolean, ByVal sFuncName As String,
                                 ByVal sMessage As String) As DatasetHandle
        Return LogWritten(OverlayLayer(pInDataset, pOverlayDataset, sOutFName, bClip, False), sFuncName, sMessage)
    End Function

    ''' <summary>
    ''' Clips (bClip) or erases the input features with the overlay polygons through OGR's layer
    ''' overlays: one output feature for each input feature that keeps something, with the input's
    ''' fields and kind of geometry (pieces of lower dimension, where shapes only touch, are not
    ''' written). bMulti writes multi-part geometries; points stay points, as OGR's overlays write
    ''' them.
    ''' </summary>
    Friend Function OverlayLayer(ByVal pIn As DatasetHandle, ByVal pOverlay As DatasetHandle, ByVal sOutFName As String,
                                 ByVal bClip As Boolean, ByVal bMulti As Boolean) As DatasetHandle
        Dim h As DatasetHandle = CreateOverlayTarget(sOutFName, pIn, Nothing, bMulti AndAlso Ogr.GT_Flatten(pIn.ActiveLayer.GetGeomType()) <> wkbGeometryType.wkbPoint)
        If h Is Nothing Then Return Nothing
        Try
            If bClip Then
                pIn.ActiveLayer.Clip(pOverlay.ActiveLayer, h.ActiveLayer, OverlayForceOptions(bMulti))
            Else
                pIn.ActiveLayer.Erase(pOverlay.ActiveLayer, h.ActiveLayer, OverlayForceOptions(bMulti))
            End If
        Catch
            CloseOutput(h)
            Throw
        End Try
        Return h
    End Function

    ''' <summary>
    ''' Writes the intersection of every input feature with every intersect feature it meets, with
    ''' the input's fields followed by the intersect dataset's; an intersect field whose name the
    ''' output holds already is added as name_1 (name_2 ...), within the 10 characters a shapefile
    ''' keeps. bSameKindOnly (topology) writes only the pieces of the input's kind, as multi-part
    ''' geometries; otherwise the output's geometry type is left open and each intersection is
    ''' written whole, so where shapes only touch a line or point is written too (a shapefile,
    ''' which holds one kind only, refuses those).
    ''' </summary>
    Friend Function IntersectLayers(ByVal pIn As DatasetHandle, ByVal pIsect As DatasetHandle, ByVal sOutFName As String,
                                    ByVal bSameKindOnly As Boolean) As DatasetHandle
        Dim h As DatasetHandle
        If bSameKindOnly Then
            h = CreateOverlayTarget(sOutFName, pIn, Nothing, True)
        Else
            h = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbUnknown, pIn.ActiveLayer.GetSpatialRef())
            If h IsNot Nothing Then h.CopyFields(pIn)
        End If
        If h Is Nothing Then Return Nothing
        Dim oOut As Layer = h.ActiveLayer
        Dim pIsLayer As Layer = pIsect.ActiveLayer
        Try
            Dim aInMap As Integer() = Enumerable.Range(0, oOut.GetLayerDefn().GetFieldCount()).ToArray()
            Dim aIsMap As Integer() = AddFieldsUnderFreeNames(oOut, pIsLayer.GetLayerDefn())
            Dim eOutType As wkbGeometryType = oOut.GetGeomType()
            pIn.ActiveLayer.ResetReading()
            Dim fIn As Feature = pIn.ActiveLayer.GetNextFeature()
            While fIn IsNot Nothing
                Dim g As Geometry = fIn.GetGeometryRef()
                If g IsNot Nothing Then
                    pIsLayer.SetSpatialFilter(g)
                    pIsLayer.ResetReading()
                    Dim fIs As Feature = pIsLayer.GetNextFeature()
                    While fIs IsNot Nothing
                        Dim gCut As Geometry = g.Intersection(fIs.GetGeometryRef())
                        If bSameKindOnly Then gCut = PartsOfDimension(gCut, g.GetDimension())
                        If gCut IsNot Nothing AndAlso Not gCut.IsEmpty() Then
                            Using fOut As New Feature(oOut.GetLayerDefn())
                                fOut.SetFromWithMap(fIn, 1, aInMap.Length, aInMap)
                                fOut.SetFromWithMap(fIs, 1, aIsMap.Length, aIsMap)
                                fOut.SetGeometry(If(bSameKindOnly, Ogr.ForceTo(gCut, eOutType), gCut))
                                oOut.CreateFeature(fOut)
                            End Using
                        End If
                        fIs.Dispose()
                        fIs = pIsLayer.GetNextFeature()
                    End While
                End If
                fIn.Dispose()
                fIn = pIn.ActiveLayer.GetNextFeature()
            End While
        Catch
            CloseOutput(h)
            Throw
        Finally
            pIsLayer.SetSpatialFilter(Nothing)
        End Try
        Return h
    End Function

    ''' <summary>
    ''' Adds the fields of oDefn to oOut, a name oOut holds already as name_1 (name_2 ...) within 10
    ''' characters. Returns each field's index in oOut.
    ''' </summary>
    Private Function AddFieldsUnderFreeNames(ByVal oOut As Layer, ByVal oDefn As FeatureDefn) As Integer()
        Dim aMap(oDefn.GetFieldCount() - 1) As Integer
        For i As Integer = 0 To oDefn.GetFieldCount() - 1
            Dim oField As FieldDefn = oDefn.GetFieldDefn(i)
            Dim sName As String = oField.GetName()
            Dim k As Integer = 0
            While oOut.GetLayerDefn().GetFieldIndex(sName) >= 0
                k += 1
                Dim sSuffix As String = "_" & CStr(k)
                sName = oField.GetName().Substring(0, Math.Min(oField.GetName().Length, 10 - sSuffix.Length)) & sSuffix
            End While
            Using oNew As New FieldDefn(sName, oField.GetFieldType())
                oNew.SetWidth(oField.GetWidth())
                oNew.SetPrecision(oField.GetPrecision())
                oOut.CreateField(oNew, 1)
            End Using
            aMap(i) = oOut.GetLayerDefn().GetFieldCount() - 1
        Next
        Return aMap
    End Function

    ''' <summary>
    ''' Logs sMessage and the number of features of a written output under sFuncName; passes h on.
    ''' </summary>
    Private Function LogWritten(ByVal h As DatasetHandle, ByVal sFuncName As String, ByVal sMessage As String) As DatasetHandle
        If h IsNot Nothing Then GeneralConstants.WriteToLogFile(sMessage & " " & CStr(h.ActiveLayer.GetFeatureCount(1)), sFuncName, False)
        Return h
    End Function

End Module
End Namespace
