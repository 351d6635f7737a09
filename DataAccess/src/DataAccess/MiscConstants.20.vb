Imports GalneVio

' Workers of MiscConstants that the entry points of AlneRix/CYVOVOOutRun.20.vb call.

Namespace DataAccess
Partial Module MiscConstants

    ''' <summary>
    ''' Builds a bidirectional network from the line shapefile into sOutFName; 0 means success.
    ''' Each line's direction comes from directionField, its cost from the from-node to the to-node
    ''' from FromToCostField and the other way from ToFromCostField (see BuildRoadNetwork).
    ''' </summary>
    Public Function CalculateNetworkCosts(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                          ByVal directionField As String, ByVal fromLevelField As String,
                                          ByVal toLevelField As String, ByVal FromToCostField As String,
                                          ByVal ToFromCostField As String) As Integer
        Return BuildRoadNetwork(sInDatasetName, sOutFName, directionField, fromLevelField, toLevelField, FromToCostField, ToFromCostField, NetworkType.Road)
    End Function

    ''' <summary>
    ''' Builds a single-direction network from the line shapefile into sOutFName; 0 means success.
    ''' One cost field serves both ways a line may be travelled (see BuildRoadNetwork). It is a
    ''' stream (SDN) network, the kind the stream tools of CYVOVOOutRun.22/.23 take.
    ''' </summary>
    Public Function CalculateSingleDirectionalNetworkCosts(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                                           ByVal CostField As String, ByVal fromLevelField As String,
                                                           ByVal toLevelField As String,
                                                           ByVal directionField As String) As Integer
        Return BuildRoadNetwork(sInDatasetName, sOutFName, directionField, fromLevelField, toLevelField, CostField, CostField, NetworkType.SDN)
    End Function

    ''' <summary>
    ''' The network (of type eType) of the line shapefile sIn (GalneVio reads the .shp and its .dbf), written as
    ''' a GalneVio network file sOut. Per line: the direction field's "&lt;FT&gt;", "&lt;TF&gt;" or
    ''' "&lt;Block&gt;" make it one-way or blocked, any other value (or no such field) two-way; the
    ''' from-to and to-from costs come from their fields, or are NetworkParams' AConst and BConst
    ''' (1) with no field or value; the end vertices take the levels of the level fields (1 with no
    ''' field or value), so lines meet only where ends of the same level coincide. The field names
    ''' are kept in the network's parameters.
    ''' </summary>
    Private Function BuildRoadNetwork(ByVal sIn As String, ByVal sOut As String, ByVal sDirection As String,
                                      ByVal sFromLevel As String, ByVal sToLevel As String,
                                      ByVal sFromToCost As String, ByVal sToFromCost As String, ByVal eType As NetworkType) As Integer
        Dim sShp As String = sIn.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim oDefaults As New NetworkParams()
        Dim ValueOf = Function(oRecord As DBFReader, sField As String) As Object
                          If String.IsNullOrWhiteSpace(sField) OrElse oRecord.GetFieldIndex(sField) < 0 Then Return Nothing
                          Dim v As Object = oRecord.GetValue(sField)
                          Return If(IsDBNull(v), Nothing, v)
                      End Function
        Dim net As Network = ShapefileSupport.CreateFromShapefile(sShp,
            Function(pl As Polyline, oRecord As DBFReader) As PolylineAttributes
                Dim oDir As Object = ValueOf(oRecord, sDirection)
                Dim oFT As Object = ValueOf(oRecord, sFromToCost), oTF As Object = ValueOf(oRecord, sToFromCost)
                Dim oFrom As Object = ValueOf(oRecord, sFromLevel), oTo As Object = ValueOf(oRecord, sToLevel)
                Return New PolylineAttributes() With {
                    .Direction = If(oDir Is Nothing, Direction.Bidirectional, ShapefileSupport.StringToDirection(CStr(oDir))),
                    .Costs = If(oFT Is Nothing, oDefaults.AConst, CDbl(oFT)),
                    .TFCosts = If(oTF Is Nothing, oDefaults.BConst, CDbl(oTF)),
                    .FromNodeLevel = If(oFrom Is Nothing, oDefaults.NetworkALevel, CInt(oFrom)),
                    .ToNodeLevel = If(oTo Is Nothing, oDefaults.NetworkBLevel, CInt(oTo))}
            End Function)
        With net.Params
            .NetworkType = eType
            .DataSourceFullPath = sShp
            .Direction = sDirection
            .FromNodeLevel = sFromLevel
            .ToNodeLevel = sToLevel
            .FromToCost = sFromToCost
            .ToFromCost = sToFromCost
        End With
        NetworkStore.WriteNetwork(net, sOut.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar))
        Return 0
    End Function

End Module
End Namespace
