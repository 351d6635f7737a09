Option Strict On

Imports OSGeo.OGR

' Workers of VertexSelectors that the entry points of AlneRix/CYVOVOOutRun.21.vb call.

Namespace DataAccess
Partial Module VertexSelectors

    ''' <summary>
    ''' Assigns customers to iNumFacilities facilities over the network; returns the links, also writes the facilities.
    ''' Distances are ODMatrixAlgorithm's from customer to facility, a customer farther than
    ''' dCutOff counting as not reached. With iNumFacilities below the number of facilities, the
    ''' facilities are chosen one at a time, each the one that lets the most customers be reached
    ''' and then gives the smallest total distance (all of them when iNumFacilities is 0 or more
    ''' than there are). Each reached customer is linked to its nearest chosen facility: a line along
    ''' the network path with CUST_ID, FAC_ID, DISTANCE and, when those fields exist, CUST_NAME
    ''' (sCustNameField), FAC_NAME (sFacNameField) and FAC_TYPE (sFacTypeField). The facilities
    ''' output holds the chosen facilities as points with FAC_ID, FAC_NAME, FAC_TYPE, N_CUST (the
    ''' customers linked) and DISTANCE (their total). Nothing when no customer is reached.
    ''' </summary>
    Public Function generateNetworkAllocationLinks(ByVal theNetwork As GalneVio.Network,
                                                   ByVal destinationsDataset As DatasetHandle,
                                                   ByVal originsDataset As DatasetHandle, ByVal sOutLinkFN As String,
                                                   ByVal sOutFacilitiesFN As String, ByVal iNumFacilities As Integer,
                                                   ByVal dNetTol As Double, ByVal barriersDataset As DatasetHandle,
                                                   ByVal barriersDirectionField As String,
                                                   ByVal sFacNameField As String, ByVal sFacTypeField As String,
                                                   ByVal sCustNameField As String, ByVal dCutOff As Double) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, barriersDataset, barriersDirectionField, dNetTol)
        Dim facilities As List(Of RouteNetStop) = RouteNetStops(theNetwork, destinationsDataset, dNetTol)
        Dim customers As List(Of RouteNetStop) = RouteNetStops(theNetwork, originsDataset, dNetTol)
        Dim od As New RouteNetMatrix(theNetwork, customers, facilities)
        Dim reach As Func(Of RouteNetStop, RouteNetStop, Double) =
            Function(c, f) If(od.Distance(c, f) <= dCutOff, od.Distance(c, f), Double.PositiveInfinity)
        Dim nearest As Func(Of RouteNetStop, IEnumerable(Of RouteNetStop), Double) =
            Function(c, chosenSet) chosenSet.Select(Function(f) reach(c, f)).DefaultIfEmpty(Double.PositiveInfinity).Min()

        Dim chosen As New List(Of RouteNetStop)
        If iNumFacilities <= 0 OrElse iNumFacilities >= facilities.Count Then
            chosen.AddRange(facilities)
        Else
            For n As Integer = 1 To iNumFacilities
                Dim best As RouteNetStop = facilities.Except(chosen).
                    OrderByDescending(Function(f) customers.Where(Function(c) nearest(c, chosen.Concat({f})) < Double.PositiveInfinity).Count()).
                    ThenBy(Function(f) customers.Select(Function(c) nearest(c, chosen.Concat({f}))).Where(Function(d) d < Double.PositiveInfinity).Sum()).
                    First()
                chosen.Add(best)
            Next
        End If
        Dim links = (From c In customers
                     Let f = chosen.OrderBy(Function(s) reach(c, s)).FirstOrDefault()
                     Where f IsNot Nothing AndAlso reach(c, f) < Double.PositiveInfinity
                     Select c, f).ToList()
        If links.Count = 0 Then Return Nothing

        Dim iCustName As Integer = originsDataset.ActiveLayer.FindFieldIndex(If(sCustNameField, ""), 0)
        Dim iFacName As Integer = destinationsDataset.ActiveLayer.FindFieldIndex(If(sFacNameField, ""), 0)
        Dim iFacType As Integer = destinationsDataset.ActiveLayer.FindFieldIndex(If(sFacTypeField, ""), 0)
        Dim facilityFields As Func(Of RouteNetStop, List(Of Object)) =
            Function(f)
                Dim values As New List(Of Object) From {"FAC_ID", f.Fid}
                If iFacName >= 0 Then values.AddRange({"FAC_NAME", f.Feature.GetFieldAsString(iFacName)})
                If iFacType >= 0 Then values.AddRange({"FAC_TYPE", f.Feature.GetFieldAsString(iFacType)})
                Return values
            End Function

        Dim hLinks As DatasetHandle = DatasetHandle.CreateOutput(sOutLinkFN, wkbGeometryType.wkbLineString, originsDataset.ActiveLayer.GetSpatialRef())
        If hLinks Is Nothing Then Return Nothing
        For Each l In links
            Dim values As New List(Of Object) From {"CUST_ID", l.c.Fid}
            If iCustName >= 0 Then values.AddRange({"CUST_NAME", l.c.Feature.GetFieldAsString(iCustName)})
            values.AddRange(facilityFields(l.f))
            values.AddRange({"DISTANCE", reach(l.c, l.f)})
            RouteNetWrite(hLinks, od.Line(l.c, l.f, False), values.ToArray())
        Next

        Dim hFacilities As DatasetHandle = DatasetHandle.CreateOutput(sOutFacilitiesFN, wkbGeometryType.wkbPoint, destinationsDataset.ActiveLayer.GetSpatialRef())
        If hFacilities Is Nothing Then
            hLinks.ActiveLayer.Dispose()
            hLinks.Dataset.Dispose()
            Return Nothing
        End If
        For Each f As RouteNetStop In chosen
            Dim served = links.Where(Function(l) l.f Is f).ToList()
            Dim values As List(Of Object) = facilityFields(f)
            values.AddRange({"N_CUST", served.Count, "DISTANCE", served.Sum(Function(l) reach(l.c, f))})
            Dim pt As New Geometry(wkbGeometryType.wkbPoint)
            pt.AddPoint_2D(f.Location.X, f.Location.Y)
            RouteNetWrite(hFacilities, pt, values.ToArray())
        Next
        hFacilities.ActiveLayer.Dispose()
        hFacilities.Dataset.Dispose()
        Return hLinks
    End Function

End Module
End Namespace
