Option Strict On

Imports OSGeo.OGR

' Workers of RouteToolFactory that the entry points of AlneRix/CYVOVOOutRun.vb call.
' A route is a line feature whose vertices carry measures as OGR M values (a line without M values
' is measured by its length). An event table holds a route key and a from (and to) measure per row.
' Inside the workers a route is a list of parts, each a list of vertices {x, y, m}.

Namespace DataAccess
Partial Module RouteToolFactory

    ''' <summary>
    ''' Two points nearer than this are one point when lines are joined.
    ''' </summary>
    Private Const Coincident As Double = 0.000000001

    ''' <summary>
    ''' Joins the events of one route key and dissolve value whose measure ranges meet end to start.
    ''' </summary>
    Public Function ConcatenateEvents(ByVal pEventTable As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sEventKeyFieldName As String, ByVal sFromMeasureField As String,
                                      ByVal sToMeasureField As String, ByVal sDissolveFieldName As String) As DatasetHandle
        Return MergeEvents(pEventTable, sOutFName, sEventKeyFieldName, sFromMeasureField, sToMeasureField, sDissolveFieldName, False)
    End Function

    ''' <summary>
    ''' Merges the events of one route key and dissolve value whose measure ranges overlap or touch.
    ''' </summary>
    Public Function DissolveEvents(ByVal pEventTable As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sEventKeyFieldName As String, ByVal sFromMeasureField As String,
                                   ByVal sToMeasureField As String, ByVal sDissolveFieldName As String) As DatasetHandle
        Return MergeEvents(pEventTable, sOutFName, sEventKeyFieldName, sFromMeasureField, sToMeasureField, sDissolveFieldName, True)
    End Function

    ''' <summary>
    ''' Builds point or line features from route events (dynamic segmentation): a "point" event
    ''' (any case) lies at its from-measure, any other at the stretch from its from- to its
    ''' to-measure of the route whose key equals the event's key. The event's fields are copied; an
    ''' event that finds no route or measure is written without a geometry.
    ''' </summary>
    Public Function ReconstructEventsFromRouteEvents(ByVal pInRouteDataset As DatasetHandle,
                                                     ByVal pEventTable As DatasetHandle, ByVal sOutFName As String,
                                                     ByVal sRouteKeyFieldName As String, ByVal sEventType As String,
                                                     ByVal sEventKeyFieldName As String,
                                                     ByVal sFromMeasureField As String,
                                                     ByVal sToMeasureField As String) As DatasetHandle
        Dim bPoint As Boolean = String.Equals(sEventType, "point", StringComparison.OrdinalIgnoreCase)
        If Not HasFields(pInRouteDataset, sRouteKeyFieldName) OrElse Not HasFields(pEventTable, sEventKeyFieldName, sFromMeasureField) Then Return Nothing
        If Not bPoint AndAlso Not HasFields(pEventTable, sToMeasureField) Then Return Nothing
        Dim routes As Dictionary(Of String, List(Of List(Of Double()))) = ReadRoutes(pInRouteDataset, sRouteKeyFieldName)

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, If(bPoint, wkbGeometryType.wkbPointM, wkbGeometryType.wkbLineStringM), pInRouteDataset.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(pEventTable)
        For Each f As Feature In Features(pEventTable)
            Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, fOut)
                Dim parts As List(Of List(Of Double())) = Nothing
                If routes.TryGetValue(f.GetFieldAsString(sEventKeyFieldName), parts) Then
                    Dim dFrom As Double = f.GetFieldAsDouble(sFromMeasureField)
                    Dim oGeom As Geometry
                    If bPoint Then
                        Dim p As Double() = PointAtMeasure(parts, dFrom)
                        oGeom = If(p Is Nothing, Nothing, MeasuredPoint(p(0), p(1), p(2)))
                    Else
                        Dim dTo As Double = f.GetFieldAsDouble(sToMeasureField)
                        oGeom = MeasuredLine(PartsBetweenMeasures(parts, Math.Min(dFrom, dTo), Math.Max(dFrom, dTo)))
                    End If
                    If oGeom IsNot Nothing Then fOut.SetGeometry(oGeom)
                End If
                oOut.ActiveLayer.CreateFeature(fOut)
            End Using
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Locates each point on its nearest route within the search tolerance (0 = any distance): an
    ''' event with the route key and the measure (MEAS), as a table (bTable) or as the located point
    ''' on the route, with the point's attributes when bAttributes. Points beyond the tolerance are
    ''' left out.
    ''' </summary>
    Public Function LocatePointsAlongRoutes(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                            ByVal sOutFName As String, ByVal sRouteIDField As String,
                                            ByVal dSearchTol As Single, ByVal bTable As Boolean,
                                            ByVal bAttributes As Boolean, ByVal sLogfileName As String,
                                            ByVal sSupplimentaryMessage As String) As DatasetHandle
        If Not HasFields(pRouteDataset, sRouteIDField) Then Return Nothing
        Dim routes As Dictionary(Of String, List(Of List(Of Double()))) = ReadRoutes(pRouteDataset, sRouteIDField)
        Dim oOut As DatasetHandle = CreateEventOutput(pInDataset, pRouteDataset, sOutFName, sRouteIDField, bTable, bAttributes, wkbGeometryType.wkbPointM, "MEAS")
        If oOut Is Nothing Then Return Nothing
        For Each f As Feature In Features(pInDataset)
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso g.GetGeometryCount() > 0 Then g = g.GetGeometryRef(0)
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Dim best As Double() = Nothing
                Dim sBest As String = Nothing
                For Each kv As KeyValuePair(Of String, List(Of List(Of Double()))) In routes
                    Dim p As Double() = Project(kv.Value, g.GetX(0), g.GetY(0), 2)
                    If p IsNot Nothing AndAlso (dSearchTol <= 0 OrElse p(0) <= dSearchTol) AndAlso (best Is Nothing OrElse p(0) < best(0)) Then
                        best = p
                        sBest = kv.Key
                    End If
                Next
                If best IsNot Nothing Then WriteEvent(oOut, f, bAttributes, sBest, New Double() {best(1)}, If(bTable, Nothing, MeasuredPoint(best(2), best(3), best(1))))
            End If
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Locates lines along the routes within the search tolerance, as from/to measure events or features.
    ''' </summary>
    Public Function LocateLinesAlongRoutes(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                           ByVal sOutFName As String, ByVal sRouteIDField As String,
                                           ByVal dSearchTol As Double, ByVal bTable As Boolean,
                                           ByVal bAttributes As Boolean, ByVal sLogfileName As String,
                                           ByVal sSupplimentaryMessage As String) As DatasetHandle
        Return LocateOverlaps(pInDataset, pRouteDataset, sOutFName, sRouteIDField, dSearchTol, False, bTable, bAttributes)
    End Function

    ''' <summary>
    ''' Locates the route stretches that polygons overlap, as from/to measure events or features.
    ''' </summary>
    Public Function LocatePolyAlongRoutes(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                          ByVal sOutFName As String, ByVal sRouteIDField As String,
                                          ByVal bTable As Boolean, ByVal bAttributes As Boolean,
                                          ByVal sLogfileName As String, ByVal sSupplimentaryMessage As String) As DatasetHandle
        Return LocateOverlaps(pInDataset, pRouteDataset, sOutFName, sRouteIDField, 0, True, bTable, bAttributes)
    End Function

    ''' <summary>
    ''' Rewrites route measures from calibration points; oMeasureMethod True interpolates event
    ''' positions (new measures follow the distance along the route), False keeps them (new measures
    ''' follow the route's present measures). A point calibrates the routes whose key equals its key
    ''' and that pass within dSearchTol; its measure is its M value (bUseM) or its sMFieldName value.
    ''' Measures between two points are interpolated (bInterpolateBetween), before the first and
    ''' after the last extrapolated at the rate of the nearest pair (bExtrapolateBefore/After); the
    ''' rest keep their value. With bIgnoreGaps False the distance across a gap between parts counts.
    ''' Routes without calibration points are copied unchanged.
    ''' </summary>
    Public Function CalibrateRoute(ByVal pInRouteDataset As DatasetHandle,
                                   ByVal pCalibrationPointsDataset As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sRouteKeyFieldName As String, ByVal sPointKeyFieldName As String,
                                   ByVal dSearchTol As Double, ByVal bUseM As Boolean, ByVal sMFieldName As String,
                                   ByVal oMeasureMethod As Boolean, ByVal bExtrapolateBefore As Boolean,
                                   ByVal bInterpolateBetween As Boolean, ByVal bExtrapolateAfter As Boolean,
                                   ByVal bIgnoreGaps As Boolean) As DatasetHandle
        If Not HasFields(pInRouteDataset, sRouteKeyFieldName) OrElse Not HasFields(pCalibrationPointsDataset, sPointKeyFieldName) Then Return Nothing
        If Not bUseM AndAlso Not HasFields(pCalibrationPointsDataset, sMFieldName) Then Return Nothing
        ' Calibration points by route key: {x, y, new measure}.
        Dim points As New Dictionary(Of String, List(Of Double()))
        For Each f As Feature In Features(pCalibrationPointsDataset)
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso g.GetGeometryCount() > 0 Then g = g.GetGeometryRef(0)
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Dim sKey As String = f.GetFieldAsString(sPointKeyFieldName)
                If Not points.ContainsKey(sKey) Then points(sKey) = New List(Of Double())
                points(sKey).Add(New Double() {g.GetX(0), g.GetY(0), If(bUseM, g.GetM(0), f.GetFieldAsDouble(sMFieldName))})
            End If
        Next

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineStringM, pInRouteDataset.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(pInRouteDataset)
        For Each f As Feature In Features(pInRouteDataset)
            Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, fOut)
                Dim parts As List(Of List(Of Double())) = RouteParts(f.GetGeometryRef())
                ' Each vertex gets its basis as a fourth value: the distance along the route or its measure.
                Dim dDistance As Double = 0
                Dim last As Double() = Nothing
                For Each part As List(Of Double()) In parts
                    For i As Integer = 0 To part.Count - 1
                        Dim v As Double() = part(i)
                        If last IsNot Nothing AndAlso (i > 0 OrElse Not bIgnoreGaps) Then dDistance += Distance(last, v(0), v(1))
                        part(i) = New Double() {v(0), v(1), v(2), If(oMeasureMethod, dDistance, v(2))}
                        last = v
                    Next
                Next
                ' Calibration pairs {basis, new measure} in route order.
                Dim pairs As New List(Of Double())
                Dim candidates As List(Of Double()) = Nothing
                If points.TryGetValue(f.GetFieldAsString(sRouteKeyFieldName), candidates) Then
                    For Each c As Double() In candidates
                        Dim p As Double() = Project(parts, c(0), c(1), 3)
                        If p IsNot Nothing AndAlso p(0) <= dSearchTol Then pairs.Add(New Double() {p(1), c(2)})
                    Next
                End If
                pairs.Sort(Function(a, b) a(0).CompareTo(b(0)))
                If pairs.Count > 0 Then
                    For Each part As List(Of Double()) In parts
                        For Each v As Double() In part
                            v(2) = CalibratedMeasure(v(3), v(2), pairs, bExtrapolateBefore, bInterpolateBetween, bExtrapolateAfter)
                        Next
                    Next
                End If
                Dim oGeom As Geometry = MeasuredLine(parts)
                If oGeom IsNot Nothing Then fOut.SetGeometry(oGeom)
                oOut.ActiveLayer.CreateFeature(fOut)
            End Using
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Builds one route per ID from lines, measured by length from the corner that sCoordinatePriority
    ''' names ("ll" lower left, "lr", "ul", "ur"): the lines of an ID are joined end to end from the
    ''' free end nearest that corner, each next line being the one whose end is nearest. A line adds
    ''' its length to the measure, or its sMeasureField1 value when that field is named. A gap between
    ''' lines starts a new part and adds its width unless bIgnoreSpatialGaps. At most iMaxSegments
    ''' lines (0 = any number) are joined into one route; the rest are left out and logged.
    ''' </summary>
    Public Function CreateRoutesFromCoordinates(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                ByVal sIDFieldName As String, ByVal sCoordinatePriority As String,
                                                ByVal bIgnoreSpatialGaps As Boolean, ByVal sMeasureField1 As String,
                                                ByVal iMaxSegments As Integer) As DatasetHandle
        Dim bField As Boolean = Not String.IsNullOrEmpty(sMeasureField1)
        If Not HasFields(pInDataset, sIDFieldName) OrElse (bField AndAlso Not HasFields(pInDataset, sMeasureField1)) Then Return Nothing
        ' The lines of each ID: their vertices {x, y, m}, m running from 0 to the feature's measure.
        Dim groups As Dictionary(Of String, List(Of List(Of Double()))) = ReadLines(pInDataset, sIDFieldName, Function(f As Feature, dLength As Double) New Double() {0, If(bField, f.GetFieldAsDouble(sMeasureField1), dLength)})
        Dim sCorner As String = If(sCoordinatePriority, "").ToLowerInvariant()

        Dim oOut As DatasetHandle = CreateRouteOutput(pInDataset, sOutFName, sIDFieldName)
        If oOut Is Nothing Then Return Nothing
        For Each kv As KeyValuePair(Of String, List(Of List(Of Double()))) In groups
            Dim lines As List(Of List(Of Double())) = kv.Value
            Dim all As List(Of Double()) = lines.SelectMany(Function(l) l).ToList()
            Dim dCornerX As Double = If(sCorner = "lr" OrElse sCorner = "ur", all.Max(Function(v) v(0)), all.Min(Function(v) v(0)))
            Dim dCornerY As Double = If(sCorner = "ul" OrElse sCorner = "ur", all.Max(Function(v) v(1)), all.Min(Function(v) v(1)))
            ' The start: the free line end (one no other line shares) nearest the corner.
            Dim ends As List(Of Double()) = lines.SelectMany(Function(l) {l(0), l(l.Count - 1)}).ToList()
            Dim free As List(Of Double()) = ends.Where(Function(e) ends.Where(Function(o) SamePoint(o, e)).Count() = 1).ToList()
            If free.Count = 0 Then free = ends
            Dim cursor As Double() = free.OrderBy(Function(e) Distance(e, dCornerX, dCornerY)).First()

            Dim route As New List(Of List(Of Double()))
            Dim current As List(Of Double()) = Nothing
            Dim dMeasure As Double = 0
            Dim iJoined As Integer = 0
            While lines.Count > 0 AndAlso (iMaxSegments <= 0 OrElse iJoined < iMaxSegments)
                ' The line whose end lies nearest the cursor, turned to start there.
                Dim c As Double() = cursor
                Dim nextLine As List(Of Double()) = lines.OrderBy(Function(l) Math.Min(Distance(l(0), c(0), c(1)), Distance(l(l.Count - 1), c(0), c(1)))).First()
                lines.Remove(nextLine)
                If Distance(nextLine(nextLine.Count - 1), c(0), c(1)) < Distance(nextLine(0), c(0), c(1)) Then nextLine = Reversed(nextLine)
                If current Is Nothing OrElse Not SamePoint(nextLine(0), c) Then
                    If current IsNot Nothing AndAlso Not bIgnoreSpatialGaps Then dMeasure += Distance(nextLine(0), c(0), c(1))
                    current = New List(Of Double()) From {New Double() {nextLine(0)(0), nextLine(0)(1), dMeasure}}
                    route.Add(current)
                End If
                Dim dStart As Double = nextLine(0)(2)
                For i As Integer = 1 To nextLine.Count - 1
                    current.Add(New Double() {nextLine(i)(0), nextLine(i)(1), dMeasure + Math.Abs(nextLine(i)(2) - dStart)})
                Next
                dMeasure = current(current.Count - 1)(2)
                cursor = nextLine(nextLine.Count - 1)
                iJoined += 1
            End While
            If lines.Count > 0 Then GeneralConstants.WriteToLogFile("max_segments_reached " & kv.Key, "CreateRoutesFromCoordinates", False)
            WriteRoute(oOut, kv.Key, route)
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Builds one route per ID from lines, measured from the from/to measure fields: each line runs
    ''' from its sMeasureField1 value to its sMeasureField2 value along its length. The lines of an
    ''' ID follow in from-measure order; a line that does not start where the previous ended starts
    ''' a new part.
    ''' </summary>
    Public Function CreateRoutesFromMeasures(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sIDFieldName As String, ByVal sMeasureField1 As String,
                                             ByVal sMeasureField2 As String) As DatasetHandle
        If Not HasFields(pInDataset, sIDFieldName, sMeasureField1, sMeasureField2) Then Return Nothing
        Dim groups As Dictionary(Of String, List(Of List(Of Double()))) = ReadLines(pInDataset, sIDFieldName, Function(f As Feature, dLength As Double) New Double() {f.GetFieldAsDouble(sMeasureField1), f.GetFieldAsDouble(sMeasureField2)})
        Dim oOut As DatasetHandle = CreateRouteOutput(pInDataset, sOutFName, sIDFieldName)
        If oOut Is Nothing Then Return Nothing
        For Each kv As KeyValuePair(Of String, List(Of List(Of Double()))) In groups
            Dim route As New List(Of List(Of Double()))
            For Each line As List(Of Double()) In kv.Value.OrderBy(Function(l) l(0)(2))
                Dim current As List(Of Double()) = If(route.Count = 0, Nothing, route(route.Count - 1))
                If current Is Nothing OrElse Not SamePoint(current(current.Count - 1), line(0)) Then
                    route.Add(line)
                Else
                    current.AddRange(line.Skip(1))
                End If
            Next
            WriteRoute(oOut, kv.Key, route)
        Next
        Return oOut
    End Function

#Region "Helpers"

    ''' <summary>
    ''' True when the layer has every named field; the workers check this before writing anything,
    ''' so a wrong field name leaves no output behind.
    ''' </summary>
    Private Function HasFields(ByVal h As DatasetHandle, ByVal ParamArray sFields() As String) As Boolean
        Dim oDefn As FeatureDefn = h.ActiveLayer.GetLayerDefn()
        Return sFields.All(Function(s) Not String.IsNullOrEmpty(s) AndAlso oDefn.GetFieldIndex(s) >= 0)
    End Function

    ''' <summary>
    ''' ConcatenateEvents and DissolveEvents: the events of each route key and dissolve value, in
    ''' from-measure order, are joined while the next starts where the run ends (or, with bOverlap,
    ''' anywhere up to its end). The output table holds the key, from, to and dissolve fields as the
    ''' input types them, one row per run.
    ''' </summary>
    Private Function MergeEvents(ByVal pEventTable As DatasetHandle, ByVal sOutFName As String, ByVal sKeyField As String,
                                 ByVal sFromField As String, ByVal sToField As String, ByVal sDissolveField As String,
                                 ByVal bOverlap As Boolean) As DatasetHandle
        Dim sFields() As String = {sKeyField, sFromField, sToField, sDissolveField}
        If Not HasFields(pEventTable, sFields) Then Return Nothing
        ' Measure ranges by key and dissolve value (joined by a NUL).
        Dim groups As New Dictionary(Of String, List(Of Double()))
        For Each f As Feature In Features(pEventTable)
            Dim sGroup As String = f.GetFieldAsString(sKeyField) & ControlChars.NullChar & f.GetFieldAsString(sDissolveField)
            If Not groups.ContainsKey(sGroup) Then groups(sGroup) = New List(Of Double())
            groups(sGroup).Add(New Double() {f.GetFieldAsDouble(sFromField), f.GetFieldAsDouble(sToField)})
        Next

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbNone, Nothing)
        If oOut Is Nothing Then Return Nothing
        Dim oDefn As FeatureDefn = pEventTable.ActiveLayer.GetLayerDefn()
        For Each sField As String In sFields
            oOut.ActiveLayer.CreateField(oDefn.GetFieldDefn(oDefn.GetFieldIndex(sField)), 1)
        Next
        For Each kv As KeyValuePair(Of String, List(Of Double())) In groups
            Dim sKey() As String = kv.Key.Split(ControlChars.NullChar)
            For Each r As Double() In MergeRanges(kv.Value, bOverlap)
                Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                    fOut.SetField(0, sKey(0))
                    fOut.SetField(1, r(0))
                    fOut.SetField(2, r(1))
                    fOut.SetField(3, sKey(1))
                    oOut.ActiveLayer.CreateFeature(fOut)
                End Using
            Next
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Ranges {from, to} in from order, a range joined to the one before when it starts at its end
    ''' or, with bOverlap, before it.
    ''' </summary>
    Private Function MergeRanges(ByVal ranges As List(Of Double()), ByVal bOverlap As Boolean) As List(Of Double())
        Dim merged As New List(Of Double())
        For Each r As Double() In ranges.OrderBy(Function(x) x(0))
            Dim last As Double() = merged.LastOrDefault()
            If last IsNot Nothing AndAlso (r(0) = last(1) OrElse (bOverlap AndAlso r(0) < last(1))) Then
                last(1) = Math.Max(last(1), r(1))
            Else
                merged.Add(New Double() {r(0), r(1)})
            End If
        Next
        Return merged
    End Function

    ''' <summary>
    ''' LocateLinesAlongRoutes and LocatePolyAlongRoutes: where an input feature overlaps a route
    ''' (a line within dSearchTol of it, or the part of the route inside a polygon), the overlap's
    ''' stretches are projected onto the route; each run of touching stretches gives an event with
    ''' the route key, FMEAS and TMEAS (ascending), written as a table row (bTable) or as that
    ''' stretch of the route. A line that only crosses a route gives no event.
    ''' </summary>
    Private Function LocateOverlaps(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                    ByVal sOutFName As String, ByVal sRouteIDField As String, ByVal dSearchTol As Double,
                                    ByVal bPolygons As Boolean, ByVal bTable As Boolean, ByVal bAttributes As Boolean) As DatasetHandle
        If Not HasFields(pRouteDataset, sRouteIDField) Then Return Nothing
        Dim routes As Dictionary(Of String, List(Of List(Of Double()))) = ReadRoutes(pRouteDataset, sRouteIDField)
        Dim shapes As Dictionary(Of String, Geometry) = routes.ToDictionary(Function(kv) kv.Key, Function(kv) MeasuredLine(kv.Value))
        Dim oOut As DatasetHandle = CreateEventOutput(pInDataset, pRouteDataset, sOutFName, sRouteIDField, bTable, bAttributes, wkbGeometryType.wkbLineStringM, "FMEAS", "TMEAS")
        If oOut Is Nothing Then Return Nothing
        For Each f As Feature In Features(pInDataset)
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                For Each kv As KeyValuePair(Of String, Geometry) In shapes
                    If kv.Value Is Nothing Then Continue For
                    Dim oOverlap As Geometry
                    If bPolygons Then
                        oOverlap = kv.Value.Intersection(g)
                    ElseIf dSearchTol > 0 Then
                        oOverlap = g.Intersection(kv.Value.Buffer(dSearchTol))
                    Else
                        oOverlap = g.Intersection(kv.Value)
                    End If
                    Dim ranges As New List(Of Double())
                    For Each oLine As Geometry In LineParts(oOverlap)
                        Dim ms As New List(Of Double)
                        For i As Integer = 0 To oLine.GetPointCount() - 1
                            ms.Add(Project(routes(kv.Key), oLine.GetX(i), oLine.GetY(i), 2)(1))
                        Next
                        ranges.Add(New Double() {ms.Min(), ms.Max()})
                    Next
                    For Each r As Double() In MergeRanges(ranges, True)
                        If r(1) > r(0) Then WriteEvent(oOut, f, bAttributes, kv.Key, r, If(bTable, Nothing, MeasuredLine(PartsBetweenMeasures(routes(kv.Key), r(0), r(1)))))
                    Next
                Next
            End If
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' The output of the Locate workers: a table (bTable) or a layer of eGeometryType in the routes'
    ''' SRS, with the route key field, the measure fields (Real) and, with bAttributes, the input's
    ''' fields whose names are still free.
    ''' </summary>
    Private Function CreateEventOutput(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal sRouteIDField As String, ByVal bTable As Boolean, ByVal bAttributes As Boolean,
                                       ByVal eGeometryType As wkbGeometryType, ByVal ParamArray sMeasureFields() As String) As DatasetHandle
        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, If(bTable, wkbGeometryType.wkbNone, eGeometryType), If(bTable, Nothing, pRouteDataset.ActiveLayer.GetSpatialRef()))
        If oOut Is Nothing Then Return Nothing
        Dim oRouteDefn As FeatureDefn = pRouteDataset.ActiveLayer.GetLayerDefn()
        oOut.ActiveLayer.CreateField(oRouteDefn.GetFieldDefn(oRouteDefn.GetFieldIndex(sRouteIDField)), 1)
        For Each sField As String In sMeasureFields
            oOut.ActiveLayer.CreateField(New FieldDefn(sField, FieldType.OFTReal), 1)
        Next
        If bAttributes Then
            Dim oInDefn As FeatureDefn = pInDataset.ActiveLayer.GetLayerDefn()
            For i As Integer = 0 To oInDefn.GetFieldCount() - 1
                If oOut.ActiveLayer.GetLayerDefn().GetFieldIndex(oInDefn.GetFieldDefn(i).GetName()) < 0 Then oOut.ActiveLayer.CreateField(oInDefn.GetFieldDefn(i), 1)
            Next
        End If
        Return oOut
    End Function

    ''' <summary>
    ''' Writes one located event: the input's attributes (bAttributes), the route key and measures
    ''' in the first fields, and the geometry when there is one.
    ''' </summary>
    Private Sub WriteEvent(ByVal oOut As DatasetHandle, ByVal fIn As Feature, ByVal bAttributes As Boolean, ByVal sKey As String, ByVal measures As Double(), ByVal oGeom As Geometry)
        Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
            If bAttributes Then DatasetHandle.CopyAttributes(fIn, fOut)
            fOut.SetField(0, sKey)
            For i As Integer = 0 To measures.Length - 1
                fOut.SetField(i + 1, measures(i))
            Next
            If oGeom IsNot Nothing Then fOut.SetGeometry(oGeom)
            oOut.ActiveLayer.CreateFeature(fOut)
        End Using
    End Sub

    ''' <summary>
    ''' The output of the CreateRoutes workers: measured lines in the input's SRS with its ID field.
    ''' </summary>
    Private Function CreateRouteOutput(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String, ByVal sIDFieldName As String) As DatasetHandle
        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineStringM, pInDataset.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        Dim oDefn As FeatureDefn = pInDataset.ActiveLayer.GetLayerDefn()
        oOut.ActiveLayer.CreateField(oDefn.GetFieldDefn(oDefn.GetFieldIndex(sIDFieldName)), 1)
        Return oOut
    End Function

    Private Sub WriteRoute(ByVal oOut As DatasetHandle, ByVal sKey As String, ByVal route As List(Of List(Of Double())))
        Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
            fOut.SetField(0, sKey)
            Dim oGeom As Geometry = MeasuredLine(route)
            If oGeom IsNot Nothing Then fOut.SetGeometry(oGeom)
            oOut.ActiveLayer.CreateFeature(fOut)
        End Using
    End Sub

    ''' <summary>
    ''' The features of a layer in reading order, each released when the next is read.
    ''' </summary>
    Private Iterator Function Features(ByVal h As DatasetHandle) As IEnumerable(Of Feature)
        Dim oLayer As Layer = h.ActiveLayer
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            Yield f
            f.Dispose()
            f = oLayer.GetNextFeature()
        End While
    End Function

    ''' <summary>
    ''' The routes of a layer by the text of their key field, each as the parts of all its features.
    ''' </summary>
    Private Function ReadRoutes(ByVal pRouteDataset As DatasetHandle, ByVal sKeyField As String) As Dictionary(Of String, List(Of List(Of Double())))
        Dim routes As New Dictionary(Of String, List(Of List(Of Double())))
        For Each f As Feature In Features(pRouteDataset)
            Dim sKey As String = f.GetFieldAsString(sKeyField)
            If Not routes.ContainsKey(sKey) Then routes(sKey) = New List(Of List(Of Double()))
            routes(sKey).AddRange(RouteParts(f.GetGeometryRef()))
        Next
        Return routes
    End Function

    ''' <summary>
    ''' The lines of a layer by the text of their ID field: the vertices {x, y, m} of each line part,
    ''' m running along the feature's parts by length from the first to the second value that
    ''' fRange(feature, length) gives.
    ''' </summary>
    Private Function ReadLines(ByVal pInDataset As DatasetHandle, ByVal sIDField As String, ByVal fRange As Func(Of Feature, Double, Double())) As Dictionary(Of String, List(Of List(Of Double())))
        Dim groups As New Dictionary(Of String, List(Of List(Of Double())))
        For Each f As Feature In Features(pInDataset)
            Dim sKey As String = f.GetFieldAsString(sIDField)
            If Not groups.ContainsKey(sKey) Then groups(sKey) = New List(Of List(Of Double()))
            Dim lines As List(Of Geometry) = LineParts(f.GetGeometryRef())
            Dim dLength As Double = lines.Sum(Function(l) l.Length())
            Dim range As Double() = fRange(f, dLength)
            Dim dScale As Double = If(dLength = 0, 0, (range(1) - range(0)) / dLength)
            Dim dM As Double = range(0)
            For Each oLine As Geometry In lines
                Dim line As New List(Of Double())
                For i As Integer = 0 To oLine.GetPointCount() - 1
                    If i > 0 Then dM += Distance(line(i - 1), oLine.GetX(i), oLine.GetY(i)) * dScale
                    line.Add(New Double() {oLine.GetX(i), oLine.GetY(i), dM})
                Next
                groups(sKey).Add(line)
            Next
        Next
        Return groups
    End Function

    ''' <summary>
    ''' The vertices {x, y, m} of each part of a line. A line without M values is measured by its
    ''' length from its first vertex.
    ''' </summary>
    Private Function RouteParts(ByVal g As Geometry) As List(Of List(Of Double()))
        Dim parts As New List(Of List(Of Double()))
        If g Is Nothing Then Return parts
        Dim bMeasured As Boolean = g.IsMeasured() <> 0
        Dim dLength As Double = 0
        For Each oLine As Geometry In LineParts(g)
            Dim part As New List(Of Double())
            For i As Integer = 0 To oLine.GetPointCount() - 1
                Dim x As Double = oLine.GetX(i), y As Double = oLine.GetY(i)
                If i > 0 Then dLength += Distance(part(i - 1), x, y)
                part.Add(New Double() {x, y, If(bMeasured, oLine.GetM(i), dLength)})
            Next
            parts.Add(part)
        Next
        Return parts
    End Function

    ''' <summary>
    ''' The line strings of a geometry with at least two vertices: itself, or those among its
    ''' members (multi-lines and collections).
    ''' </summary>
    Private Function LineParts(ByVal g As Geometry) As List(Of Geometry)
        Dim lines As New List(Of Geometry)
        If g Is Nothing Then Return lines
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                lines.AddRange(LineParts(g.GetGeometryRef(i)))
            Next
        ElseIf (CInt(g.GetGeometryType()) And &H7FFFFFFF) Mod 1000 = wkbGeometryType.wkbLineString AndAlso g.GetPointCount() > 1 Then
            lines.Add(g)
        End If
        Return lines
    End Function

    ''' <summary>
    ''' The point of a route nearest (x, y): {distance, value, x, y}, where value is the vertex value
    ''' at index iValue (2 the measure) interpolated there. Nothing for a route without segments.
    ''' </summary>
    Private Function Project(ByVal parts As List(Of List(Of Double())), ByVal x As Double, ByVal y As Double, ByVal iValue As Integer) As Double()
        Dim best As Double() = Nothing
        For Each part As List(Of Double()) In parts
            For i As Integer = 0 To part.Count - 2
                Dim a As Double() = part(i), b As Double() = part(i + 1)
                Dim dx As Double = b(0) - a(0), dy As Double = b(1) - a(1)
                Dim dd As Double = dx * dx + dy * dy
                Dim u As Double = If(dd = 0, 0, Math.Max(0, Math.Min(1, ((x - a(0)) * dx + (y - a(1)) * dy) / dd)))
                Dim px As Double = a(0) + u * dx, py As Double = a(1) + u * dy
                Dim d As Double = Math.Sqrt((x - px) * (x - px) + (y - py) * (y - py))
                If best Is Nothing OrElse d < best(0) Then best = New Double() {d, a(iValue) + u * (b(iValue) - a(iValue)), px, py}
            Next
        Next
        Return best
    End Function

    ''' <summary>
    ''' The first place on a route where the measure is m, as {x, y, m}; Nothing when no segment
    ''' spans m.
    ''' </summary>
    Private Function PointAtMeasure(ByVal parts As List(Of List(Of Double())), ByVal m As Double) As Double()
        For Each part As List(Of Double()) In parts
            For i As Integer = 0 To part.Count - 2
                Dim a As Double() = part(i), b As Double() = part(i + 1)
                If m >= Math.Min(a(2), b(2)) AndAlso m <= Math.Max(a(2), b(2)) Then
                    Return Between(a, b, If(a(2) = b(2), 0, (m - a(2)) / (b(2) - a(2))))
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The stretches of a route whose measures lie between dLow and dHigh, as parts of vertices.
    ''' </summary>
    Private Function PartsBetweenMeasures(ByVal parts As List(Of List(Of Double())), ByVal dLow As Double, ByVal dHigh As Double) As List(Of List(Of Double()))
        Dim result As New List(Of List(Of Double()))
        For Each part As List(Of Double()) In parts
            Dim current As List(Of Double()) = Nothing
            For i As Integer = 0 To part.Count - 2
                Dim a As Double() = part(i), b As Double() = part(i + 1)
                Dim t0 As Double = 0, t1 As Double = 1
                If a(2) = b(2) Then
                    If a(2) < dLow OrElse a(2) > dHigh Then t0 = 2
                Else
                    Dim ta As Double = (dLow - a(2)) / (b(2) - a(2)), tb As Double = (dHigh - a(2)) / (b(2) - a(2))
                    t0 = Math.Max(0, Math.Min(ta, tb))
                    t1 = Math.Min(1, Math.Max(ta, tb))
                End If
                If t0 > t1 Then
                    current = Nothing
                    Continue For
                End If
                Dim p0 As Double() = Between(a, b, t0), p1 As Double() = Between(a, b, t1)
                If current Is Nothing OrElse Not SamePoint(current(current.Count - 1), p0) Then
                    current = New List(Of Double()) From {p0}
                    result.Add(current)
                End If
                If Not SamePoint(current(current.Count - 1), p1) Then current.Add(p1)
            Next
        Next
        result.RemoveAll(Function(p) p.Count < 2)
        Return result
    End Function

    ''' <summary>
    ''' CalibrateRoute's new measure for a vertex with basis dBasis and measure dM, from the
    ''' calibration pairs {basis, measure} in basis order.
    ''' </summary>
    Private Function CalibratedMeasure(ByVal dBasis As Double, ByVal dM As Double, ByVal pairs As List(Of Double()),
                                       ByVal bBefore As Boolean, ByVal bBetween As Boolean, ByVal bAfter As Boolean) As Double
        Dim n As Integer = pairs.Count
        If dBasis < pairs(0)(0) Then
            Return If(bBefore, Extrapolate(pairs(0), If(n > 1, pairs(1), Nothing), dBasis), dM)
        ElseIf dBasis > pairs(n - 1)(0) Then
            Return If(bAfter, Extrapolate(pairs(n - 1), If(n > 1, pairs(n - 2), Nothing), dBasis), dM)
        End If
        For i As Integer = 0 To n - 1
            If dBasis = pairs(i)(0) Then Return pairs(i)(1)
            If i < n - 1 AndAlso dBasis < pairs(i + 1)(0) Then
                If Not bBetween Then Return dM
                Return pairs(i)(1) + (dBasis - pairs(i)(0)) * (pairs(i + 1)(1) - pairs(i)(1)) / (pairs(i + 1)(0) - pairs(i)(0))
            End If
        Next
        Return dM
    End Function

    ''' <summary>
    ''' The measure at dBasis beyond the pair p, at the rate between p and its neighbour q (1 without one).
    ''' </summary>
    Private Function Extrapolate(ByVal p As Double(), ByVal q As Double(), ByVal dBasis As Double) As Double
        Dim dRate As Double = If(q Is Nothing OrElse q(0) = p(0), 1, (q(1) - p(1)) / (q(0) - p(0)))
        Return p(1) + (dBasis - p(0)) * dRate
    End Function

    Private Function MeasuredPoint(ByVal x As Double, ByVal y As Double, ByVal m As Double) As Geometry
        Dim g As New Geometry(wkbGeometryType.wkbPointM)
        g.AddPointM(x, y, m)
        Return g
    End Function

    ''' <summary>
    ''' A measured line string from one part, a measured multi-line from several, Nothing from none.
    ''' </summary>
    Private Function MeasuredLine(ByVal parts As List(Of List(Of Double()))) As Geometry
        Dim lines As New List(Of Geometry)
        For Each part As List(Of Double()) In parts
            Dim g As New Geometry(wkbGeometryType.wkbLineStringM)
            For Each v As Double() In part
                g.AddPointM(v(0), v(1), v(2))
            Next
            lines.Add(g)
        Next
        If lines.Count <= 1 Then Return lines.FirstOrDefault()
        Dim oMulti As New Geometry(wkbGeometryType.wkbMultiLineStringM)
        For Each g As Geometry In lines
            oMulti.AddGeometry(g)
        Next
        Return oMulti
    End Function

    ''' <summary>
    ''' The vertex at t (0 to 1) from a to b, its values interpolated.
    ''' </summary>
    Private Function Between(ByVal a As Double(), ByVal b As Double(), ByVal t As Double) As Double()
        Return a.Select(Function(v, i) v + t * (b(i) - v)).ToArray()
    End Function

    Private Function Reversed(ByVal line As List(Of Double())) As List(Of Double())
        Dim r As New List(Of Double())(line)
        r.Reverse()
        Return r
    End Function

    Private Function Distance(ByVal a As Double(), ByVal x As Double, ByVal y As Double) As Double
        Return Math.Sqrt((a(0) - x) * (a(0) - x) + (a(1) - y) * (a(1) - y))
    End Function

    Private Function SamePoint(ByVal a As Double(), ByVal b As Double()) As Boolean
        Return Distance(a, b(0), b(1)) <= Coincident
    End Function

#End Region

End Module
End Namespace
