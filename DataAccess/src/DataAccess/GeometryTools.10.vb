Option Strict On

Imports System.Globalization
Imports OSGeo.OGR

' Workers of GeometryTools that the entry points of AlneRix/CYVOVOOutRun.10.vb call.
' Directions: the wizards name the direction type (where 0 lies and which way angles turn) and the
' unit in their own words; CogoDirectionFrame and CogoUnit read all of them. Inside the workers a
' direction is an azimuth in degrees, 0 at north, clockwise.

Namespace DataAccess
Partial Module GeometryTools

    ''' <summary>
    ''' Computes the distance and direction of each segment, optionally with end coordinates and Z.
    ''' One line feature per segment, with the line's attributes and DISTANCE, DIRECTION (a number,
    ''' or text for DMS and quadrant bearings), and on request X_START, Y_START, X_END, Y_END
    ''' (bCoords) and Z_START, Z_END, M_START, M_END (bZattrib). Lengths, coordinates, Z and M are rounded
    ''' to iLinearPrecision decimals, directions (the seconds of DMS) to iAngularPrecision.
    ''' </summary>
    Public Function CogoInverse(ByVal ETInData As DatasetHandle, ByVal sOutFName As String, ByVal bCoords As Boolean,
                                ByVal bZattrib As Boolean, ByVal sDirType As String, ByVal sDirUnits As String,
                                ByVal iLinearPrecision As Integer, ByVal iAngularPrecision As Integer) As DatasetHandle
        Dim dZero As Double, bClockwise As Boolean
        Dim dUnit As Double = CogoUnit(sDirUnits)
        If Not CogoDirectionFrame(sDirType, dZero, bClockwise) OrElse Double.IsNaN(dUnit) Then Return Nothing
        Dim iLin As Integer = Math.Max(0, Math.Min(15, iLinearPrecision))
        Dim iAng As Integer = Math.Max(0, Math.Min(15, iAngularPrecision))

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, ETInData.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(ETInData)
        Dim iDist As Integer = CogoField(oOut, "DISTANCE", FieldType.OFTReal, iLin)
        Dim iDir As Integer = CogoField(oOut, "DIRECTION", If(dUnit > 0, FieldType.OFTReal, FieldType.OFTString), iAng)
        Dim names As New List(Of String)
        If bCoords Then names.AddRange({"X_START", "Y_START", "X_END", "Y_END"})
        If bZattrib Then names.AddRange({"Z_START", "Z_END", "M_START", "M_END"})
        Dim extra As Integer() = names.Select(Function(s) CogoField(oOut, s, FieldType.OFTReal, iLin)).ToArray()

        For Each f As Feature In FeatureGenerator.InPolygonFeatures(ETInData)
            For Each part As List(Of Double()) In LineToolParts(f.GetGeometryRef())
                For i As Integer = 0 To part.Count - 2
                    Dim a As Double() = part(i), b As Double() = part(i + 1)
                    Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                        DatasetHandle.CopyAttributes(f, fOut)
                        Dim dx As Double = b(0) - a(0), dy As Double = b(1) - a(1)
                        fOut.SetField(iDist, Math.Round(Math.Sqrt(dx * dx + dy * dy), iLin))
                        Dim dAz As Double = Math.Atan2(dx, dy) * 180 / Math.PI
                        If dUnit > 0 Then
                            fOut.SetField(iDir, Math.Round(CogoFromAzimuth(dAz, dZero, bClockwise) / dUnit, iAng))
                        ElseIf dUnit = 0 Then
                            fOut.SetField(iDir, CogoDms(CogoFromAzimuth(dAz, dZero, bClockwise), iAng))
                        Else
                            fOut.SetField(iDir, CogoQuadrantBearing(dAz, iAng))
                        End If
                        Dim values As New List(Of Double)
                        If bCoords Then values.AddRange({a(0), a(1), b(0), b(1)})
                        If bZattrib Then values.AddRange({a(2), b(2), a(3), b(3)})
                        For k As Integer = 0 To extra.Length - 1
                            fOut.SetField(extra(k), Math.Round(values(k), iLin))
                        Next
                        Dim oLine As New Geometry(wkbGeometryType.wkbLineString)
                        oLine.AddPoint_2D(a(0), a(1))
                        oLine.AddPoint_2D(b(0), b(1))
                        fOut.SetGeometryDirectly(oLine)
                        oOut.ActiveLayer.CreateFeature(fOut)
                    End Using
                Next
            Next
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Places points at dAlong along each line, offset dOffset to sSide. dAlong is the share of the
    ''' line's length (0 its first vertex, 1 its last, as the wizard asks); sSide "Left" or "Right"
    ''' (of the line's direction) moves the point dOffset square to the line, any other leaves it on
    ''' the line. Each point keeps its line's attributes.
    ''' </summary>
    Public Function PointsAlongPolylines(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                         ByVal dAlong As Double, ByVal sSide As String, ByVal dOffset As Double) As DatasetHandle
        Dim iSide As Integer = LineToolSide(sSide)
        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, ETInData.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(ETInData)
        For Each f As Feature In FeatureGenerator.InPolygonFeatures(ETInData)
            Dim parts As List(Of List(Of Double())) = LineToolParts(f.GetGeometryRef())
            Dim p As Double() = StationAlongLine(parts, dAlong * LineToolLength(parts))
            If p Is Nothing Then Continue For
            Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, fOut)
                ' The left of (ux, uy) is (-uy, ux).
                Dim oPoint As New Geometry(wkbGeometryType.wkbPoint)
                oPoint.AddPoint_2D(p(0) - iSide * dOffset * p(3), p(1) + iSide * dOffset * p(2))
                fOut.SetGeometryDirectly(oPoint)
                oOut.ActiveLayer.CreateFeature(fOut)
            End Using
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Draws perpendicular station lines every dStationDistance on sSide, of fixed or field length.
    ''' Stations lie at 0, d, 2d ... along each line (STATION holds the distance, with the line's
    ''' attributes). A station line runs square to the line to its "Left" or "Right", or across it
    ''' (any other side, half on each). sLengthFrom "Unlimit" makes it as long as the diagonal of
    ''' the layer's extent on each side, "BBOX" the same cut at the extent's box, any other dLength.
    ''' </summary>
    Public Function CreateStationLines(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dStationDistance As Double, ByVal sSide As String,
                                       ByVal sLengthFrom As String, ByVal dLength As Double) As DatasetHandle
        Dim iSide As Integer = LineToolSide(sSide)
        Dim oBox As Geometry = Nothing
        Dim dReach As Double = If(iSide = 0, dLength / 2, dLength)
        Dim sFrom As String = If(sLengthFrom, "").Trim()
        If sFrom.Equals("BBOX", StringComparison.OrdinalIgnoreCase) OrElse sFrom.Equals("Unlimit", StringComparison.OrdinalIgnoreCase) Then
            Dim e As Envelope = ETInData.GetExtent()
            dReach = Math.Sqrt((e.MaxX - e.MinX) ^ 2 + (e.MaxY - e.MinY) ^ 2)
            If sFrom.Equals("BBOX", StringComparison.OrdinalIgnoreCase) Then
                oBox = Geometry.CreateFromWkt(String.Format(CultureInfo.InvariantCulture, "POLYGON (({0} {2},{1} {2},{1} {3},{0} {3},{0} {2}))", e.MinX, e.MaxX, e.MinY, e.MaxY))
            End If
        End If
        If dStationDistance <= 0 OrElse dReach <= 0 Then Return Nothing

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, ETInData.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(ETInData)
        Dim iStation As Integer = CogoField(oOut, "STATION", FieldType.OFTReal, -1)
        For Each f As Feature In FeatureGenerator.InPolygonFeatures(ETInData)
            Dim parts As List(Of List(Of Double())) = LineToolParts(f.GetGeometryRef())
            Dim dTotal As Double = LineToolLength(parts)
            Dim n As Integer = 0
            While n * dStationDistance <= dTotal * (1 + 0.000000001)
                Dim s As Double = n * dStationDistance
                n += 1
                Dim p As Double() = StationAlongLine(parts, s)
                If p Is Nothing Then Exit While
                ' Left of (ux, uy) is (-uy, ux). A line to one side starts at the station, one
                ' across runs from its left end to its right end.
                Dim oLine As New Geometry(wkbGeometryType.wkbLineString)
                If iSide = 0 Then
                    oLine.AddPoint_2D(p(0) - dReach * p(3), p(1) + dReach * p(2))
                    oLine.AddPoint_2D(p(0) + dReach * p(3), p(1) - dReach * p(2))
                Else
                    oLine.AddPoint_2D(p(0), p(1))
                    oLine.AddPoint_2D(p(0) - iSide * dReach * p(3), p(1) + iSide * dReach * p(2))
                End If
                If oBox IsNot Nothing Then
                    Dim oCut As Geometry = oLine.Intersection(oBox)
                    oLine.Dispose()
                    oLine = oCut
                    If oLine Is Nothing OrElse oLine.Length() <= 0 Then Continue While
                End If
                Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                    DatasetHandle.CopyAttributes(f, fOut)
                    fOut.SetField(iStation, s)
                    fOut.SetGeometryDirectly(oLine)
                    oOut.ActiveLayer.CreateFeature(fOut)
                End Using
            End While
        Next
        If oBox IsNot Nothing Then oBox.Dispose()
        Return oOut
    End Function

    ''' <summary>
    ''' Builds a pie segment at each point from its distance, direction and angle fields: a sector of
    ''' radius sDistField centred on the direction sDirField (type sDirType, unit sDirUnits) and
    ''' opening sAngleField wide (same unit; 360 or more gives a circle). Points with an empty
    ''' field, a radius or opening not above 0 are left out; the rest keep their attributes.
    ''' </summary>
    Public Function PointsToPieSegments(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                        ByVal sDistField As String, ByVal sDirField As String,
                                        ByVal sAngleField As String, ByVal sDirType As String,
                                        ByVal sDirUnits As String) As DatasetHandle
        Return PointDirectionTool(ETInData, sOutFName, sDistField, sDirField, sAngleField, sDirType, sDirUnits, wkbGeometryType.wkbPolygon,
            Function(x, y, r, az, w)
                If r <= 0 OrElse w <= 0 Then Return Nothing
                Dim bCircle As Boolean = w >= 360
                If bCircle Then w = 360
                Dim n As Integer = CInt(Math.Ceiling(w))
                Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
                If Not bCircle Then oRing.AddPoint_2D(x, y)
                For i As Integer = 0 To n
                    Dim a As Double = (az - w / 2 + w * i / n) * Math.PI / 180
                    oRing.AddPoint_2D(x + r * Math.Sin(a), y + r * Math.Cos(a))
                Next
                oRing.CloseRings()
                Dim oPie As New Geometry(wkbGeometryType.wkbPolygon)
                oPie.AddGeometryDirectly(oRing)
                Return oPie
            End Function)
    End Function

    ''' <summary>
    ''' Draws a line from each point along the direction for the distance in its fields (direction of
    ''' type sDirType in unit sDirUnits). Points with an empty field are left out; lines keep their
    ''' point's attributes.
    ''' </summary>
    Public Function LinesFromPointDirDist(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                          ByVal sDistField As String, ByVal sDirField As String,
                                          ByVal sDirType As String, ByVal sDirUnits As String) As DatasetHandle
        Return PointDirectionTool(ETInData, sOutFName, sDistField, sDirField, Nothing, sDirType, sDirUnits, wkbGeometryType.wkbLineString,
            Function(x, y, r, az, w)
                Dim oLine As New Geometry(wkbGeometryType.wkbLineString)
                oLine.AddPoint_2D(x, y)
                oLine.AddPoint_2D(x + r * Math.Sin(az * Math.PI / 180), y + r * Math.Cos(az * Math.PI / 180))
                Return oLine
            End Function)
    End Function

    ''' <summary>
    ''' The point-to-shape workers: reads the distance, direction (as an azimuth) and, when
    ''' sAngleField is given, the angle (in degrees) of each point and writes the shape fShape makes
    ''' of x, y, distance, azimuth and angle (Nothing leaves the point out). Nothing when a field is
    ''' missing or the direction type or unit is unknown.
    ''' </summary>
    Private Function PointDirectionTool(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                        ByVal sDistField As String, ByVal sDirField As String, ByVal sAngleField As String,
                                        ByVal sDirType As String, ByVal sDirUnits As String, ByVal eType As wkbGeometryType,
                                        ByVal fShape As Func(Of Double, Double, Double, Double, Double, Geometry)) As DatasetHandle
        Dim dZero As Double, bClockwise As Boolean
        Dim dUnit As Double = CogoUnit(sDirUnits)
        If Not CogoDirectionFrame(sDirType, dZero, bClockwise) OrElse Double.IsNaN(dUnit) OrElse dUnit < 0 Then Return Nothing
        Dim oDefn As FeatureDefn = ETInData.ActiveLayer.GetLayerDefn()
        Dim fields As New List(Of String) From {sDistField, sDirField}
        If sAngleField IsNot Nothing Then fields.Add(sAngleField)
        If fields.Any(Function(s) s Is Nothing OrElse oDefn.GetFieldIndex(s) < 0) Then Return Nothing

        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eType, ETInData.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(ETInData)
        For Each f As Feature In FeatureGenerator.InPolygonFeatures(ETInData)
            Dim g As Geometry = f.GetGeometryRef()
            While g IsNot Nothing AndAlso g.GetGeometryCount() > 0
                g = g.GetGeometryRef(0)
            End While
            If g Is Nothing OrElse g.IsEmpty() OrElse fields.Any(Function(s) Not f.IsFieldSetAndNotNull(s)) Then Continue For
            Dim dDist As Double = f.GetFieldAsDouble(sDistField)
            Dim dDir As Double = CogoAngleValue(f.GetFieldAsString(sDirField), dUnit)
            Dim dAngle As Double = If(sAngleField Is Nothing, 0, CogoAngleValue(f.GetFieldAsString(sAngleField), dUnit))
            If Double.IsNaN(dDir) OrElse Double.IsNaN(dAngle) Then Continue For
            Dim oShape As Geometry = fShape(g.GetX(0), g.GetY(0), dDist, dZero + If(bClockwise, dDir, -dDir), dAngle)
            If oShape Is Nothing Then Continue For
            Using fOut As New Feature(oOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, fOut)
                fOut.SetGeometryDirectly(oShape)
                oOut.ActiveLayer.CreateFeature(fOut)
            End Using
        Next
        Return oOut
    End Function

    ''' <summary>
    ''' Where 0 lies (as an azimuth) and which way angles turn, for the direction types of the
    ''' wizards: CogoInverse's zero axis North, East, South, West (clockwise); the pie and line
    ''' wizards' north azimuth (Азим, Angle), from east clockwise (ВЮ, Geodetic up to), south azimuth
    ''' (ЮА, Circule up to) and from east counter-clockwise (ВС, Arcs up to). False for others.
    ''' </summary>
    Private Function CogoDirectionFrame(ByVal sDirType As String, ByRef dZero As Double, ByRef bClockwise As Boolean) As Boolean
        bClockwise = True
        Select Case If(sDirType, "").Trim().ToUpperInvariant()
            Case "NORTH", "АЗИМ", "ANGLE" : dZero = 0
            Case "EAST", "ВЮ", "GEODETIC UP TO" : dZero = 90
            Case "SOUTH", "ЮА", "CIRCULE UP TO" : dZero = 180
            Case "WEST" : dZero = 270
            Case "ВС", "ARCS UP TO"
                dZero = 90
                bClockwise = False
            Case Else : Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Degrees in one unit of the wizards' direction units: decimal degrees, radians, grads, mils
    ''' (6400 to the circle), minutes (') and seconds (") of arc; 0 for degrees-minutes-seconds (DMS,
    ''' Normal, '.'.), -1 for quadrant bearings, NaN for an unknown unit.
    ''' </summary>
    Private Function CogoUnit(ByVal sDirUnits As String) As Double
        Select Case If(sDirUnits, "").Trim().ToUpperInvariant()
            Case "DEG", "DEGREE", "DECDEG" : Return 1
            Case "RAD", "RADIAN" : Return 180 / Math.PI
            Case "GRAD", "GRADIAN" : Return 0.9
            Case "MIL", "MILS" : Return 360 / 6400
            Case "'" : Return 1 / 60
            Case """" : Return 1 / 3600
            Case "DMS", "NORMAL", "'.'." : Return 0
            Case "QUADRANT" : Return -1
            Case Else : Return Double.NaN
        End Select
    End Function

    ''' <summary>
    ''' A field's angle in degrees: the number times the unit, or for DMS (dUnit 0) a packed
    ''' D.MMSS number or a text "D M S" with any separators. NaN when it cannot be read.
    ''' </summary>
    Private Function CogoAngleValue(ByVal sValue As String, ByVal dUnit As Double) As Double
        Dim v As Double
        Dim bNumber As Boolean = Double.TryParse(sValue, NumberStyles.Float, CultureInfo.InvariantCulture, v)
        If dUnit > 0 Then Return If(bNumber, v * dUnit, Double.NaN)
        Dim dSign As Double = If(sValue.Trim().StartsWith("-"), -1, 1)
        If bNumber Then
            Dim a As Double = Math.Abs(v), d As Double = Math.Floor(a)
            Dim m As Double = Math.Floor((a - d) * 100 + 0.0000001)
            Return dSign * (d + m / 60 + ((a - d) * 100 - m) * 100 / 3600)
        End If
        Dim parts As String() = System.Text.RegularExpressions.Regex.Split(sValue, "[^0-9.]+").Where(Function(s) s.Length > 0).ToArray()
        If parts.Length = 0 OrElse parts.Length > 3 Then Return Double.NaN
        Dim dDeg As Double = 0
        For i As Integer = 0 To parts.Length - 1
            If Not Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return Double.NaN
            dDeg += v / Math.Pow(60, i)
        Next
        Return dSign * dDeg
    End Function

    ''' <summary>
    ''' An azimuth as an angle of the frame (0 to 360).
    ''' </summary>
    Private Function CogoFromAzimuth(ByVal dAz As Double, ByVal dZero As Double, ByVal bClockwise As Boolean) As Double
        Dim a As Double = If(bClockwise, dAz - dZero, dZero - dAz) Mod 360
        Return If(a < 0, a + 360, a)
    End Function

    ''' <summary>
    ''' Degrees as "D-MM-SS" with iDecimals decimals on the seconds.
    ''' </summary>
    Private Function CogoDms(ByVal dDeg As Double, ByVal iDecimals As Integer) As String
        Dim total As Decimal = Math.Round(CDec(Math.Abs(dDeg)) * 3600D, iDecimals)
        Dim d As Decimal = Decimal.Floor(total / 3600D)
        Dim m As Decimal = Decimal.Floor((total - d * 3600D) / 60D)
        Dim s As Decimal = total - d * 3600D - m * 60D
        Dim sFormat As String = "00" & If(iDecimals > 0, "." & New String("0"c, iDecimals), "")
        Return If(dDeg < 0, "-", "") & d.ToString(CultureInfo.InvariantCulture) & "-" & m.ToString("00", CultureInfo.InvariantCulture) & "-" & s.ToString(sFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' An azimuth as a quadrant bearing, "N 45-00-00 E".
    ''' </summary>
    Private Function CogoQuadrantBearing(ByVal dAz As Double, ByVal iDecimals As Integer) As String
        Dim a As Double = CogoFromAzimuth(dAz, 0, True)
        Dim sNS As String = If(a <= 90 OrElse a >= 270, "N", "S")
        Dim sEW As String = If(a <= 180, "E", "W")
        Dim dAngle As Double = If(a <= 90, a, If(a <= 180, 180 - a, If(a <= 270, a - 180, 360 - a)))
        Return sNS & " " & CogoDms(dAngle, iDecimals) & " " & sEW
    End Function

    ''' <summary>
    ''' The index of the output's field sName, added with type eType when the copied fields lack it;
    ''' a real field with iDecimals from 0 up is written with that many decimals.
    ''' </summary>
    Private Function CogoField(ByVal oOut As DatasetHandle, ByVal sName As String, ByVal eType As FieldType, ByVal iDecimals As Integer) As Integer
        Dim i As Integer = oOut.ActiveLayer.GetLayerDefn().GetFieldIndex(sName)
        If i >= 0 Then Return i
        Dim oField As New FieldDefn(sName, eType)
        If eType = FieldType.OFTReal AndAlso iDecimals >= 0 Then
            oField.SetWidth(24)
            oField.SetPrecision(iDecimals)
        End If
        oOut.ActiveLayer.CreateField(oField, 1)
        Return oOut.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
    End Function

    ''' <summary>
    ''' 1 for "Left", -1 for "Right" (any case), 0 for any other side.
    ''' </summary>
    Private Function LineToolSide(ByVal sSide As String) As Integer
        Select Case If(sSide, "").Trim().ToUpperInvariant()
            Case "LEFT" : Return 1
            Case "RIGHT" : Return -1
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' The parts of a (multi)line, curves made linear, each as its vertices {x, y, z, m}.
    ''' </summary>
    Private Function LineToolParts(ByVal g As Geometry) As List(Of List(Of Double()))
        Dim parts As New List(Of List(Of Double()))
        If g Is Nothing OrElse g.IsEmpty() Then Return parts
        Using oLinear As Geometry = g.GetLinearGeometry(SettingsAccess.Settings.curvesDensificationTolerance)
            LineToolAddParts(oLinear, parts)
        End Using
        Return parts
    End Function

    Private Sub LineToolAddParts(ByVal g As Geometry, ByVal parts As List(Of List(Of Double())))
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                LineToolAddParts(g.GetGeometryRef(i), parts)
            Next
        ElseIf g.GetPointCount() > 1 Then
            Dim part As New List(Of Double())
            For i As Integer = 0 To g.GetPointCount() - 1
                Dim p(3) As Double
                g.GetPointZM(i, p)
                part.Add(p)
            Next
            parts.Add(part)
        End If
    End Sub

    Private Function LineToolLength(ByVal parts As List(Of List(Of Double()))) As Double
        Dim d As Double = 0
        For Each part As List(Of Double()) In parts
            For i As Integer = 1 To part.Count - 1
                d += Math.Sqrt((part(i)(0) - part(i - 1)(0)) ^ 2 + (part(i)(1) - part(i - 1)(1)) ^ 2)
            Next
        Next
        Return d
    End Function

    ''' <summary>
    ''' The point dDist along the parts (taken one after the other) and the unit direction of its
    ''' segment, {x, y, ux, uy}; before the start or past the end, the first or last point. Nothing
    ''' for a line without length.
    ''' </summary>
    Private Function StationAlongLine(ByVal parts As List(Of List(Of Double())), ByVal dDist As Double) As Double()
        Dim dDone As Double = 0
        Dim last As Double() = Nothing
        For Each part As List(Of Double()) In parts
            For i As Integer = 1 To part.Count - 1
                Dim a As Double() = part(i - 1), b As Double() = part(i)
                Dim dLen As Double = Math.Sqrt((b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2)
                If dLen <= 0 Then Continue For
                Dim t As Double = Math.Max(0, Math.Min(1, (dDist - dDone) / dLen))
                last = {a(0) + t * (b(0) - a(0)), a(1) + t * (b(1) - a(1)), (b(0) - a(0)) / dLen, (b(1) - a(1)) / dLen}
                If dDist < dDone + dLen Then Return last
                dDone += dLen
            Next
        Next
        Return last
    End Function

End Module
End Namespace
