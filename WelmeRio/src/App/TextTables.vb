Namespace Global.App
    Partial Friend Module TextTables
        ''' <summary>
        ''' The bands of the main window, in the order of their buttons (band index 1 to 13).
        ''' </summary>
        Friend ReadOnly Bands() As String = {"Points", "Convert", "Polygons", "Polylines", "Allocation", "Geoproc",
            "Sampling", "Fields", "LinRef", "Basic", "Misc", "Inout", "Network"}

        ''' <summary>
        ''' The wizard rows BuildWizardRows builds: band, form class, mode argument ("" for none), row name.
        ''' </summary>
        Friend ReadOnly WizardRows As New List(Of String())

        ''' <summary>
        ''' The form classes of each band, in band order; Class:Mode for the forms that take a mode
        ''' argument (one row per mode).
        ''' </summary>
        Private ReadOnly Catalogue() As String = {
            "BuildThiessenWizard CleanPointWizard ConnectNaturalNeighborsWizard ConnectPointsWizard " &
            "ConnectToClosestPointsWizard ConnectUnstructuredPointsWizard ConvexHullWizard " &
            "CreateClusterPolygonsCWizard CreateClusterPolygonsSWizard CreateClustersDBScan " &
            "CreateClustersKMeans CreateConcaveHullWizard FeatureDistanceWizard FindClosestPointsWizard " &
            "NearFeatureWizard PointAngleAndPositionWizard Points2LinesDirDistWizard Points2PiesWizard " &
            "SnapPointsWizard",
            "ExplodeWizard FeaturesToBoundingCirclesWizard FeaturesToBoundingRectanglesWizard " &
            "FeaturesToConvexPolygonsWizard FeaturesToEnvelopesWizard MultipointToPointWizard " &
            "MultipointToPolylineWizard PointsToPointsZMWizard PointsToPolylinesZMWizard:PointsToPolylines " &
            "PointsToPolylinesZMWizard:PointsToPolygons PointsToPolylinesZMWizard:PointsToMultipoints " &
            "PointsToRectanglesWizard PointsToRegularPolygonsWizard PolygonToPolylineAdvancedWizard " &
            "PolygonsToPointsWizard PolylineToMultipointWizard PolylinesToPointsWizard " &
            "PolylinesToPolygonsWizard ShapesToShapesZWizard ZMToPlainWizard",
            "AggregatePolygonsWizard BuildPolygonsWizard CleanGapsWizard CleanPolygonWizard " &
            "CreateCenterlinesWizard DensifyPolygonsWizard FillPolygonHolesWizard GeneralizePolygonsWizard " &
            "GetAdjacentPolygonsWizard PolygonCharacteristicsWizard PolygonOuterBoundariesWizard " &
            "PolygonToDeepestPointWizard PolygonToMaxInscribedWizard PolygonsToEACirclesWizard " &
            "SmoothPolygonsWizard SnapPolygonsWizard SubdividePolygonsWizard TriangulatePolygonsWizard",
            "BufferPolylinesWizard CleanContoursWizard CleanDangleWizard CleanPolylineWizard " &
            "CleanPseudoWizard FlipPolylineZWizard FlipPolylinesWizard GeneralizeWizard PerpendicularsWizard " &
            "PointsOnPolylinesWizard PolylineCharacteristicsWizard RenodeWizard SmoothPolylinesWizard " &
            "SnapPolylineWizard SplitPolylineBasicWizard SplitPolylineWizard ZCharsWizard",
            "AllocateWizard SpiderAttributesWizard SpiderDiagramWizard",
            "AdvancedMergeWizard BatchClipWizard BatchEraseWizard BufferPointsNoOverlapsWizard " &
            "BufferPolygonsNoOverlapsWizard BufferPolylinesNoOverlapsWizard BufferWizard ClipWizard " &
            "DissolvePolygonsWizard EliminatePolygonsWizard EraseWizard IntersectPolygonsWizard " &
            "MergeLayersWizard MergeMultiWizard PartitionPolygonsWithPolylinesWizard PointIntersectionWizard " &
            "SelectAndExportWizard SpatialJoinWizard SplitByAttributesWizard SplitByLocationWizard " &
            "SymmetricalDifferenceWizard",
            "CreateTilesWizard DispersePointsWizard PointGridWizard PointGridsInPolygonsWizard " &
            "RandomPointsInPolygonsWizard RandomPointsOnPolylineWizard SquareGridsInPolygonsWizard " &
            "UniformPointsInPolygonsWizard VectorGridWizard",
            "CopyFieldsWizard DeleteMultipleFieldsWizard OrderFieldsWizard RedefineFieldsWizard " &
            "TransferAttributesPg2PlWizard TransferPolygonAttributesWizard TransferPolylineAttributesWizard",
            "CalibrateRoutesWizard ConcatenateEventsWizard CreateRoutesWizard DissolveEventsWizard " &
            "FeaturesFromEventsWizard LocateFeaturesWizard StationLinesWizard StationPointsWizard",
            "MoveShapesWizard ProjectLayerWizard RemoveExactDuplicatesWizard RotateShapesWizard:Transform " &
            "RotateShapesWizard:Scale SelectAndFlipWizard SortShapesWizard",
            "CogoInverseWizard ReverseGeocodeWizard",
            "BulkImportFromArcGISServer DeletePostgreSQLPostGISLayers ExportGeoJsonWizard ExportNodesWizard " &
            "ExportToGeoPackageWizard ExportToGoogleWizard ExportToPostgreSQLPostGIS GenerateWizard " &
            "ImportDXFWizard ImportFromArcGISServer ImportFromGeoPackageWizard ImportFromGoogleWizard " &
            "ImportFromPostgreSQLPostGIS ImportFromWFSServer ImportGeoJsonWizard ImportMapInfoWizard " &
            "ImportOSMWizard NewFileGDBWizard ShapefileToZipWizard UngenerateWizard",
            "AllocateOnNetworkWizard CheckForLoopsWizard ClassifyStreamWizard ClosestFacilityWizard " &
            "CreateBidirectionalNetworkWizard CreateSingleDirectionNetworkWizard DelineateWatershedWizard " &
            "FindSinksWizard FindSourcesWizard ODMatrixWizard ServiceAreaWizard ShortestPathDijkstraWizard " &
            "TravelingSalesmanWizard TraverseNetworkWizard UnreachableLinksWizard"}

        ''' <summary>
        ''' Builds the wizard rows; a row's name is its class name (without "Wizard") in words, with
        ''' the mode after a dash.
        ''' </summary>
        Friend Sub BuildWizardRows()
            ' Clearing first means a repeated call rebuilds the list instead of appending a second
            ' copy of every row.
            WizardRows.Clear()
            ' Catalogue(b) is paired with Bands(b), so both arrays must keep the same order and
            ' length. Each has 13 entries now, and a shorter Catalogue would make Catalogue(b)
            ' throw.
            For b As Integer = 0 To Bands.Length - 1
                ' The catalogue fragments are joined with exactly one space each. A doubled space
                ' would give an empty entry and so a row with an empty class and an empty name.
                For Each entry As String In Catalogue(b).Split(" "c)
                    ' The appended ":" guarantees that parts(1) exists. "ClipWizard" becomes
                    ' {"ClipWizard", ""}, and "RotateShapesWizard:Scale" becomes
                    ' {"RotateShapesWizard", "Scale", ""}. Only the first two parts are read.
                    Dim parts() As String = (entry & ":").Split(":"c)
                    ' Replace strips every "Wizard", not only a suffix, and entries without it
                    ' keep their whole name. For example, "CreateClustersDBScan" becomes "Create
                    ' Clusters DB Scan".
                    Dim rowName As String = Words(parts(0).Replace("Wizard", ""))
                    ' A mode is added after a dash. "PointsToPolylinesZMWizard:PointsToPolygons"
                    ' gives "Points To Polylines ZM - Points To Polygons", so each of that class's
                    ' three rows gets a different name.
                    If parts(1).Length > 0 Then rowName &= " - " & Words(parts(1))
                    ' The row layout is {band, class name with "Wizard" kept, mode or "", display
                    ' name}. The same class can appear in several rows, once per mode.
                    WizardRows.Add(New String() {Bands(b), parts(0), parts(1), rowName})
                Next
            Next
        End Sub

        ''' <summary>
        ''' Splits a PascalCase name into words with single spaces, for example
        ''' "ShortestPathDijkstra" to "Shortest Path Dijkstra" and "ODMatrix" to "OD Matrix".
        ''' </summary>
        Private Function Words(ByVal name As String) As String
            ' Both alternatives are zero-width, so a space is inserted and no character is
            ' removed. The first splits a lowercase letter or digit from a following capital, so
            ' "Pg2Pl" gives "Pg2 Pl". The second splits a run of capitals before the capital that
            ' starts a lowercase word, and only ASCII letters match.
            Return Text.RegularExpressions.Regex.Replace(name, "(?<=[a-z0-9])(?=[A-Z])|(?<=[A-Z])(?=[A-Z][a-z])", " ")
        End Function

        ''' <summary>
        ''' Wizard licences: this install is unregistered, so none is created and every row stays as
        ''' uq made it.
        ''' </summary>
        Friend Sub ur()
        End Sub
    End Module
End Namespace
