Option Strict On

Imports GalneVio
Imports GalneVio.SOLDETIXAlgorithms
Imports OSGeo.OGR

' Workers of OdMatrixSelectors that the entry points of AlneRix/CYVOVOOutRun.21.vb call.

Namespace DataAccess
Partial Module OdMatrixSelectors

    ''' <summary>
    ''' Routes through the points in sort order over the network; barriersDataset may be Nothing.
    ''' The points are ordered by sortField (numeric fields by value, others as text), descending
    ''' when sortDirection is "DESC" in any case, in reading order when sortField is not a field of
    ''' the layer. Each leg between two consecutive points that the network joins is one line along
    ''' the cheapest path (Dijkstra on the edge costs), with SEQ, FROM_ID and TO_ID (the points'
    ''' feature ids), COST and LENGTH. Nothing when no leg can be routed.
    ''' </summary>
    Public Function generateShortestPath(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                         ByVal pointsDataset As DatasetHandle, ByVal tolerance As Double,
                                         ByVal barriersDataset As DatasetHandle,
                                         ByVal barriersDirectionField As String, ByVal sortField As String,
                                         ByVal sortDirection As String) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, barriersDataset, barriersDirectionField, tolerance)
        Dim stops As List(Of RouteNetStop) = RouteNetStops(theNetwork, pointsDataset, tolerance)
        Dim iSort As Integer = pointsDataset.ActiveLayer.FindFieldIndex(If(sortField, ""), 0)
        If iSort >= 0 Then
            Dim eType As FieldType = pointsDataset.ActiveLayer.GetLayerDefn().GetFieldDefn(iSort).GetFieldType()
            Dim sortKey As Func(Of RouteNetStop, IComparable)
            If eType = FieldType.OFTInteger OrElse eType = FieldType.OFTInteger64 OrElse eType = FieldType.OFTReal Then
                sortKey = Function(s) s.Feature.GetFieldAsDouble(iSort)
            Else
                sortKey = Function(s) s.Feature.GetFieldAsString(iSort)
            End If
            Dim bDescending As Boolean = String.Equals(Trim(sortDirection), "DESC", StringComparison.OrdinalIgnoreCase)
            stops = If(bDescending, stops.OrderByDescending(sortKey), stops.OrderBy(sortKey)).ToList()
        End If

        Dim legs As New List(Of Tuple(Of RouteNetStop, RouteNetStop, Double, Polyline))
        For i As Integer = 1 To stops.Count - 1
            If stops(i - 1).Vertex = stops(i).Vertex Then Continue For
            Dim path As IEnumerable(Of PolylineResult) = New DijkstraShortestPathAlgorithm(theNetwork).Execute(stops(i - 1).Vertex, stops(i).Vertex)
            If path Is Nothing Then Continue For
            legs.Add(Tuple.Create(stops(i - 1), stops(i), path.Sum(Function(r) r.Cost), New Polyline(path.Select(Function(r) r.GraphicPolyline))))
        Next
        If legs.Count = 0 Then Return Nothing

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, pointsDataset.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For i As Integer = 0 To legs.Count - 1
            RouteNetWrite(hOut, RouteNetLine(legs(i).Item4.Points), "SEQ", i + 1, "FROM_ID", legs(i).Item1.Fid,
                          "TO_ID", legs(i).Item2.Fid, "COST", legs(i).Item3, "LENGTH", legs(i).Item4.GetLength())
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Orders the visits of the destinations from the origin over the network. The origin is the
    ''' origin layer's first feature on the network; the order starts from the nearest site each
    ''' time and is then improved by reversing stretches (2-opt) while that shortens the trip
    ''' (closed at the origin when bReturnToOrigin). Distances are those of ODMatrixAlgorithm; a
    ''' site the network does not join is left out. Each leg is one line, along the network path
    ''' or straight from stop to stop (bStraightLine), with SEQ, FROM_ID, TO_ID and DISTANCE.
    ''' </summary>
    Public Function generateTravelingSalesman(ByVal theNetwork As GalneVio.Network,
                                              ByVal originsDataset As DatasetHandle,
                                              ByVal destinationsDataset As DatasetHandle, ByVal sOutFName As String,
                                              ByVal tolerance As Double, ByVal barriersDataset As DatasetHandle,
                                              ByVal barriersDirectionField As String, ByVal bStraightLine As Boolean,
                                              ByVal bReturnToOrigin As Boolean) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, barriersDataset, barriersDirectionField, tolerance)
        Dim origin As RouteNetStop = RouteNetStops(theNetwork, originsDataset, tolerance).FirstOrDefault()
        If origin Is Nothing Then Return Nothing
        Dim stops As New List(Of RouteNetStop) From {origin}
        stops.AddRange(RouteNetStops(theNetwork, destinationsDataset, tolerance))
        Dim od As New RouteNetMatrix(theNetwork, stops, stops)
        Dim leg As Func(Of Integer, Integer, Double) = Function(a, b) od.Distance(stops(a), stops(b))

        Dim tour As New List(Of Integer) From {0}
        Dim toVisit As New List(Of Integer)(Enumerable.Range(1, stops.Count - 1))
        Do
            Dim iLast As Integer = tour(tour.Count - 1)
            Dim reachable As List(Of Integer) = toVisit.Where(Function(j) leg(iLast, j) < Double.PositiveInfinity).ToList()
            If reachable.Count = 0 Then Exit Do
            Dim iNext As Integer = reachable.OrderBy(Function(j) leg(iLast, j)).First()
            tour.Add(iNext)
            toVisit.Remove(iNext)
        Loop
        If tour.Count < 2 Then Return Nothing

        Dim tripLength As Func(Of List(Of Integer), Double) =
            Function(t) Enumerable.Range(1, t.Count - 1).Sum(Function(k) leg(t(k - 1), t(k))) + If(bReturnToOrigin, leg(t(t.Count - 1), 0), 0)
        Dim bImproved As Boolean = True
        While bImproved
            bImproved = False
            For i As Integer = 1 To tour.Count - 2
                For k As Integer = i + 1 To tour.Count - 1
                    Dim candidate As New List(Of Integer)(tour)
                    candidate.Reverse(i, k - i + 1)
                    If tripLength(candidate) < tripLength(tour) - 0.000000001 Then
                        tour = candidate
                        bImproved = True
                    End If
                Next
            Next
        End While
        If bReturnToOrigin Then tour.Add(0)

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, originsDataset.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For k As Integer = 1 To tour.Count - 1
            Dim a As RouteNetStop = stops(tour(k - 1)), b As RouteNetStop = stops(tour(k))
            If od.Distance(a, b) = Double.PositiveInfinity Then Continue For
            RouteNetWrite(hOut, od.Line(a, b, bStraightLine), "SEQ", k, "FROM_ID", a.Fid, "TO_ID", b.Fid, "DISTANCE", od.Distance(a, b))
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Writes the origin-destination cost matrix over the network up to dCutOff: one line for each
    ''' origin and destination the network joins within the cut-off (ODMatrixAlgorithm's distance),
    ''' origins in reading order, along the network path or straight (bStraightLine), with ORIG_ID,
    ''' DEST_ID and DISTANCE. Nothing when no pair qualifies.
    ''' </summary>
    Public Function generateODMatrix(ByVal theNetwork As GalneVio.Network, ByVal originsDataset As DatasetHandle,
                                     ByVal destinationsDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal tolerance As Double, ByVal barriersDataset As DatasetHandle,
                                     ByVal barriersDirectionField As String, ByVal bStraightLine As Boolean,
                                     ByVal dCutOff As Double) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, barriersDataset, barriersDirectionField, tolerance)
        Dim origins As List(Of RouteNetStop) = RouteNetStops(theNetwork, originsDataset, tolerance)
        Dim destinations As List(Of RouteNetStop) = RouteNetStops(theNetwork, destinationsDataset, tolerance)
        Dim od As New RouteNetMatrix(theNetwork, origins, destinations)
        Dim pairs = (From o In origins From d In destinations Where od.Distance(o, d) <= dCutOff Select o, d).ToList()
        If pairs.Count = 0 Then Return Nothing

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, originsDataset.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For Each p In pairs
            RouteNetWrite(hOut, od.Line(p.o, p.d, bStraightLine), "ORIG_ID", p.o.Fid, "DEST_ID", p.d.Fid, "DISTANCE", od.Distance(p.o, p.d))
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Finds the closest facilities for each origin over the network: the destinations are the
    ''' facilities, and each origin (customer) gets the nearest of them up to the given number
    ''' within dCutOff, measured on the trip from the facility to the customer when
    ''' travelToCustomer, else from the customer to the facility. One line per pair in that
    ''' direction (network path or straight), with ORIG_ID, DEST_ID, RANK (1 = nearest) and
    ''' DISTANCE. Nothing when no customer reaches a facility.
    ''' </summary>
    Public Function generateLocationAllocation(ByVal theNetwork As GalneVio.Network,
                                               ByVal originsDataset As DatasetHandle,
                                               ByVal destinationsDataset As DatasetHandle, ByVal sOutFName As String,
                                               ByVal tolerance As Double, ByVal facilities As Integer,
                                               ByVal travelToCustomer As Boolean,
                                               ByVal barriersDataset As DatasetHandle,
                                               ByVal barriersDirectionField As String, ByVal bStraightLine As Boolean,
                                               ByVal dCutOff As Double) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, barriersDataset, barriersDirectionField, tolerance)
        Dim customers As List(Of RouteNetStop) = RouteNetStops(theNetwork, originsDataset, tolerance)
        Dim sites As List(Of RouteNetStop) = RouteNetStops(theNetwork, destinationsDataset, tolerance)
        Dim od As RouteNetMatrix = If(travelToCustomer, New RouteNetMatrix(theNetwork, sites, customers), New RouteNetMatrix(theNetwork, customers, sites))
        Dim trip As Func(Of RouteNetStop, RouteNetStop, Double) = Function(c, f) If(travelToCustomer, od.Distance(f, c), od.Distance(c, f))
        Dim closest = (From c In customers
                       From ranked In sites.Where(Function(f) trip(c, f) <= dCutOff).OrderBy(Function(f) trip(c, f)).Take(facilities).Select(Function(f, i) New With {f, .Rank = i + 1})
                       Select c, ranked.f, ranked.Rank).ToList()
        If closest.Count = 0 Then Return Nothing

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, originsDataset.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For Each p In closest
            Dim g As Geometry = If(travelToCustomer, od.Line(p.f, p.c, bStraightLine), od.Line(p.c, p.f, bStraightLine))
            RouteNetWrite(hOut, g, "ORIG_ID", p.c.Fid, "DEST_ID", p.f.Fid, "RANK", p.Rank, "DISTANCE", trip(p.c, p.f))
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' A feature of a stop layer (points, origins, destinations, facilities, customers), where it
    ''' lies and the network vertex it was snapped to.
    ''' </summary>
    Friend Class RouteNetStop
        Public Feature As Feature
        Public Location As PointD
        Public Vertex As Integer

        Public ReadOnly Property Fid As Integer
            Get
                Return CInt(Feature.GetFID())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Network distances and paths between two sets of stops (ODMatrixAlgorithm: the length of
    ''' the cheapest path). Two stops at one vertex are 0 apart.
    ''' </summary>
    Friend Class RouteNetMatrix
        Private ReadOnly _results As New Dictionary(Of Tuple(Of Integer, Integer), ODMatrixResult)

        Public Sub New(ByVal theNetwork As Network, ByVal fromStops As IEnumerable(Of RouteNetStop), ByVal toStops As IEnumerable(Of RouteNetStop))
            Dim fromVertices As List(Of Integer) = fromStops.Select(Function(s) s.Vertex).Distinct().ToList()
            Dim toVertices As List(Of Integer) = toStops.Select(Function(s) s.Vertex).Distinct().ToList()
            For Each r As ODMatrixResult In New ODMatrixAlgorithm(theNetwork).Execute(fromVertices, toVertices)
                _results(Tuple.Create(r.Origin, r.Destination)) = r
            Next
        End Sub

        ''' <summary>The distance from a to b; PositiveInfinity when the network does not lead there.</summary>
        Public Function Distance(ByVal a As RouteNetStop, ByVal b As RouteNetStop) As Double
            Dim r As ODMatrixResult = Nothing
            If a.Vertex = b.Vertex Then Return 0
            Return If(_results.TryGetValue(Tuple.Create(a.Vertex, b.Vertex), r), r.Distance, Double.PositiveInfinity)
        End Function

        ''' <summary>The network path from a to b, or the straight line between the two features.</summary>
        Public Function Line(ByVal a As RouteNetStop, ByVal b As RouteNetStop, ByVal bStraightLine As Boolean) As Geometry
            Dim r As ODMatrixResult = Nothing
            If bStraightLine OrElse Not _results.TryGetValue(Tuple.Create(a.Vertex, b.Vertex), r) Then
                Return RouteNetLine({a.Location, b.Location})
            End If
            Return RouteNetLine(r.Path.Points)
        End Function
    End Class

    ''' <summary>
    ''' Takes the network's edges out at each barrier within the tolerance: in the direction the
    ''' barrier's direction field gives (the network's own "&lt;FT&gt;", "&lt;TF&gt;", "&lt;Block&gt;"
    ''' values), both ways when the field is not one of the barrier layer's (empty, or the wizards'
    ''' default entry). No barriers layer: nothing is taken out.
    ''' </summary>
    Friend Sub RouteNetBlockBarriers(ByVal theNetwork As Network, ByVal barriersDataset As DatasetHandle,
                                     ByVal barriersDirectionField As String, ByVal tolerance As Double)
        If barriersDataset Is Nothing Then Return
        Dim lyr As Layer = barriersDataset.ActiveLayer
        Dim iDir As Integer = lyr.FindFieldIndex(If(barriersDirectionField, ""), 0)
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Dim p As PointD? = RouteNetLocation(f.GetGeometryRef())
            If p.HasValue Then
                Dim eDirection As Direction = If(iDir >= 0, ShapefileSupport.StringToDirection(f.GetFieldAsString(iDir)), Direction.Bidirectional)
                theNetwork.RemoveEdgesAtPoint(p.Value, tolerance, eDirection)
            End If
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
    End Sub

    ''' <summary>
    ''' The features of a stop layer in reading order that lie within the tolerance of an edge,
    ''' each snapped to the network (a new vertex where it falls inside an edge).
    ''' </summary>
    Friend Function RouteNetStops(ByVal theNetwork As Network, ByVal ds As DatasetHandle, ByVal tolerance As Double) As List(Of RouteNetStop)
        Dim stops As New List(Of RouteNetStop)
        Dim lyr As Layer = ds.ActiveLayer
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Dim p As PointD? = RouteNetLocation(f.GetGeometryRef())
            Dim iVertex As Integer = If(p.HasValue, theNetwork.AddPseudoVertex(p.Value, tolerance), -1)
            If iVertex >= 0 Then
                stops.Add(New RouteNetStop With {.Feature = f, .Location = p.Value, .Vertex = iVertex})
            Else
                f.Dispose()
            End If
            f = lyr.GetNextFeature()
        End While
        Return stops
    End Function

    ''' <summary>
    ''' Writes one feature: its geometry and the fields given as name, value pairs; a field is made
    ''' on first use, Integer, Real or String after its value.
    ''' </summary>
    Friend Sub RouteNetWrite(ByVal hOut As DatasetHandle, ByVal g As Geometry, ByVal ParamArray nameValues() As Object)
        Dim lyr As Layer = hOut.ActiveLayer
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            If lyr.GetLayerDefn().GetFieldIndex(CStr(nameValues(i))) >= 0 Then Continue For
            Dim eType As FieldType = FieldType.OFTString
            If TypeOf nameValues(i + 1) Is Integer Then eType = FieldType.OFTInteger
            If TypeOf nameValues(i + 1) Is Double Then eType = FieldType.OFTReal
            lyr.CreateField(New FieldDefn(CStr(nameValues(i)), eType), 1)
        Next
        Using f As New Feature(lyr.GetLayerDefn())
            f.SetGeometry(g)
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                Dim iField As Integer = f.GetFieldIndex(CStr(nameValues(i)))
                Dim value As Object = nameValues(i + 1)
                If TypeOf value Is Integer Then
                    f.SetField(iField, CInt(value))
                ElseIf TypeOf value Is Double Then
                    f.SetField(iField, CDbl(value))
                Else
                    f.SetField(iField, CStr(value))
                End If
            Next
            lyr.CreateFeature(f)
        End Using
    End Sub

    ''' <summary>Where a stop or barrier lies: a point itself, another shape its centroid.</summary>
    Private Function RouteNetLocation(ByVal g As Geometry) As PointD?
        If g Is Nothing OrElse g.IsEmpty() Then Return Nothing
        If Ogr.GT_Flatten(g.GetGeometryType()) <> wkbGeometryType.wkbPoint Then g = g.Centroid()
        Return New PointD(g.GetX(0), g.GetY(0))
    End Function

    Friend Function RouteNetLine(ByVal points As IEnumerable(Of PointD)) As Geometry
        Dim g As New Geometry(wkbGeometryType.wkbLineString)
        For Each p As PointD In points
            g.AddPoint_2D(p.X, p.Y)
        Next
        Return g
    End Function

End Module
End Namespace
