Option Strict On

Imports OSGeo.OGR

' Workers of GeometryConverter that the entry points of AlneRix/CYVOVOOutRun.16.vb call.

Namespace DataAccess
Partial Module GeometryConverter

    ''' <summary>
    ''' Turns each multipoint into a polyline through its points in their stored order, with the
    ''' multipoint's attributes; a multipoint of fewer than two points gives no polyline. Z and M
    ''' are kept when asked and the input has them. The output's format follows its name (the entry
    ''' passes the shapefile format as sOutFormat).
    ''' </summary>
    Public Function MultipointsToPolylines(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                           ByVal sOutFormat As String, ByVal bKeepZ As Boolean,
                                           ByVal bKeepM As Boolean) As DatasetHandle
        Return ConvertEachFeature(ipInDst, sOutFName, wkbGeometryType.wkbLineString, bKeepZ, bKeepM,
            Function(g, bZ, bM)
                Dim line As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbLineString, bZ, bM)
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    AddVertexKeepingZM(line, g.GetGeometryRef(i), 0, bZ, bM)
                Next
                Return If(line.GetPointCount() < 2, New List(Of Geometry), New List(Of Geometry) From {line})
            End Function)
    End Function

    ''' <summary>
    ''' Turns each polyline into a multipoint of its vertices (every part, in order), with the
    ''' polyline's attributes.
    ''' </summary>
    Public Function PolylinesToMultipoints(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                           ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean) As DatasetHandle
        Return ConvertEachFeature(ipInDst, sOutFName, wkbGeometryType.wkbMultiPoint, bKeepZ, bKeepM,
            Function(g, bZ, bM)
                Dim multi As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbMultiPoint, bZ, bM)
                For Each part As Geometry In LineParts(g)
                    For i As Integer = 0 To part.GetPointCount() - 1
                        Dim pt As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbPoint, bZ, bM)
                        AddVertexKeepingZM(pt, part, i, bZ, bM)
                        multi.AddGeometry(pt)
                    Next
                Next
                Return New List(Of Geometry) From {multi}
            End Function)
    End Function

    ''' <summary>
    ''' Groups the points by the value of sIdField (groups in the order they first appear), orders
    ''' each group by the numeric value of sOrderField (input order when ""), and builds one
    ''' polyline, polygon (closed ring) or multipoint per group, as sOutGeometry names (the dataset
    ''' kinds 773, 790 and 335). Z and M come from sZFieldName and sMFieldName; "" or the wizard's
    ''' first list item (58030) takes them from the points when they have them. The output holds
    ''' sIdField and, when given, sLinkField, with the values of the group's first point. A group
    ''' too small for its shape (2 points for a line, 3 for a polygon) gives no feature. Nothing
    ''' when a named field is not a field of the points or sOutGeometry is none of the three.
    ''' </summary>
    Public Function PointsToLines(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String, ByVal sIdField As String,
                                  ByVal sOrderField As String, ByVal sOutGeometry As String,
                                  ByVal sZFieldName As String, ByVal sMFieldName As String, ByVal sLinkField As String) As DatasetHandle
        Dim lyr As Layer = ipInDst.ActiveLayer
        Dim eOut As wkbGeometryType
        Dim iMinPoints As Integer
        If sOutGeometry = StringDecoder.Decode(773) Then
            eOut = wkbGeometryType.wkbLineString : iMinPoints = 2
        ElseIf sOutGeometry = StringDecoder.Decode(790) Then
            eOut = wkbGeometryType.wkbPolygon : iMinPoints = 3
        ElseIf sOutGeometry = StringDecoder.Decode(335) Then
            eOut = wkbGeometryType.wkbMultiPoint : iMinPoints = 1
        Else
            Return Nothing
        End If
        Dim iId As Integer = lyr.FindFieldIndex(If(sIdField, ""), 0)
        Dim iOrder As Integer = PointsToLinesField(lyr, sOrderField)
        Dim iZ As Integer = PointsToLinesField(lyr, sZFieldName)
        Dim iM As Integer = PointsToLinesField(lyr, sMFieldName)
        Dim iLink As Integer = PointsToLinesField(lyr, sLinkField)
        If iId < 0 OrElse iOrder = -2 OrElse iZ = -2 OrElse iM = -2 OrElse iLink = -2 Then Return Nothing
        Dim bZ As Boolean = iZ >= 0 OrElse Ogr.GT_HasZ(lyr.GetGeomType()) <> 0
        Dim bM As Boolean = iM >= 0 OrElse Ogr.GT_HasM(lyr.GetGeomType()) <> 0

        Dim groups As New Dictionary(Of String, List(Of Feature))
        Dim keys As New List(Of String)
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() IsNot Nothing AndAlso Not f.GetGeometryRef().IsEmpty() Then
                Dim sKey As String = f.GetFieldAsString(iId)
                If Not groups.ContainsKey(sKey) Then
                    groups(sKey) = New List(Of Feature)
                    keys.Add(sKey)
                End If
                groups(sKey).Add(f)
            End If
            f = lyr.GetNextFeature()
        End While

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, Ogr.GT_SetModifier(eOut, If(bZ, 1, 0), If(bM, 1, 0)), lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.ActiveLayer.CreateField(lyr.GetLayerDefn().GetFieldDefn(iId), 1)
        If iLink >= 0 AndAlso iLink <> iId Then hOut.ActiveLayer.CreateField(lyr.GetLayerDefn().GetFieldDefn(iLink), 1)
        For Each sKey As String In keys
            Dim points As List(Of Feature) = groups(sKey)
            If iOrder >= 0 Then points = points.OrderBy(Function(p) p.GetFieldAsDouble(iOrder)).ToList()
            If points.Count < iMinPoints Then Continue For
            Dim vertices As Geometry = NewGeometryKeepingZM(If(eOut = wkbGeometryType.wkbPolygon, wkbGeometryType.wkbLinearRing, eOut), bZ, bM)
            For Each p As Feature In points
                Dim g As Geometry = p.GetGeometryRef()
                Dim z As Double = If(iZ >= 0, p.GetFieldAsDouble(iZ), If(g.Is3D() <> 0, g.GetZ(0), 0))
                Dim m As Double = If(iM >= 0, p.GetFieldAsDouble(iM), If(g.IsMeasured() <> 0, g.GetM(0), 0))
                If eOut = wkbGeometryType.wkbMultiPoint Then
                    Dim pt As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbPoint, bZ, bM)
                    AddVertexKeepingZM(pt, g.GetX(0), g.GetY(0), z, m, bZ, bM)
                    vertices.AddGeometry(pt)
                Else
                    AddVertexKeepingZM(vertices, g.GetX(0), g.GetY(0), z, m, bZ, bM)
                End If
            Next
            Dim shape As Geometry = vertices
            If eOut = wkbGeometryType.wkbPolygon Then
                shape = NewGeometryKeepingZM(wkbGeometryType.wkbPolygon, bZ, bM)
                shape.AddGeometry(vertices)
                shape.CloseRings()
            End If
            FeatureGenerator.WriteGeneratedFeature(hOut, shape, points(0))
        Next
        For Each sKey As String In keys
            For Each p As Feature In groups(sKey)
                p.Dispose()
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Splits each multipoint into points, each with the multipoint's attributes.
    ''' </summary>
    Public Function MultipointsToPoints(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                        ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean) As DatasetHandle
        Return ConvertEachFeature(ipInDst, sOutFName, wkbGeometryType.wkbPoint, bKeepZ, bKeepM,
            Function(g, bZ, bM)
                Dim points As New List(Of Geometry)
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    Dim pt As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbPoint, bZ, bM)
                    AddVertexKeepingZM(pt, g.GetGeometryRef(i), 0, bZ, bM)
                    points.Add(pt)
                Next
                Return points
            End Function)
    End Function

    ''' <summary>
    ''' Places points, with the line's attributes, at every vertex ("vertices"), at the first and
    ''' last vertex ("nodes") or halfway along ("middle") of each part of each polyline (the
    ''' entry's PLPT_OPT options, compared without case). bAngle adds the field ANGLE: the direction
    ''' of the line there in degrees counter-clockwise from east (at a vertex the segment leaving it,
    ''' at the last vertex the one arriving). bPosition adds the field POSITION: the vertex's number in its polyline,
    ''' from 1 (not set for "middle"). bRemoveDuplicates writes a point only when no point was
    ''' written at the same place before. sToolName and sXTND_NAME (the entry passes "" and ".txt")
    ''' name no output of this worker. Nothing for another option.
    ''' </summary>
    Public Function PolylinesToPoints(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sOption As String, ByVal bRemoveDuplicates As Boolean,
                                      ByVal sToolName As String, ByVal sXTND_NAME As String,
                                      ByVal bPosition As Boolean, ByVal bAngle As Boolean, ByVal bKeepZ As Boolean,
                                      ByVal bKeepM As Boolean) As DatasetHandle
        Dim bVertices As Boolean = String.Equals(sOption, Global.AlneRix.TorvaRiaWareTypes.PLPT_OPT_VERTEX, StringComparison.OrdinalIgnoreCase)
        Dim bNodes As Boolean = String.Equals(sOption, Global.AlneRix.TorvaRiaWareTypes.PLPT_OPT_DN, StringComparison.OrdinalIgnoreCase)
        Dim bMiddle As Boolean = String.Equals(sOption, Global.AlneRix.TorvaRiaWareTypes.PLPT_OPT_EVERY, StringComparison.OrdinalIgnoreCase)
        If Not (bVertices OrElse bNodes OrElse bMiddle) Then Return Nothing
        Dim lyr As Layer = ipInDst.ActiveLayer
        Dim bZ As Boolean = bKeepZ AndAlso Ogr.GT_HasZ(lyr.GetGeomType()) <> 0
        Dim bM As Boolean = bKeepM AndAlso Ogr.GT_HasM(lyr.GetGeomType()) <> 0
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, Ogr.GT_SetModifier(wkbGeometryType.wkbPoint, If(bZ, 1, 0), If(bM, 1, 0)), lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(ipInDst)
        Dim iAngle As Integer = If(bAngle, PolylinesToPointsField(hOut, "ANGLE", FieldType.OFTReal), -1)
        Dim iPosition As Integer = If(bPosition, PolylinesToPointsField(hOut, "POSITION", FieldType.OFTInteger), -1)
        Dim written As New HashSet(Of Tuple(Of Double, Double, Double))

        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Dim iVertex As Integer = 0
            For Each part As Geometry In LineParts(f.GetGeometryRef())
                Dim n As Integer = part.GetPointCount()
                If n = 0 Then Continue For
                ' (point, its vertex number or 0, direction in degrees)
                Dim places As New List(Of Tuple(Of Geometry, Integer, Double))
                If bMiddle Then
                    places.Add(PolylinesToPointsMiddle(part, bZ, bM))
                Else
                    For i As Integer = 0 To n - 1
                        If bNodes AndAlso i > 0 AndAlso i < n - 1 Then Continue For
                        Dim pt As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbPoint, bZ, bM)
                        AddVertexKeepingZM(pt, part, i, bZ, bM)
                        Dim k As Integer = If(i < n - 1, i, Math.Max(i - 1, 0))
                        places.Add(Tuple.Create(pt, iVertex + i + 1, PolylinesToPointsAngle(part, k, If(n > 1, k + 1, k))))
                    Next
                End If
                For Each place As Tuple(Of Geometry, Integer, Double) In places
                    Dim pt As Geometry = place.Item1
                    If bRemoveDuplicates AndAlso Not written.Add(Tuple.Create(pt.GetX(0), pt.GetY(0), If(bZ, pt.GetZ(0), 0))) Then Continue For
                    Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                        DatasetHandle.CopyAttributes(f, o)
                        o.SetGeometry(pt)
                        If iAngle >= 0 Then o.SetField(iAngle, place.Item3)
                        If iPosition >= 0 AndAlso place.Item2 > 0 Then o.SetField(iPosition, place.Item2)
                        hOut.ActiveLayer.CreateFeature(o)
                    End Using
                Next
                iVertex += n
            Next
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' The point halfway along a line part (Z and M interpolated), with 0 for its vertex number
    ''' and the direction of the segment it lies on.
    ''' </summary>
    Private Function PolylinesToPointsMiddle(ByVal part As Geometry, ByVal bZ As Boolean, ByVal bM As Boolean) As Tuple(Of Geometry, Integer, Double)
        Dim dHalf As Double = part.Length() / 2
        Dim pt As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbPoint, bZ, bM)
        For i As Integer = 0 To part.GetPointCount() - 2
            Dim dSeg As Double = Math.Sqrt((part.GetX(i + 1) - part.GetX(i)) ^ 2 + (part.GetY(i + 1) - part.GetY(i)) ^ 2)
            If dSeg >= dHalf OrElse i = part.GetPointCount() - 2 Then
                Dim t As Double = If(dSeg > 0, Math.Min(dHalf / dSeg, 1), 0)
                AddVertexKeepingZM(pt, part.GetX(i) + t * (part.GetX(i + 1) - part.GetX(i)), part.GetY(i) + t * (part.GetY(i + 1) - part.GetY(i)),
                                   part.GetZ(i) + t * (part.GetZ(i + 1) - part.GetZ(i)), part.GetM(i) + t * (part.GetM(i + 1) - part.GetM(i)), bZ, bM)
                Return Tuple.Create(pt, 0, PolylinesToPointsAngle(part, i, i + 1))
            End If
            dHalf -= dSeg
        Next
        AddVertexKeepingZM(pt, part, 0, bZ, bM)
        Return Tuple.Create(pt, 0, 0.0)
    End Function

    ''' <summary>
    ''' Direction from vertex i to vertex j in degrees counter-clockwise from east, 0 to 360.
    ''' </summary>
    Private Function PolylinesToPointsAngle(ByVal part As Geometry, ByVal i As Integer, ByVal j As Integer) As Double
        Dim a As Double = Math.Atan2(part.GetY(j) - part.GetY(i), part.GetX(j) - part.GetX(i)) * 180 / Math.PI
        Return If(a < 0, a + 360, a)
    End Function

    ''' <summary>
    ''' Index of the output field sName, added with type eType when the input has none of that name.
    ''' </summary>
    Private Function PolylinesToPointsField(ByVal hOut As DatasetHandle, ByVal sName As String, ByVal eType As FieldType) As Integer
        Dim i As Integer = hOut.ActiveLayer.FindFieldIndex(sName, 1)
        If i >= 0 Then Return i
        hOut.ActiveLayer.CreateField(New FieldDefn(sName, eType), 1)
        Return hOut.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
    End Function

    ''' <summary>
    ''' Index of an optional field of PointsToLines: -1 for "" or the wizard's "none" item (58030),
    ''' -2 when the name is not a field of the layer.
    ''' </summary>
    Private Function PointsToLinesField(ByVal lyr As Layer, ByVal sName As String) As Integer
        If String.IsNullOrWhiteSpace(sName) OrElse sName = StringDecoder.Decode(58030) Then Return -1
        Dim i As Integer = lyr.FindFieldIndex(sName.Trim(), 0)
        Return If(i < 0, -2, i)
    End Function

    ''' <summary>
    ''' Writes, for each input feature with a geometry, the geometries convert makes of it (given
    ''' whether Z and M are kept), each with the feature's attributes, to a new output of the base
    ''' type eBase (ConvertEachFeatureByRecord). Z and M are kept when asked and the input layer has
    ''' them. Nothing when the output cannot be made.
    ''' </summary>
    Friend Function ConvertEachFeature(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String, ByVal eBase As wkbGeometryType,
                                        ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean,
                                        ByVal convert As Func(Of Geometry, Boolean, Boolean, List(Of Geometry))) As DatasetHandle
        Dim lyr As Layer = ipInDst.ActiveLayer
        Dim bZ As Boolean = bKeepZ AndAlso Ogr.GT_HasZ(lyr.GetGeomType()) <> 0
        Dim bM As Boolean = bKeepM AndAlso Ogr.GT_HasM(lyr.GetGeomType()) <> 0
        Return ConvertEachFeatureByRecord(ipInDst, sOutFName, Ogr.GT_SetModifier(eBase, If(bZ, 1, 0), If(bM, 1, 0)),
                                          Function(f) convert(f.GetGeometryRef(), bZ, bM))
    End Function

    ''' <summary>
    ''' The line strings of a polyline: itself, or the parts of a multi-line; none for Nothing.
    ''' </summary>
    Private Function LineParts(ByVal g As Geometry) As List(Of Geometry)
        Dim parts As New List(Of Geometry)
        If g Is Nothing Then Return parts
        If g.GetGeometryCount() = 0 Then
            parts.Add(g)
        Else
            For i As Integer = 0 To g.GetGeometryCount() - 1
                parts.Add(g.GetGeometryRef(i))
            Next
        End If
        Return parts
    End Function

    Private Function NewGeometryKeepingZM(ByVal eBase As wkbGeometryType, ByVal bZ As Boolean, ByVal bM As Boolean) As Geometry
        Return New Geometry(Ogr.GT_SetModifier(eBase, If(bZ, 1, 0), If(bM, 1, 0)))
    End Function

    ''' <summary>
    ''' Adds vertex i of src to target, with its Z and M when kept.
    ''' </summary>
    Private Sub AddVertexKeepingZM(ByVal target As Geometry, ByVal src As Geometry, ByVal i As Integer, ByVal bZ As Boolean, ByVal bM As Boolean)
        AddVertexKeepingZM(target, src.GetX(i), src.GetY(i), src.GetZ(i), src.GetM(i), bZ, bM)
    End Sub

    ''' <summary>
    ''' Adds the vertex (x, y) to target, with z and m only when kept, so target keeps its dimension.
    ''' </summary>
    Private Sub AddVertexKeepingZM(ByVal target As Geometry, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal m As Double,
                                   ByVal bZ As Boolean, ByVal bM As Boolean)
        If bZ AndAlso bM Then
            target.AddPointZM(x, y, z, m)
        ElseIf bZ Then
            target.AddPoint(x, y, z)
        ElseIf bM Then
            target.AddPointM(x, y, m)
        Else
            target.AddPoint_2D(x, y)
        End If
    End Sub

End Module
End Namespace
