Option Strict On

Imports OSGeo.OGR

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.24.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Splits each polygon into a fixed or field-given number of parts, copying the listed fields.
    ''' The parts are strips of equal area across the longer side of the polygon's extent. The count
    ''' comes from the field sNumberSubdivisionsField when one is named (the wizard then sends 0 as
    ''' the count), else from iNumberSubdivisions; a polygon whose count is below 2 is written whole.
    ''' Nothing when the named field is not in the input, or when no field is named and the count is
    ''' below 1.
    ''' </summary>
    Public Function SubdividePolygons(ByVal eInLayer As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sNumberSubdivisionsField As String, ByVal iNumberSubdivisions As Integer,
                                      ByVal lstFieldsToProp As List(Of String)) As DatasetHandle
        Dim iCountField As Integer = -1
        If Not String.IsNullOrEmpty(sNumberSubdivisionsField) Then
            iCountField = eInLayer.ActiveLayer.GetLayerDefn().GetFieldIndex(sNumberSubdivisionsField)
            If iCountField < 0 Then Return Nothing
        ElseIf iNumberSubdivisions < 1 Then
            Return Nothing
        End If

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eInLayer.ActiveLayer.GetGeomType(), eInLayer.ActiveLayer.GetSpatialRef())
        If oOutDS Is Nothing Then Return Nothing
        AttributeTransferTool.AddListedFields(oOutDS, eInLayer, lstFieldsToProp)
        eInLayer.ActiveLayer.ResetReading()
        Dim f As Feature = eInLayer.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Dim n As Integer = If(iCountField < 0, iNumberSubdivisions, f.GetFieldAsInteger(iCountField))
                For Each oPart As Geometry In SubdividePolygonStrips(g, n)
                    Using oOut As New Feature(oOutDS.ActiveLayer.GetLayerDefn())
                        oOut.SetGeometry(oPart)
                        AttributeTransferTool.CopyListedFields(f, oOut, lstFieldsToProp)
                        oOutDS.ActiveLayer.CreateFeature(oOut)
                    End Using
                    oPart.Dispose()
                Next
            End If
            f.Dispose()
            f = eInLayer.ActiveLayer.GetNextFeature()
        End While
        Return oOutDS
    End Function

    ''' <summary>
    ''' The polygon cut into n strips of equal area by n-1 lines across the longer side of its
    ''' extent, in order along that side; each cut is found by bisection on the area before it.
    ''' </summary>
    Private Function SubdividePolygonStrips(ByVal g As Geometry, ByVal n As Integer) As List(Of Geometry)
        Dim oParts As New List(Of Geometry)
        If n < 2 Then
            oParts.Add(g.Clone())
            Return oParts
        End If
        Dim e As New OSGeo.OGR.Envelope()
        g.GetEnvelope(e)
        Dim bAlongX As Boolean = e.MaxX - e.MinX >= e.MaxY - e.MinY
        Dim dLow As Double = If(bAlongX, e.MinX, e.MinY)
        Dim dHigh As Double = If(bAlongX, e.MaxX, e.MaxY)
        Dim dArea As Double = g.Area()
        Dim dStart As Double = dLow
        For k As Integer = 1 To n
            Dim dEnd As Double = dHigh
            If k < n Then
                Dim dTarget As Double = dArea * k / n
                Dim a As Double = dStart, b As Double = dHigh
                For i As Integer = 1 To 60
                    dEnd = (a + b) / 2
                    Using oBox As Geometry = SubdividePolygonsBox(e, bAlongX, dLow, dEnd), oBefore As Geometry = g.Intersection(oBox)
                        If oBefore.Area() < dTarget Then a = dEnd Else b = dEnd
                    End Using
                Next
            End If
            Using oBox As Geometry = SubdividePolygonsBox(e, bAlongX, dStart, dEnd)
                oParts.Add(g.Intersection(oBox))
            End Using
            dStart = dEnd
        Next
        Return oParts
    End Function

    ''' <summary>
    ''' The rectangle from d1 to d2 along the cutting axis, reaching past the extent e across it.
    ''' </summary>
    Private Function SubdividePolygonsBox(ByVal e As OSGeo.OGR.Envelope, ByVal bAlongX As Boolean, ByVal d1 As Double, ByVal d2 As Double) As Geometry
        Dim dMargin As Double = Math.Max(e.MaxX - e.MinX, e.MaxY - e.MinY) + 1
        Dim c1 As Double = If(bAlongX, e.MinY, e.MinX) - dMargin
        Dim c2 As Double = If(bAlongX, e.MaxY, e.MaxX) + dMargin
        Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
        For Each p As Double() In {New Double() {d1, c1}, New Double() {d2, c1}, New Double() {d2, c2}, New Double() {d1, c2}, New Double() {d1, c1}}
            If bAlongX Then oRing.AddPoint_2D(p(0), p(1)) Else oRing.AddPoint_2D(p(1), p(0))
        Next
        Dim oBox As New Geometry(wkbGeometryType.wkbPolygon)
        oBox.AddGeometryDirectly(oRing)
        Return oBox
    End Function

End Module
End Namespace
