Option Strict On

Imports OSGeo.OGR

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.18.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Copies the features with AREA, PERIMETER (of every ring) and COMPACT (4 pi AREA / PERIMETER^2:
    ''' 1 for a circle); with bCalculateDepth DEPTH, the greatest distance from a point inside to the
    ''' boundary (the radius of GeometryTools.InscribedCircleOf); with bCalculateFract FRACTAL, the
    ''' fractal dimension 2 ln(PERIMETER / 4) / ln(AREA) (left empty for an AREA up to 1). Values are
    ''' rounded to iPrecision decimals; features without a polygon shape get none.
    ''' </summary>
    Public Function General_PolygonCharacteristics(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                                   ByVal bCalculateDepth As Boolean, ByVal bCalculateFract As Boolean,
                                                   ByVal iPrecision As Integer) As DatasetHandle
        Dim lyr As Layer = ogDSInVect.ActiveLayer
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, lyr.GetGeomType(), lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(ogDSInVect)
        Dim iFirst As Integer = hOut.ActiveLayer.GetLayerDefn().GetFieldCount()
        Dim names As New List(Of String) From {"AREA", "PERIMETER", "COMPACT"}
        If bCalculateDepth Then names.Add("DEPTH")
        If bCalculateFract Then names.Add("FRACTAL")
        For Each sName As String In names
            hOut.ActiveLayer.CreateField(New FieldDefn(sName, FieldType.OFTReal), 1)
        Next
        Dim iDigits As Integer = Math.Max(0, Math.Min(15, iPrecision))
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, o)
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing Then o.SetGeometry(g)
                If g IsNot Nothing AndAlso Not g.IsEmpty() AndAlso g.GetDimension() = 2 Then
                    Dim dArea As Double = g.Area()
                    Dim dPerimeter As Double = g.Boundary().Length()
                    Dim values As New List(Of Double) From {dArea, dPerimeter, If(dPerimeter > 0, 4 * Math.PI * dArea / (dPerimeter * dPerimeter), 0)}
                    If bCalculateDepth Then
                        Dim c As Double() = GeometryTools.InscribedCircleOf(g)
                        values.Add(If(c Is Nothing, Double.NaN, c(2)))
                    End If
                    If bCalculateFract Then values.Add(If(dArea > 1 AndAlso dPerimeter > 0, 2 * Math.Log(dPerimeter / 4) / Math.Log(dArea), Double.NaN))
                    For i As Integer = 0 To values.Count - 1
                        If Not Double.IsNaN(values(i)) Then o.SetField(iFirst + i, Math.Round(values(i), iDigits))
                    Next
                End If
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' Copies the features (StateCopyModule.CopyWithGeometryChange) with every hole (interior ring)
    ''' whose area is below dAreaTol removed.
    ''' sOption (the entry passes "") is not used.
    ''' </summary>
    Public Function General_FillPolygonHoles(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dAreaTol As Double, ByVal sOption As String) As DatasetHandle
        Return StateCopyModule.CopyWithGeometryChange(ogDSInVect, sOutFName, ogDSInVect.ActiveLayer.GetGeomType(), ogDSInVect.ActiveLayer.GetSpatialRef(),
            Function(g)
                FillHoles(g, dAreaTol)
                Return g
            End Function)
    End Function

    Private Sub FillHoles(ByVal g As Geometry, ByVal dAreaTol As Double)
        If Ogr.GT_Flatten(g.GetGeometryType()) = wkbGeometryType.wkbPolygon Then
            For k As Integer = g.GetGeometryCount() - 1 To 1 Step -1
                If g.GetGeometryRef(k).Area() < dAreaTol Then g.RemoveGeometry(k)
            Next
        ElseIf g.GetDimension() = 2 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                FillHoles(g.GetGeometryRef(i), dAreaTol)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dissolves the polygons that share the values of the fields sDissolveFields lists ("A,B," as
    ''' the wizard joins them; none puts all into one) with StateCopyModule.BufferFeatures at
    ''' distance 0. sStatisticsFields lists field and rule in turn ("P,rule,Q,rule,"; the rules of
    ''' StateCopyModule.BufferStatisticName). bCreateMultipart keeps the parts of a group as one
    ''' feature.
    ''' </summary>
    Public Function General_DissolvePolygons(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sDissolveFields As String, ByVal sStatisticsFields As String,
                                             ByVal bCreateMultipart As Boolean) As DatasetHandle
        Dim rules As Dictionary(Of String, String) = UpdateRuleParser.FieldsListToDictionary(ogDSInVect, sStatisticsFields, ",")
        Dim sStatistics As String = String.Join(StringDecoder.Decode(5274), rules.Select(Function(r) r.Key & StringDecoder.Decode(7802) & r.Value))
        Return StateCopyModule.BufferFeatures(ogDSInVect, sOutFName, 0, "", True, sDissolveFields, sStatistics, bCreateMultipart)
    End Function

End Module
End Namespace
