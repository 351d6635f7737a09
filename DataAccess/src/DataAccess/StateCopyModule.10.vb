Option Strict On

Imports OSGeo.OGR

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.10.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Scales the geometries about the origin given or taken from ETRefData (may be Nothing): the
    ''' first point of the reference layer, when one is given, stands over dOriginX, dOriginY.
    ''' </summary>
    Public Function ScaleShapes(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                ByVal dScaleFactorX As Double, ByVal dScaleFactorY As Double,
                                ByVal ETRefData As DatasetHandle, ByVal dOriginX As Double, ByVal dOriginY As Double) As DatasetHandle
        If Not AffineShapesOrigin(ETRefData, dOriginX, dOriginY) Then Return Nothing
        ' x' = ox + sx (x - ox), y' = oy + sy (y - oy)
        Return AffineShapesCopy(ETInData, sOutFName, New AffineParameters(dScaleFactorX, 0, dOriginX * (1 - dScaleFactorX),
                                                                          0, dScaleFactorY, dOriginY * (1 - dScaleFactorY),
                                                                          0, 0, 1))
    End Function

    ''' <summary>
    ''' Rotates the geometries by dRotationAngle degrees, counter-clockwise, about the origin given or
    ''' taken from ETRefData (may be Nothing), as ScaleShapes.
    ''' </summary>
    Public Function RotateShapes(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                 ByVal dRotationAngle As Double, ByVal ETRefData As DatasetHandle,
                                 ByVal dOriginX As Double, ByVal dOriginY As Double) As DatasetHandle
        If Not AffineShapesOrigin(ETRefData, dOriginX, dOriginY) Then Return Nothing
        Dim c As Double = Math.Cos(dRotationAngle * Math.PI / 180)
        Dim s As Double = Math.Sin(dRotationAngle * Math.PI / 180)
        Return AffineShapesCopy(ETInData, sOutFName, New AffineParameters(c, -s, dOriginX - c * dOriginX + s * dOriginY,
                                                                          s, c, dOriginY - s * dOriginX - c * dOriginY,
                                                                          0, 0, 1))
    End Function

    ''' <summary>
    ''' Copies the features sorted by field (field -> direction), numbering them in field sSortShapesID.
    ''' The fields sort in the dictionary's order; a direction "Descending" (any case) sorts that field
    ''' downwards, any other upwards. Numeric fields sort by value, others as text; empty values first.
    ''' Features of equal keys keep their input order. An existing field sSortShapesID is reused.
    ''' </summary>
    Public Function SortShapes(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                               ByVal sortFields As Dictionary(Of String, String), ByVal sSortShapesID As String) As DatasetHandle
        Dim oLayer As Layer = ETInData.ActiveLayer
        Dim oDefn As FeatureDefn = oLayer.GetLayerDefn()
        Dim keys As New List(Of KeyValuePair(Of Integer, Boolean))
        For Each kv As KeyValuePair(Of String, String) In sortFields
            Dim i As Integer = oDefn.GetFieldIndex(kv.Key)
            If i < 0 Then Return Nothing
            keys.Add(New KeyValuePair(Of Integer, Boolean)(i, String.Equals(kv.Value, "Descending", StringComparison.OrdinalIgnoreCase)))
        Next

        Dim rows As New List(Of Feature)
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            rows.Add(f)
            f = oLayer.GetNextFeature()
        End While
        Dim ordered As IOrderedEnumerable(Of Feature) = rows.OrderBy(Function(r) 0)
        For Each k As KeyValuePair(Of Integer, Boolean) In keys
            Dim iField As Integer = k.Key
            If k.Value Then
                ordered = ordered.ThenByDescending(Function(r) SortShapesKey(r, iField), Comparer(Of IComparable).Default)
            Else
                ordered = ordered.ThenBy(Function(r) SortShapesKey(r, iField), Comparer(Of IComparable).Default)
            End If
        Next

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, oLayer.GetGeomType(), oLayer.GetSpatialRef())
        If oOut IsNot Nothing Then
            oOut.CopyFields(ETInData)
            Dim oOutDefn As FeatureDefn = oOut.ActiveLayer.GetLayerDefn()
            Dim iID As Integer = AttributeTransferTool.OutputFieldIndex(oOutDefn, sSortShapesID)
            If iID < 0 Then
                oOut.ActiveLayer.CreateField(New FieldDefn(sSortShapesID, FieldType.OFTInteger), 1)
                iID = oOut.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
            End If
            Dim n As Integer = 0
            For Each r As Feature In ordered
                n += 1
                Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                    DatasetHandle.CopyAttributes(r, fOut)
                    fOut.SetGeometry(r.GetGeometryRef())
                    fOut.SetField(iID, n)
                    oOut.ActiveLayer.CreateFeature(fOut)
                End Using
            Next
        End If
        For Each r As Feature In rows
            r.Dispose()
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' The sort key of one field of a feature: Nothing when empty, a Double for numeric fields, else
    ''' the text (compared by the current culture).
    ''' </summary>
    Private Function SortShapesKey(ByVal f As Feature, ByVal iField As Integer) As IComparable
        If Not f.IsFieldSetAndNotNull(iField) Then Return Nothing
        Select Case f.GetFieldType(iField)
            Case FieldType.OFTInteger, FieldType.OFTInteger64, FieldType.OFTReal
                Return f.GetFieldAsDouble(iField)
            Case Else
                Return f.GetFieldAsString(iField)
        End Select
    End Function

    ''' <summary>
    ''' The origin of a scale or rotation: the first point of the reference layer when there is one
    ''' (False when it holds no point), else the origin given.
    ''' </summary>
    Private Function AffineShapesOrigin(ByVal ETRefData As DatasetHandle, ByRef dOriginX As Double, ByRef dOriginY As Double) As Boolean
        If ETRefData Is Nothing Then Return True
        ETRefData.ActiveLayer.ResetReading()
        Dim f As Feature = ETRefData.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            While g IsNot Nothing AndAlso g.GetGeometryCount() > 0
                g = g.GetGeometryRef(0)
            End While
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                dOriginX = g.GetX(0)
                dOriginY = g.GetY(0)
                f.Dispose()
                Return True
            End If
            f.Dispose()
            f = ETRefData.ActiveLayer.GetNextFeature()
        End While
        Return False
    End Function

    ''' <summary>
    ''' Writes every feature of the input, with its attributes, its geometry mapped by the affine
    ''' matrix (x' = M11 x + M12 y + M13, y' = M21 x + M22 y + M23; Z and M kept).
    ''' </summary>
    Private Function AffineShapesCopy(ByVal ETInData As DatasetHandle, ByVal sOutFName As String, ByVal t As AffineParameters) As DatasetHandle
        Return CopyWithGeometryChange(ETInData, sOutFName, ETInData.ActiveLayer.GetGeomType(), ETInData.ActiveLayer.GetSpatialRef(),
            Function(g)
                AffineShapesVertices(g, t)
                Return g
            End Function)
    End Function

    Private Sub AffineShapesVertices(ByVal g As Geometry, ByVal t As AffineParameters)
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                AffineShapesVertices(g.GetGeometryRef(i), t)
            Next
            Return
        End If
        For i As Integer = 0 To g.GetPointCount() - 1
            Dim x As Double = g.GetX(i), y As Double = g.GetY(i)
            g.SetPoint_2D(i, t.M11 * x + t.M12 * y + t.M13, t.M21 * x + t.M22 * y + t.M23)
        Next
    End Sub

End Module
End Namespace
