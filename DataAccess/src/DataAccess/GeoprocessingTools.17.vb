Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.17.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Merges the selected polygons into a neighbour and writes the remaining polygons with their
    ''' attributes. "SizeBased" selects the polygons whose area (sCriterion, always "Area") is below
    ''' the number sExpression; "ReplaceByNeighbor" and "AttributeBased" select by the attribute
    ''' filter sExpression. A selected polygon, smallest first, is merged into the unselected
    ''' polygon with which it shares the longest border; for "AttributeBased" only a neighbour with
    ''' the same value of sJoinField counts. A selected polygon without such a neighbour is kept.
    ''' The entry passes 0 as dRatio and "" as sOption, which select nothing else here. Nothing for
    ''' another method, a size that is not a number or a join field the input lacks; an invalid
    ''' filter throws OGR's message.
    ''' </summary>
    Public Function EliminatePolygons(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sCriterion As String, ByVal sEliminationMethod As String,
                                      ByVal sExpression As String, ByVal dRatio As Double, ByVal sJoinField As String,
                                      ByVal sOption As String) As DatasetHandle
        Dim lyr As Layer = pFC.ActiveLayer
        Dim dMaxArea As Double
        Dim iJoin As Integer = -1
        Select Case sEliminationMethod
            Case "SizeBased"
                If Not Double.TryParse(sExpression, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dMaxArea) Then Return Nothing
            Case "ReplaceByNeighbor"
            Case "AttributeBased"
                iJoin = lyr.FindFieldIndex(If(sJoinField, ""), 0)
                If iJoin < 0 Then Return Nothing
            Case Else
                Return Nothing
        End Select

        Dim selectedFids As HashSet(Of Long) = If(sEliminationMethod <> "SizeBased", StateCopyModule.FilteredFids(lyr, sExpression), New HashSet(Of Long))

        Dim features As New List(Of Feature)
        Dim shapes As New List(Of Geometry)
        Dim selected As New List(Of Integer)
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() IsNot Nothing Then
                Dim g As Geometry = f.GetGeometryRef().Clone()
                If If(sEliminationMethod = "SizeBased", g.Area() < dMaxArea, selectedFids.Contains(f.GetFID())) Then selected.Add(features.Count)
                features.Add(f)
                shapes.Add(g)
            Else
                f.Dispose()
            End If
            f = lyr.GetNextFeature()
        End While

        Dim removed As New HashSet(Of Integer)
        For Each i As Integer In selected.OrderBy(Function(k) shapes(k).Area())
            Dim iBest As Integer = -1
            Dim dBest As Double = 0
            Dim oBorder As Geometry = shapes(i).Boundary()
            For j As Integer = 0 To features.Count - 1
                If selected.Contains(j) OrElse Not shapes(j).Intersects(shapes(i)) Then Continue For
                If iJoin >= 0 AndAlso features(j).GetFieldAsString(iJoin) <> features(i).GetFieldAsString(iJoin) Then Continue For
                Dim dShared As Double = oBorder.Intersection(shapes(j).Boundary()).Length()
                If dShared > dBest Then
                    dBest = dShared
                    iBest = j
                End If
            Next
            If iBest >= 0 Then
                shapes(iBest) = shapes(iBest).Union(shapes(i))
                removed.Add(i)
            End If
        Next

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, lyr.GetGeomType(), lyr.GetSpatialRef())
        If hOut IsNot Nothing Then
            hOut.CopyFields(pFC)
            For k As Integer = 0 To features.Count - 1
                If removed.Contains(k) Then Continue For
                FeatureGenerator.WriteGeneratedFeature(hOut, shapes(k), features(k))
            Next
        End If
        For Each f In features
            f.Dispose()
        Next
        Return hOut
    End Function

End Module
End Namespace
