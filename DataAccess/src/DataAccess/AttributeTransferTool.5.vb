Option Strict On

Imports OSGeo.OGR
Imports OSGeo.OSR

' Workers of AttributeTransferTool that the entry points of AlneRix/CYVOVOOutRun.5.vb call.

Namespace DataAccess
Partial Module AttributeTransferTool

    ''' <summary>
    ''' Joins the attributes of join features within dCutOff to each target; bKeepAll keeps unmatched targets. The entry passes "" as sOption.
    ''' One to one: each target takes the listed fields of its nearest join feature (distance 0 =
    ''' touching or overlapping); the rule after each field is not used here.
    ''' </summary>
    Public Function ABSpatialJoin(ByVal pTargetDS As DatasetHandle, ByVal pJoinDS As DatasetHandle,
                                  ByVal sOutFName As String, ByVal dCutOff As Single, ByVal sJoinFields As String,
                                  ByVal bKeepAll As Boolean, ByVal sAlgOption As String, ByVal sAlgEngine As String,
                                  ByVal sOption As String) As DatasetHandle
        Dim oSrs As SpatialReference = pTargetDS.ActiveLayer.GetSpatialRef()
        Dim rules As List(Of NearTools.JoinRule) = Nothing
        Dim hOut As DatasetHandle = NearTools.NewJoinOutput(pTargetDS, pJoinDS, sOutFName, sJoinFields, False, rules)
        If hOut Is Nothing Then Return Nothing
        Dim oIndex As New NearTools.Index(NearTools.LoadItems(pJoinDS, oSrs, False))
        For Each oTarget As NearTools.Item In NearTools.LoadItems(pTargetDS, oSrs, False)
            Dim found As List(Of NearTools.Match) = oIndex.Search(oTarget, dCutOff, False)
            If found.Count = 0 AndAlso Not bKeepAll Then Continue For
            Using f As Feature = NearTools.NewFeature(hOut, oTarget)
                For Each r As NearTools.JoinRule In rules
                    If found.Count > 0 Then NearTools.CopyValue(found(0).Item.Feature, r.Index, f, r.OutIndex)
                Next
                hOut.ActiveLayer.CreateFeature(f)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Joins statistics of the join features within dCutOff to each target, optionally with in-area/length statistics.
    ''' Every target is written; each listed field takes its rule over the join features in reach
    ''' (see NearTools.JoinRule). bCalcInAreaLengthStats adds JOIN_COUNT and, for line or polygon join
    ''' layers, IN_LENGTH or IN_AREA: the summed length or area of their parts inside the target.
    ''' </summary>
    Public Function ABSpatialJoinDataStatistics(ByVal pTargetDS As DatasetHandle, ByVal pJoinDS As DatasetHandle,
                                                ByVal sOutFName As String, ByVal dCutOff As Single,
                                                ByVal sJoinFields As String, ByVal bCalcInAreaLengthStats As Boolean,
                                                ByVal sAlgOption As String, ByVal sAlgEngine As String) As DatasetHandle
        Dim oSrs As SpatialReference = pTargetDS.ActiveLayer.GetSpatialRef()
        Dim rules As List(Of NearTools.JoinRule) = Nothing
        Dim hOut As DatasetHandle = NearTools.NewJoinOutput(pTargetDS, pJoinDS, sOutFName, sJoinFields, True, rules)
        If hOut Is Nothing Then Return Nothing
        Dim iCount As Integer = -1, iInside As Integer = -1
        Dim sJoinType As String = DatasetKind.GetDatasetType(pJoinDS)
        If bCalcInAreaLengthStats Then
            iCount = NearTools.AddField(hOut, "JOIN_COUNT", FieldType.OFTInteger)
            If sJoinType = StringDecoder.Decode(773) Then iInside = NearTools.AddField(hOut, "IN_LENGTH", FieldType.OFTReal)
            If sJoinType = StringDecoder.Decode(790) Then iInside = NearTools.AddField(hOut, "IN_AREA", FieldType.OFTReal)
        End If
        Dim oIndex As New NearTools.Index(NearTools.LoadItems(pJoinDS, oSrs, False))
        For Each oTarget As NearTools.Item In NearTools.LoadItems(pTargetDS, oSrs, False)
            Dim found As List(Of NearTools.Match) = oIndex.Search(oTarget, dCutOff, True)
            Using f As Feature = NearTools.NewFeature(hOut, oTarget)
                For Each r As NearTools.JoinRule In rules
                    NearTools.SetStatistic(r, found, f)
                Next
                If iCount >= 0 Then f.SetField(iCount, found.Count)
                If iInside >= 0 Then
                    Dim dInside As Double = 0
                    For Each m As NearTools.Match In found
                        Using g As Geometry = oTarget.Geom.Intersection(m.Item.Geom)
                            If g IsNot Nothing Then dInside += If(sJoinType = StringDecoder.Decode(773), g.Length(), g.Area())
                        End Using
                    Next
                    f.SetField(iInside, dInside)
                End If
                hOut.ActiveLayer.CreateFeature(f)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Finds for each feature the closest other feature of the layer within dCutOff, with its distance.
    ''' Writes one point per feature (its centroid) with its fields, NEAR_FID and NEAR_DIST (-1 for
    ''' none in reach), in the layer's spatial reference.
    ''' </summary>
    Public Function ABClosestFeatureDistance(ByVal pInDS As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dCutOff As Single, ByVal sAlgOption As String,
                                             ByVal sAlgEngine As String) As DatasetHandle
        Dim oSrs As SpatialReference = pInDS.ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, oSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pInDS)
        Dim iFid As Integer = NearTools.AddField(hOut, "NEAR_FID", FieldType.OFTInteger)
        Dim iDist As Integer = NearTools.AddField(hOut, "NEAR_DIST", FieldType.OFTReal)
        Dim items As List(Of NearTools.Item) = NearTools.LoadItems(pInDS, oSrs, False)
        Dim oIndex As New NearTools.Index(items)
        For Each oItem As NearTools.Item In items
            Dim found As List(Of NearTools.Match) = oIndex.Search(oItem, dCutOff, False, oItem)
            Using f As New Feature(hOut.ActiveLayer.GetLayerDefn()), pt As Geometry = oItem.Geom.Centroid()
                f.SetGeometry(pt)
                DatasetHandle.CopyAttributes(oItem.Feature, f)
                NearTools.SetNear(f, iFid, iDist, found)
                hOut.ActiveLayer.CreateFeature(f)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Finds for each input feature the nearest feature of pNearDS within dCutOff.
    ''' Writes the input features with NEAR_FID and NEAR_DIST (-1 for none in reach), in the input's
    ''' spatial reference when bKeepSourceSref, else in the near layer's.
    ''' </summary>
    Public Function ABNear(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle, ByVal sOutFName As String,
                           ByVal dCutOff As Double, ByVal sAlgOption As String, ByVal sAlgEngine As String,
                           ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim oSrs As SpatialReference = If(bKeepSourceSref, pInDS, pNearDS).ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pInDS.ActiveLayer.GetGeomType(), oSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pInDS)
        Dim iFid As Integer = NearTools.AddField(hOut, "NEAR_FID", FieldType.OFTInteger)
        Dim iDist As Integer = NearTools.AddField(hOut, "NEAR_DIST", FieldType.OFTReal)
        Dim oIndex As New NearTools.Index(NearTools.LoadItems(pNearDS, oSrs, False))
        For Each oItem As NearTools.Item In NearTools.LoadItems(pInDS, oSrs, False)
            Using f As Feature = NearTools.NewFeature(hOut, oItem)
                NearTools.SetNear(f, iFid, iDist, oIndex.Search(oItem, dCutOff, False))
                hOut.ActiveLayer.CreateFeature(f)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Chooses iNumFacilities facilities (pInDS) and links each customer (pNearDS) to its nearest one; returns the links.
    ''' Euclidean p-median between centroids: facilities are added one by one, each time the one that
    ''' serves the most customers within dCutOff at the least total distance, then swapped with unchosen
    ''' ones while that lowers the cost. sOutFacilitiesFN gets the chosen facilities with CUSTOMERS and
    ''' TOTAL_DIST; the links (lines facility to customer) carry FAC_FID, CUST_FID, DISTANCE and, when
    ''' their fields are named, FAC_NAME, FAC_TYPE and CUST_NAME. Coordinates are the customers'
    ''' spatial reference when bKeepCustomersLayerSref, else the facilities'.
    ''' </summary>
    Public Function ABAllocate(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle,
                               ByVal sOutLinkFN As String, ByVal sOutFacilitiesFN As String,
                               ByVal iNumFacilities As Integer, ByVal sFacNameField As String,
                               ByVal sFacTypeField As String, ByVal sCustNameField As String, ByVal dCutOff As Double,
                               ByVal bKeepCustomersLayerSref As Boolean) As DatasetHandle
        Dim oSrs As SpatialReference = If(bKeepCustomersLayerSref, pNearDS, pInDS).ActiveLayer.GetSpatialRef()
        Dim facilities As List(Of NearTools.Item) = NearTools.LoadItems(pInDS, oSrs, True)
        Dim customers As List(Of NearTools.Item) = NearTools.LoadItems(pNearDS, oSrs, True)
        Dim position As New Dictionary(Of NearTools.Item, Integer)
        For i As Integer = 0 To facilities.Count - 1
            position(facilities(i)) = i
        Next
        Dim oIndex As New NearTools.Index(facilities)
        ' For each customer, the facilities in reach as (facility number, distance).
        Dim reach As New List(Of List(Of KeyValuePair(Of Integer, Double)))
        Dim dPenalty As Double = 1
        For Each oCustomer As NearTools.Item In customers
            Dim pairs As New List(Of KeyValuePair(Of Integer, Double))
            For Each m As NearTools.Match In oIndex.Search(oCustomer, dCutOff, True)
                pairs.Add(New KeyValuePair(Of Integer, Double)(position(m.Item), m.Distance))
                dPenalty += m.Distance
            Next
            reach.Add(pairs)
        Next
        ' A customer left unserved costs more than any sum of distances, so coverage comes first.
        Dim cost As Func(Of Boolean(), Double) =
            Function(chosen)
                Dim dTotal As Double = 0
                For Each pairs As List(Of KeyValuePair(Of Integer, Double)) In reach
                    Dim dBest As Double = dPenalty
                    For Each p As KeyValuePair(Of Integer, Double) In pairs
                        If chosen(p.Key) AndAlso p.Value < dBest Then dBest = p.Value
                    Next
                    dTotal += dBest
                Next
                Return dTotal
            End Function
        Dim bChosen(facilities.Count - 1) As Boolean
        Dim dCost As Double = cost(bChosen)
        For k As Integer = 1 To Math.Min(iNumFacilities, facilities.Count)
            Dim iBest As Integer = -1
            For i As Integer = 0 To facilities.Count - 1
                If bChosen(i) Then Continue For
                bChosen(i) = True
                Dim d As Double = cost(bChosen)
                bChosen(i) = False
                If d < dCost Then dCost = d : iBest = i
            Next
            If iBest < 0 Then Exit For
            bChosen(iBest) = True
        Next
        Dim bImproved As Boolean = True
        While bImproved
            bImproved = False
            For i As Integer = 0 To facilities.Count - 1
                For j As Integer = 0 To facilities.Count - 1
                    If Not bChosen(i) OrElse bChosen(j) Then Continue For
                    bChosen(i) = False : bChosen(j) = True
                    Dim d As Double = cost(bChosen)
                    If d < dCost Then
                        dCost = d : bImproved = True
                        Exit For
                    End If
                    bChosen(i) = True : bChosen(j) = False
                Next
            Next
        End While

        Dim hLinks As DatasetHandle = DatasetHandle.CreateOutput(sOutLinkFN, wkbGeometryType.wkbLineString, oSrs)
        If hLinks Is Nothing Then Return Nothing
        Dim hFac As DatasetHandle = DatasetHandle.CreateOutput(sOutFacilitiesFN, pInDS.ActiveLayer.GetGeomType(), oSrs)
        If hFac Is Nothing Then
            hLinks.ActiveLayer.Dispose()
            hLinks.Dataset.Dispose()
            Return Nothing
        End If
        Dim iFacFid As Integer = NearTools.AddField(hLinks, "FAC_FID", FieldType.OFTInteger)
        Dim iCustFid As Integer = NearTools.AddField(hLinks, "CUST_FID", FieldType.OFTInteger)
        Dim iDist As Integer = NearTools.AddField(hLinks, "DISTANCE", FieldType.OFTReal)
        Dim iFacName As Integer = pInDS.ActiveLayer.FindFieldIndex(If(sFacNameField, ""), 0)
        Dim iFacType As Integer = pInDS.ActiveLayer.FindFieldIndex(If(sFacTypeField, ""), 0)
        Dim iCustName As Integer = pNearDS.ActiveLayer.FindFieldIndex(If(sCustNameField, ""), 0)
        Dim iOutFacName As Integer = If(iFacName >= 0, NearTools.AddField(hLinks, "FAC_NAME", FieldType.OFTString), -1)
        Dim iOutFacType As Integer = If(iFacType >= 0, NearTools.AddField(hLinks, "FAC_TYPE", FieldType.OFTString), -1)
        Dim iOutCustName As Integer = If(iCustName >= 0, NearTools.AddField(hLinks, "CUST_NAME", FieldType.OFTString), -1)
        Dim served(facilities.Count - 1) As Integer
        Dim dServed(facilities.Count - 1) As Double
        For c As Integer = 0 To customers.Count - 1
            Dim iFac As Integer = -1
            Dim dBest As Double = Double.MaxValue
            For Each p As KeyValuePair(Of Integer, Double) In reach(c)
                If bChosen(p.Key) AndAlso p.Value < dBest Then iFac = p.Key : dBest = p.Value
            Next
            If iFac < 0 Then Continue For
            served(iFac) += 1
            dServed(iFac) += dBest
            Using f As New Feature(hLinks.ActiveLayer.GetLayerDefn()), oLine As New Geometry(wkbGeometryType.wkbLineString)
                oLine.AddPoint_2D(facilities(iFac).Centre(0), facilities(iFac).Centre(1))
                oLine.AddPoint_2D(customers(c).Centre(0), customers(c).Centre(1))
                f.SetGeometry(oLine)
                f.SetField(iFacFid, CInt(facilities(iFac).Feature.GetFID()))
                f.SetField(iCustFid, CInt(customers(c).Feature.GetFID()))
                f.SetField(iDist, dBest)
                If iFacName >= 0 Then NearTools.CopyValue(facilities(iFac).Feature, iFacName, f, iOutFacName)
                If iFacType >= 0 Then NearTools.CopyValue(facilities(iFac).Feature, iFacType, f, iOutFacType)
                If iCustName >= 0 Then NearTools.CopyValue(customers(c).Feature, iCustName, f, iOutCustName)
                hLinks.ActiveLayer.CreateFeature(f)
            End Using
        Next

        hFac.CopyFields(pInDS)
        Dim iServed As Integer = NearTools.AddField(hFac, "CUSTOMERS", FieldType.OFTInteger)
        Dim iTotal As Integer = NearTools.AddField(hFac, "TOTAL_DIST", FieldType.OFTReal)
        For i As Integer = 0 To facilities.Count - 1
            If Not bChosen(i) Then Continue For
            Using f As New Feature(hFac.ActiveLayer.GetLayerDefn())
                f.SetGeometry(facilities(i).Feature.GetGeometryRef())
                DatasetHandle.CopyAttributes(facilities(i).Feature, f)
                f.SetField(iServed, served(i))
                f.SetField(iTotal, dServed(i))
                hFac.ActiveLayer.CreateFeature(f)
            End Using
        Next
        hFac.ActiveLayer.Dispose()
        hFac.Dataset.Dispose()
        Return hLinks
    End Function

    ''' <summary>
    ''' Draws lines from each centre to the destinations whose link value equals its own, within dCutOff.
    ''' Lines join centroids; each carries the destination's fields, CENTER_FID and DISTANCE. A link
    ''' field that either layer lacks writes nothing (Nothing).
    ''' </summary>
    Public Function ABSpiderDiagramAttributeLink(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle,
                                                 ByVal sOutFName As String, ByVal sCentersLink As String,
                                                 ByVal sDestLink As String, ByVal dCutOff As Double,
                                                 ByVal sAlgOption As String, ByVal sAlgEngine As String,
                                                 ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim iCenterLink As Integer = pInDS.ActiveLayer.FindFieldIndex(If(sCentersLink, ""), 0)
        Dim iDestLink As Integer = pNearDS.ActiveLayer.FindFieldIndex(If(sDestLink, ""), 0)
        If iCenterLink < 0 OrElse iDestLink < 0 Then Return Nothing
        Dim oSrs As SpatialReference = If(bKeepSourceSref, pInDS, pNearDS).ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = NearTools.NewSpiderOutput(pNearDS, sOutFName, oSrs)
        If hOut Is Nothing Then Return Nothing
        Dim destinations As New Dictionary(Of String, List(Of NearTools.Item))
        For Each oDest As NearTools.Item In NearTools.LoadItems(pNearDS, oSrs, True)
            Dim sKey As String = oDest.Feature.GetFieldAsString(iDestLink)
            If Not destinations.ContainsKey(sKey) Then destinations(sKey) = New List(Of NearTools.Item)
            destinations(sKey).Add(oDest)
        Next
        For Each oCenter As NearTools.Item In NearTools.LoadItems(pInDS, oSrs, True)
            Dim linked As List(Of NearTools.Item) = Nothing
            If Not destinations.TryGetValue(oCenter.Feature.GetFieldAsString(iCenterLink), linked) Then Continue For
            For Each oDest As NearTools.Item In linked
                Dim d As Double = oCenter.Geom.Distance(oDest.Geom)
                If d <= dCutOff Then NearTools.WriteSpoke(hOut, oCenter, oDest, d)
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Draws a line from each destination to its nearest centre within dCutOff.
    ''' Lines run from the centre's centroid to the destination's; each carries the destination's
    ''' fields, CENTER_FID and DISTANCE. Destinations with no centre in reach get no line.
    ''' </summary>
    Public Function ABSpiderDiagram(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle,
                                    ByVal sOutFName As String, ByVal dCutOff As Single, ByVal sAlgOption As String,
                                    ByVal sAlgEngine As String, ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim oSrs As SpatialReference = If(bKeepSourceSref, pInDS, pNearDS).ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = NearTools.NewSpiderOutput(pNearDS, sOutFName, oSrs)
        If hOut Is Nothing Then Return Nothing
        Dim oIndex As New NearTools.Index(NearTools.LoadItems(pInDS, oSrs, True))
        For Each oDest As NearTools.Item In NearTools.LoadItems(pNearDS, oSrs, True)
            Dim found As List(Of NearTools.Match) = oIndex.Search(oDest, dCutOff, False)
            If found.Count > 0 Then NearTools.WriteSpoke(hOut, found(0).Item, oDest, found(0).Distance)
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' What the proximity workers above share, kept in one class so the other parts of this
    ''' partial module can name their own helpers freely.
    ''' </summary>
    Private NotInheritable Class NearTools

        ''' <summary>
        ''' A feature read into memory for the proximity workers: its geometry in the working spatial
        ''' reference (or its centroid), and the centre and half-diagonal of that geometry's envelope.
        ''' </summary>
        Friend NotInheritable Class Item
            Friend Feature As Feature
            Friend Geom As Geometry
            Friend Centre As Double()
            Friend Radius As Double
        End Class

        Friend NotInheritable Class Match
            Friend Item As Item
            Friend Distance As Double
        End Class

        ''' <summary>
        ''' A KdTree over the envelope centres of the items. No part of an item lies nearer to another
        ''' geometry than their centre distance less both half-diagonals, so the search can stop there.
        ''' </summary>
        Friend NotInheritable Class Index
            Private ReadOnly _tree As New KdTree(Of Item)(2)
            Private _maxRadius As Double

            Friend Sub New(ByVal items As List(Of Item))
                For Each o As Item In items
                    _tree.Insert(o.Centre, o)
                    _maxRadius = Math.Max(_maxRadius, o.Radius)
                Next
            End Sub

            ''' <summary>
            ''' The items within dCutOff of oItem (oSkip left out), nearest first: all of them when bAll,
            ''' else only the nearest (the one with the nearer envelope centre on a tie).
            ''' </summary>
            Friend Function Search(ByVal oItem As Item, ByVal dCutOff As Double, ByVal bAll As Boolean,
                                   Optional ByVal oSkip As Item = Nothing) As List(Of Match)
                Dim found As New List(Of Match)
                If _tree.Count = 0 Then Return found
                Dim dLimit As Double = dCutOff
                Dim nn As AlneRix.NearestNeighbour(Of Item) = _tree.Nearest(oItem.Centre, _tree.Count)
                While nn.MoveNext()
                    If nn.Distance - oItem.Radius - _maxRadius > dLimit Then Exit While
                    If nn.CurrentItem Is oSkip Then Continue While
                    Dim d As Double = oItem.Geom.Distance(nn.CurrentItem.Geom)
                    If d > dLimit OrElse (Not bAll AndAlso found.Count > 0 AndAlso d >= dLimit) Then Continue While
                    If Not bAll Then
                        found.Clear()
                        dLimit = d
                    End If
                    found.Add(New Match With {.Item = nn.CurrentItem, .Distance = d})
                End While
                Return found.OrderBy(Function(m) m.Distance).ToList()
            End Function
        End Class

        ''' <summary>
        ''' A "field(7802)rule(5274)" entry of the spatial join's summary list, with the field's index in
        ''' the join layer and in the output. Rules: 52241 mean, 52252 sum, 52234 count of set values,
        ''' 52261 first and 52268 last value by distance; any other rule takes the first value.
        ''' </summary>
        Friend NotInheritable Class JoinRule
            Friend Field As String
            Friend Rule As String
            Friend Index As Integer
            Friend OutIndex As Integer
        End Class

        ''' <summary>
        ''' The entries of the summary list that name a field of the join layer, in list order.
        ''' </summary>
        Friend Shared Function ParseJoinRules(ByVal pJoinDS As DatasetHandle, ByVal sJoinFields As String) As List(Of JoinRule)
            Dim rules As New List(Of JoinRule)
            For Each sEntry As String In UpdateRuleParser.SplitList(sJoinFields, StringDecoder.Decode(5274))
                Dim parts As String() = sEntry.Split(New String() {StringDecoder.Decode(7802)}, StringSplitOptions.None)
                Dim iField As Integer = pJoinDS.ActiveLayer.FindFieldIndex(parts(0).Trim(), 0)
                If iField < 0 Then Continue For
                rules.Add(New JoinRule With {.Field = pJoinDS.ActiveLayer.GetLayerDefn().GetFieldDefn(iField).GetName(),
                                             .Rule = If(parts.Length > 1, parts(1).Trim(), ""), .Index = iField})
            Next
            Return rules
        End Function

        ''' <summary>
        ''' The join output: the target's geometry type, spatial reference and fields, then one field
        ''' per rule, of the join field's type, or for bStatistics of the type its rule gives.
        ''' </summary>
        Friend Shared Function NewJoinOutput(ByVal pTargetDS As DatasetHandle, ByVal pJoinDS As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sJoinFields As String, ByVal bStatistics As Boolean, ByRef rules As List(Of JoinRule)) As DatasetHandle
            Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pTargetDS.ActiveLayer.GetGeomType(), pTargetDS.ActiveLayer.GetSpatialRef())
            If hOut Is Nothing Then Return Nothing
            hOut.CopyFields(pTargetDS)
            rules = ParseJoinRules(pJoinDS, sJoinFields)
            For Each r As JoinRule In rules
                Dim eType As FieldType = pJoinDS.ActiveLayer.GetLayerDefn().GetFieldDefn(r.Index).GetFieldType()
                If bStatistics AndAlso r.Rule = StringDecoder.Decode(52234) Then
                    eType = FieldType.OFTInteger
                ElseIf bStatistics AndAlso (r.Rule = StringDecoder.Decode(52241) OrElse r.Rule = StringDecoder.Decode(52252)) Then
                    eType = FieldType.OFTReal
                End If
                r.OutIndex = AddField(hOut, r.Field, eType)
            Next
            Return hOut
        End Function

        Friend Shared Sub SetStatistic(ByVal r As JoinRule, ByVal found As List(Of Match), ByVal f As Feature)
            Dim values As List(Of Feature) = found.Select(Function(m) m.Item.Feature).Where(Function(o) o.IsFieldSetAndNotNull(r.Index)).ToList()
            If r.Rule = StringDecoder.Decode(52234) Then
                f.SetField(r.OutIndex, values.Count)
            ElseIf values.Count = 0 Then
                Return
            ElseIf r.Rule = StringDecoder.Decode(52241) Then
                f.SetField(r.OutIndex, values.Average(Function(o) o.GetFieldAsDouble(r.Index)))
            ElseIf r.Rule = StringDecoder.Decode(52252) Then
                f.SetField(r.OutIndex, values.Sum(Function(o) o.GetFieldAsDouble(r.Index)))
            ElseIf r.Rule = StringDecoder.Decode(52268) Then
                CopyValue(values.Last(), r.Index, f, r.OutIndex)
            Else
                CopyValue(values.First(), r.Index, f, r.OutIndex)
            End If
        End Sub

        ''' <summary>
        ''' The features of a layer that have a geometry, transformed to oSrs when both sides have a
        ''' spatial reference and they differ; bCentroids keeps the centroid in place of the geometry.
        ''' </summary>
        Friend Shared Function LoadItems(ByVal h As DatasetHandle, ByVal oSrs As SpatialReference, ByVal bCentroids As Boolean) As List(Of Item)
            Dim ct As CoordinateTransformation = LinePartTools.Transformation(h.ActiveLayer.GetSpatialRef(), oSrs)
            Dim items As New List(Of Item)
            h.ActiveLayer.ResetReading()
            Dim f As Feature = h.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                    If ct IsNot Nothing Then g.Transform(ct)
                    Dim o As New Item With {.Feature = f, .Geom = If(bCentroids, g.Centroid(), g)}
                    Dim e As New OSGeo.OGR.Envelope()
                    o.Geom.GetEnvelope(e)
                    o.Centre = New Double() {(e.MinX + e.MaxX) / 2, (e.MinY + e.MaxY) / 2}
                    o.Radius = Math.Sqrt((e.MaxX - e.MinX) ^ 2 + (e.MaxY - e.MinY) ^ 2) / 2
                    items.Add(o)
                End If
                f = h.ActiveLayer.GetNextFeature()
            End While
            Return items
        End Function

        ''' <summary>
        ''' Adds a field to the output and returns its index; a name already there gets "_1", "_2"...
        ''' </summary>
        Friend Shared Function AddField(ByVal hOut As DatasetHandle, ByVal sName As String, ByVal eType As FieldType) As Integer
            Dim sField As String = sName
            Dim k As Integer = 0
            While hOut.ActiveLayer.FindFieldIndex(sField, 1) >= 0
                k += 1
                sField = sName & "_" & k
            End While
            hOut.ActiveLayer.CreateField(New FieldDefn(sField, eType), 1)
            Return hOut.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
        End Function

        Friend Shared Sub CopyValue(ByVal oSource As Feature, ByVal iSource As Integer, ByVal oTarget As Feature, ByVal iTarget As Integer)
            If oSource.IsFieldSetAndNotNull(iSource) Then oTarget.SetField(iTarget, oSource.GetFieldAsString(iSource))
        End Sub

        ''' <summary>
        ''' An output feature with the item's geometry and its fields copied by name.
        ''' </summary>
        Friend Shared Function NewFeature(ByVal hOut As DatasetHandle, ByVal oItem As Item) As Feature
            Dim f As New Feature(hOut.ActiveLayer.GetLayerDefn())
            f.SetGeometry(oItem.Geom)
            DatasetHandle.CopyAttributes(oItem.Feature, f)
            Return f
        End Function

        Friend Shared Sub SetNear(ByVal f As Feature, ByVal iFid As Integer, ByVal iDist As Integer, ByVal found As List(Of Match))
            f.SetField(iFid, If(found.Count > 0, CInt(found(0).Item.Feature.GetFID()), -1))
            f.SetField(iDist, If(found.Count > 0, found(0).Distance, -1.0))
        End Sub

        Friend Shared Function NewSpiderOutput(ByVal pDestDS As DatasetHandle, ByVal sOutFName As String, ByVal oSrs As SpatialReference) As DatasetHandle
            Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, oSrs)
            If hOut Is Nothing Then Return Nothing
            hOut.CopyFields(pDestDS)
            AddField(hOut, "CENTER_FID", FieldType.OFTInteger)
            AddField(hOut, "DISTANCE", FieldType.OFTReal)
            Return hOut
        End Function

        ''' <summary>
        ''' A line from the centre's centroid to the destination's, with the destination's fields and
        ''' the two fields NewSpiderOutput adds last.
        ''' </summary>
        Friend Shared Sub WriteSpoke(ByVal hOut As DatasetHandle, ByVal oCenter As Item, ByVal oDest As Item, ByVal dDistance As Double)
            Dim n As Integer = hOut.ActiveLayer.GetLayerDefn().GetFieldCount()
            Using f As New Feature(hOut.ActiveLayer.GetLayerDefn()), oLine As New Geometry(wkbGeometryType.wkbLineString)
                oLine.AddPoint_2D(oCenter.Centre(0), oCenter.Centre(1))
                oLine.AddPoint_2D(oDest.Centre(0), oDest.Centre(1))
                f.SetGeometry(oLine)
                DatasetHandle.CopyAttributes(oDest.Feature, f)
                f.SetField(n - 2, CInt(oCenter.Feature.GetFID()))
                f.SetField(n - 1, dDistance)
                hOut.ActiveLayer.CreateFeature(f)
            End Using
        End Sub

    End Class

End Module
End Namespace
