Option Strict On

Imports System.Globalization
Imports OSGeo.OGR

' Workers of GenerateConverter that the entry points of AlneRix/CYVOVOOutRun.8.vb call.
'
' The ARC/INFO GENERATE text format, as these workers read and write it:
'   points      one line per point "id x y" and a closing END;
'   others      per part an id line, one line per vertex "x y", END; a closing END. Parts with the same
'               id make one feature: the rings of a polygon (a ring inside an earlier one is its hole),
'               the lines of a multi-line; the vertices of a multipoint are its points.
' Values are separated by commas, blanks or tabs. With Z and M a vertex is "x y z m". With attributes
' (or envelopes) a first line names the values that follow the id on the id lines (after a point's
' coordinates): "ID X Y XMIN YMIN XMAX YMAX name ..."; text values are in double quotes.

Namespace DataAccess
Partial Module GenerateConverter

    ''' <summary>
    ''' A value of a GENERATE line: a number or word, or "text in quotes" ("" inside for a quote).
    ''' </summary>
    Private ReadOnly GenerateToken As New Text.RegularExpressions.Regex("""(?:[^""]|"""")*""|[^\s,""]+")

    ''' <summary>
    ''' Reads an ARC/INFO GENERATE text file into point, multipoint, line or polygon features (sGeometryType
    ''' "Point", "Multipoint", "Polyline" or "Polygon"; Nothing for other types) of a new output with an
    ''' integer ID field; pReferenceSR may be Nothing. bZ/bM: the vertices carry Z and M values. With
    ''' bAttributes the values after the ids become fields (named by the first line, or FIELD1...;
    ''' integer, real or text by their values). bForce closes open lines. A line that cannot be read
    ''' raises a FormatException.
    ''' </summary>
    Public Function ReadGenerate(ByVal sInFileName As String, ByVal sOutFName As String,
                                 ByVal sGeometryType As String, ByVal bZ As Boolean, ByVal bM As Boolean,
                                 ByVal bAttributes As Boolean, ByVal bForce As Boolean,
                                 ByVal pReferenceSR As OSGeo.OSR.SpatialReference) As DatasetHandle
        Dim eType As wkbGeometryType
        Select Case UCase(Trim(sGeometryType))
            Case "POINT" : eType = wkbGeometryType.wkbPoint
            Case "MULTIPOINT" : eType = wkbGeometryType.wkbMultiPoint
            Case "POLYLINE", "LINE" : eType = wkbGeometryType.wkbLineString
            Case "POLYGON" : eType = wkbGeometryType.wkbPolygon
            Case Else : Return Nothing
        End Select
        Dim nCoord As Integer = 2 + If(bZ, 1, 0) + If(bM, 1, 0)
        Dim iFirstValue As Integer = If(eType = wkbGeometryType.wkbPoint, 1 + nCoord, 1)

        ' The parts and attribute values of each id, in the file's order.
        Dim ids As New List(Of Integer)
        Dim parts As New Dictionary(Of Integer, List(Of List(Of Double())))
        Dim values As New Dictionary(Of Integer, String())
        Dim names As String() = Nothing
        Dim current As List(Of Double()) = Nothing
        Dim iLine As Integer = 0
        For Each sLine As String In IO.File.ReadLines(sInFileName.Replace("\"c, IO.Path.DirectorySeparatorChar))
            iLine += 1
            Dim tokens As String() = GenerateToken.Matches(sLine).Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToArray()
            If tokens.Length = 0 Then Continue For
            If UCase(tokens(0)) = "END" Then
                If current Is Nothing Then Exit For
                current = Nothing
            ElseIf current IsNot Nothing Then
                current.Add(GenerateCoordinate(tokens, 0, nCoord, iLine))
            Else
                Dim iId As Integer
                If Not Integer.TryParse(tokens(0), NumberStyles.Integer, CultureInfo.InvariantCulture, iId) Then
                    If iLine > 1 OrElse names IsNot Nothing Then Throw New FormatException("GENERATE line " & iLine & ": no id in '" & sLine & "'")
                    names = tokens
                    Continue For
                End If
                If Not parts.ContainsKey(iId) Then
                    ids.Add(iId)
                    parts(iId) = New List(Of List(Of Double()))
                    values(iId) = tokens.Skip(iFirstValue).ToArray()
                End If
                If eType = wkbGeometryType.wkbPoint Then
                    parts(iId).Add(New List(Of Double()) From {GenerateCoordinate(tokens, 1, nCoord, iLine)})
                Else
                    current = New List(Of Double())
                    parts(iId).Add(current)
                End If
            End If
        Next

        Dim geoms As New Dictionary(Of Integer, Geometry)
        For Each iId As Integer In ids
            geoms(iId) = GenerateGeometry(eType, parts(iId), bZ, bM, bForce)
        Next
        Dim eOut As wkbGeometryType = eType
        If geoms.Values.Any(Function(g) Ogr.GT_Flatten(g.GetGeometryType()) <> eType) Then eOut = Ogr.GT_GetCollection(eType)
        Dim h As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, Ogr.GT_SetModifier(eOut, If(bZ, 1, 0), If(bM, 1, 0)), pReferenceSR)
        If h Is Nothing Then Return Nothing
        h.ActiveLayer.CreateField(New FieldDefn("ID", FieldType.OFTInteger), 1)
        Dim nValues As Integer = If(bAttributes AndAlso ids.Count > 0, values.Values.Max(Function(v) v.Length), 0)
        Dim fieldIndex(nValues - 1) As Integer
        For i As Integer = 0 To nValues - 1
            Dim column As IEnumerable(Of String) = values.Values.Where(Function(v) v.Length > i AndAlso v(i) <> """""").Select(Function(v) v(i))
            Dim eField As FieldType = FieldType.OFTString
            If column.All(Function(s) Integer.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, Nothing)) Then
                eField = FieldType.OFTInteger
            ElseIf column.All(Function(s) Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, Nothing)) Then
                eField = FieldType.OFTReal
            End If
            Dim sName As String = If(names IsNot Nothing AndAlso names.Length > iFirstValue + i, names(iFirstValue + i), "FIELD" & (i + 1))
            h.ActiveLayer.CreateField(New FieldDefn(sName, eField), 1)
            fieldIndex(i) = h.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
        Next
        For Each iId As Integer In ids
            Using f As New Feature(h.ActiveLayer.GetLayerDefn())
                f.SetField(0, iId)
                For i As Integer = 0 To Math.Min(nValues, values(iId).Length) - 1
                    Dim s As String = values(iId)(i)
                    If s.StartsWith("""") Then s = s.Substring(1, s.Length - 2).Replace("""""", """")
                    If s.Length > 0 Then f.SetField(fieldIndex(i), s)
                Next
                Dim g As Geometry = geoms(iId)
                If eOut <> eType AndAlso Ogr.GT_Flatten(g.GetGeometryType()) = eType Then g = Ogr.ForceTo(g, eOut)
                f.SetGeometry(g)
                h.ActiveLayer.CreateFeature(f)
            End Using
        Next
        Return h
    End Function

    ''' <summary>
    ''' Writes the dataset as GENERATE text: sDelimiter separates the values (the entry's normalised
    ''' keys for blank, tab and comma, or the separator itself), coordinates with iPrec decimals, Z and M
    ''' when the layer has them. bAttributes adds the field values, bEnv each feature's envelope, both
    ''' on the id lines after a naming first line. The ids count the features from 1; features without
    ''' geometry are left out. An existing file is not overwritten.
    ''' </summary>
    Public Function WriteGenerate(ByVal pInDS As DatasetHandle, ByVal sOutFName As String, ByVal sDelimiter As String,
                                  ByVal bAttributes As Boolean, ByVal bEnv As Boolean, ByVal iPrec As Integer) As Boolean
        Dim sSep As String = sDelimiter
        If sDelimiter = StringDecoder.GetString(33104) Then
            sSep = " "
        ElseIf sDelimiter = StringDecoder.GetString(14043) Then
            sSep = ControlChars.Tab
        ElseIf sDelimiter = StringDecoder.GetString(35417) Then
            sSep = ","
        End If
        Dim sOut As String = sOutFName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        If IO.File.Exists(sOut) Then Return False
        Dim pLayer As Layer = pInDS.ActiveLayer
        Dim oDefn As FeatureDefn = pLayer.GetLayerDefn()
        Dim bZ As Boolean = Ogr.GT_HasZ(pLayer.GetGeomType()) <> 0
        Dim bM As Boolean = Ogr.GT_HasM(pLayer.GetGeomType()) <> 0
        Dim bPoints As Boolean = Ogr.GT_Flatten(pLayer.GetGeomType()) = wkbGeometryType.wkbPoint
        Dim sFormat As String = "F" & iPrec
        Dim Num = Function(v As Double) v.ToString(sFormat, CultureInfo.InvariantCulture)
        ' The values of one vertex: x y [z] [m].
        Dim Vertex = Function(g As Geometry, i As Integer) As String
                         Dim s As String = Num(g.GetX(i)) & sSep & Num(g.GetY(i))
                         If bZ Then s &= sSep & Num(g.GetZ(i))
                         If bM Then s &= sSep & Num(g.GetM(i))
                         Return s
                     End Function
        Using w As New IO.StreamWriter(sOut)
            If bAttributes OrElse bEnv Then
                Dim header As New List(Of String) From {"ID"}
                If bPoints Then header.AddRange({"X", "Y"})
                If bPoints AndAlso bZ Then header.Add("Z")
                If bPoints AndAlso bM Then header.Add("M")
                If bEnv Then header.AddRange({"XMIN", "YMIN", "XMAX", "YMAX"})
                If bAttributes Then header.AddRange(Enumerable.Range(0, oDefn.GetFieldCount()).Select(Function(i) oDefn.GetFieldDefn(i).GetName()))
                w.WriteLine(String.Join(sSep, header))
            End If
            Dim iId As Integer = 0
            pLayer.ResetReading()
            Dim f As Feature = pLayer.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing Then
                    iId += 1
                    Dim sExtra As String = ""
                    If bEnv Then
                        Dim e As New OSGeo.OGR.Envelope()
                        g.GetEnvelope(e)
                        sExtra &= sSep & String.Join(sSep, {e.MinX, e.MinY, e.MaxX, e.MaxY}.Select(Num))
                    End If
                    If bAttributes Then
                        For i As Integer = 0 To oDefn.GetFieldCount() - 1
                            Dim eField As FieldType = oDefn.GetFieldDefn(i).GetFieldType()
                            Dim bNumber As Boolean = eField = FieldType.OFTInteger OrElse eField = FieldType.OFTInteger64 OrElse eField = FieldType.OFTReal
                            If Not f.IsFieldSetAndNotNull(i) Then
                                sExtra &= sSep & """"""
                            ElseIf bNumber Then
                                sExtra &= sSep & f.GetFieldAsString(i)
                            Else
                                sExtra &= sSep & """" & f.GetFieldAsString(i).Replace("""", """""") & """"
                            End If
                        Next
                    End If
                    ' The parts: one block per line, ring or multipoint.
                    Dim blocks As New List(Of Geometry)
                    Select Case Ogr.GT_Flatten(g.GetGeometryType())
                        Case wkbGeometryType.wkbPoint
                            w.WriteLine(iId & sSep & Vertex(g, 0) & sExtra)
                        Case wkbGeometryType.wkbLineString
                            blocks.Add(g)
                        Case wkbGeometryType.wkbPolygon, wkbGeometryType.wkbMultiLineString
                            For i As Integer = 0 To g.GetGeometryCount() - 1
                                blocks.Add(g.GetGeometryRef(i))
                            Next
                        Case wkbGeometryType.wkbMultiPolygon
                            For i As Integer = 0 To g.GetGeometryCount() - 1
                                For r As Integer = 0 To g.GetGeometryRef(i).GetGeometryCount() - 1
                                    blocks.Add(g.GetGeometryRef(i).GetGeometryRef(r))
                                Next
                            Next
                        Case wkbGeometryType.wkbMultiPoint
                            w.WriteLine(iId & sExtra)
                            For i As Integer = 0 To g.GetGeometryCount() - 1
                                w.WriteLine(Vertex(g.GetGeometryRef(i), 0))
                            Next
                            w.WriteLine("END")
                    End Select
                    For Each b As Geometry In blocks
                        w.WriteLine(iId & sExtra)
                        For i As Integer = 0 To b.GetPointCount() - 1
                            w.WriteLine(Vertex(b, i))
                        Next
                        w.WriteLine("END")
                    Next
                End If
                f.Dispose()
                f = pLayer.GetNextFeature()
            End While
            w.WriteLine("END")
        End Using
        Return True
    End Function

    ''' <summary>
    ''' The nCoord numbers of a vertex from tokens(iFrom).
    ''' </summary>
    Private Function GenerateCoordinate(ByVal tokens As String(), ByVal iFrom As Integer, ByVal nCoord As Integer, ByVal iLine As Integer) As Double()
        Dim c(nCoord - 1) As Double
        For i As Integer = 0 To nCoord - 1
            If iFrom + i >= tokens.Length OrElse Not Double.TryParse(tokens(iFrom + i), NumberStyles.Float, CultureInfo.InvariantCulture, c(i)) Then
                Throw New FormatException("GENERATE line " & iLine & ": " & nCoord & " coordinates expected")
            End If
        Next
        Return c
    End Function

    ''' <summary>
    ''' The feature of one id from its parts (see the format above).
    ''' </summary>
    Private Function GenerateGeometry(ByVal eType As wkbGeometryType, ByVal parts As List(Of List(Of Double())), ByVal bZ As Boolean, ByVal bM As Boolean, ByVal bForce As Boolean) As Geometry
        Dim Build = Function(eGeom As wkbGeometryType, coords As List(Of Double())) As Geometry
                        Dim g As New Geometry(eGeom)
                        For Each c As Double() In coords
                            If bZ AndAlso bM Then
                                g.AddPointZM(c(0), c(1), c(2), c(3))
                            ElseIf bZ Then
                                g.AddPoint(c(0), c(1), c(2))
                            ElseIf bM Then
                                g.AddPointM(c(0), c(1), c(2))
                            Else
                                g.AddPoint_2D(c(0), c(1))
                            End If
                        Next
                        Return g
                    End Function
        Dim items As New List(Of Geometry)
        Select Case eType
            Case wkbGeometryType.wkbPoint, wkbGeometryType.wkbMultiPoint
                For Each c As Double() In parts.SelectMany(Function(p) p)
                    items.Add(Build(wkbGeometryType.wkbPoint, New List(Of Double()) From {c}))
                Next
                If eType = wkbGeometryType.wkbMultiPoint Then items = New List(Of Geometry) From {GenerateCollection(wkbGeometryType.wkbMultiPoint, items)}
            Case wkbGeometryType.wkbLineString
                For Each p As List(Of Double()) In parts
                    Dim bOpen As Boolean = p.Count > 1 AndAlso Not p(0).SequenceEqual(p(p.Count - 1))
                    items.Add(Build(wkbGeometryType.wkbLineString, If(bForce AndAlso bOpen, p.Concat({p(0)}).ToList(), p)))
                Next
            Case Else
                Dim outers As New List(Of Geometry)
                For Each p As List(Of Double()) In parts
                    Dim oRing As Geometry = Build(wkbGeometryType.wkbLinearRing, p)
                    oRing.CloseRings()
                    Dim oAlone As Geometry = GenerateCollection(wkbGeometryType.wkbPolygon, {oRing})
                    Dim i As Integer = outers.FindIndex(Function(o) oAlone.Within(o))
                    If i >= 0 Then
                        items(i).AddGeometry(oRing)
                    Else
                        outers.Add(oAlone)
                        items.Add(GenerateCollection(wkbGeometryType.wkbPolygon, {oRing}))
                    End If
                Next
        End Select
        If items.Count = 1 Then Return items(0)
        Return GenerateCollection(Ogr.GT_GetCollection(eType), items)
    End Function

    Private Function GenerateCollection(ByVal eType As wkbGeometryType, ByVal items As IEnumerable(Of Geometry)) As Geometry
        Dim g As New Geometry(eType)
        For Each item As Geometry In items
            g.AddGeometry(item)
        Next
        Return g
    End Function

End Module
End Namespace
