Option Strict On

Imports OSGeo.OGR

' Workers of PostGisTransfer that the entry points of AlneRix/CYVOVOOutRun.7.vb call. They reach
' the database through OGR's PostgreSQL driver; layer names are OGR's (a table of the public
' schema by its name, others as schema.table).

Namespace DataAccess
Partial Module PostGisTransfer

    ''' <summary>
    ''' Drops the listed layers from the PostGIS database. A layer the database lacks or that
    ''' cannot be dropped makes the result False; the others are still dropped. False when the
    ''' database does not open.
    ''' </summary>
    Public Function DeleteLayers(ByVal sDatabaseServer As String, ByVal sDatabaseName As String,
                                 ByVal pLayerList As List(Of String), ByVal sPort As String,
                                 ByVal sUserName As String, ByVal sPass As String) As Boolean
        Return ForEachLayer(sDatabaseServer, sDatabaseName, sPort, sUserName, sPass, pLayerList, "DeleteLayers",
            Sub(ds As DataSource, sName As String)
                Dim oLayer As Layer = ds.GetLayerByName(sName)
                If oLayer Is Nothing Then Throw New ArgumentException("No layer " & sName & " in the database.")
                For i As Integer = 0 To ds.GetLayerCount() - 1
                    If ds.GetLayerByIndex(i).GetName() = oLayer.GetName() Then
                        ds.DeleteLayer(i)
                        Exit For
                    End If
                Next
            End Sub)
    End Function

    ''' <summary>
    ''' Uploads the listed datasets as PostGIS tables named after their layers (a.shp becomes a;
    ''' OGR lowercases the names). Polygon and line layers become multi-part tables, since a
    ''' shapefile mixes single and multi-part shapes that one PostGIS column type cannot. A dataset
    ''' that cannot be opened or whose table exists already (it is never replaced) makes the result
    ''' False; the others are still uploaded. False when the database does not open.
    ''' </summary>
    Public Function ExportLayers(ByVal pLayerList As List(Of String), ByVal sDatabaseServer As String,
                                 ByVal sDatabaseName As String, ByVal sPort As String, ByVal sUserName As String,
                                 ByVal sPass As String) As Boolean
        Return ForEachLayer(sDatabaseServer, sDatabaseName, sPort, sUserName, sPass, pLayerList, "ExportLayers",
            Sub(ds As DataSource, sName As String)
                Dim pIn As DatasetHandle = DatasetHandle.OpenDataset(sName, "")
                If pIn Is Nothing Then Throw New IO.IOException("Cannot open " & sName & NativeMethods.GetLastErrorMessage())
                Try
                    Dim oIn As Layer = pIn.ActiveLayer
                    Dim eType As wkbGeometryType = oIn.GetGeomType()
                    Dim eFlat As wkbGeometryType = Ogr.GT_Flatten(eType)
                    If eFlat = wkbGeometryType.wkbPolygon OrElse eFlat = wkbGeometryType.wkbLineString Then
                        eType = Ogr.GT_SetModifier(Ogr.GT_GetCollection(eFlat), Ogr.GT_HasZ(eType), Ogr.GT_HasM(eType))
                    End If
                    ' CreateLayer fails for a table that exists already.
                    FormatConverter.CopyLayerInto(oIn, ds.CreateLayer(oIn.GetName(), oIn.GetSpatialRef(), eType, New String() {}))
                Finally
                    pIn.Dataset.Dispose()
                End Try
            End Sub)
    End Function

    ''' <summary>
    ''' Downloads the listed PostGIS layers into the workspace (see FormatConverter.ImportLayers:
    ''' a shapefile each in a folder, a layer each of a container; existing outputs are skipped
    ''' and make the result False). False when the database does not open.
    ''' </summary>
    Public Function ImportLayers(ByVal sDatabaseServer As String, ByVal sDatabaseName As String,
                                 ByVal pLayerList As List(Of String), ByVal sOutWorkspaceName As String,
                                 ByVal sPort As String, ByVal sUserName As String, ByVal sPass As String) As Boolean
        Dim ds As DataSource = OpenDatabase(sDatabaseServer, sDatabaseName, sPort, sUserName, sPass, 0, "ImportLayers")
        If ds Is Nothing Then Return False
        Try
            Return FormatConverter.ImportLayers(ds, sOutWorkspaceName, pLayerList)
        Finally
            ds.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs oAction on the database opened for update with each listed name, then closes it. A
    ''' name whose action fails is logged under sSource and makes the result False; the others
    ''' still run. False when the database does not open.
    ''' </summary>
    Private Function ForEachLayer(ByVal sServer As String, ByVal sDatabase As String, ByVal sPort As String,
                                  ByVal sUser As String, ByVal sPass As String, ByVal pLayerList As List(Of String),
                                  ByVal sSource As String, ByVal oAction As Action(Of DataSource, String)) As Boolean
        Dim ds As DataSource = OpenDatabase(sServer, sDatabase, sPort, sUser, sPass, 1, sSource)
        If ds Is Nothing Then Return False
        Try
            Dim bAllDone As Boolean = True
            For Each sName As String In pLayerList
                Try
                    oAction(ds, sName)
                Catch ex As Exception
                    GeneralConstants.WriteToLogFile(sName & ": " & ex.Message, sSource, False)
                    bAllDone = False
                End Try
            Next
            Return bAllDone
        Finally
            ds.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Opens the database with OGR's PostgreSQL driver ("PG:" and libpq's keyword='value' pairs;
    ''' empty values are left out, so libpq's defaults apply). Nothing, logged under sSource, when
    ''' it does not open.
    ''' </summary>
    Private Function OpenDatabase(ByVal sServer As String, ByVal sDatabase As String, ByVal sPort As String,
                                  ByVal sUser As String, ByVal sPass As String, ByVal iUpdate As Integer,
                                  ByVal sSource As String) As DataSource
        Dim sConn As New Text.StringBuilder("PG:")
        Dim pairs As String() = {"host", sServer, "port", sPort, "dbname", sDatabase, "user", sUser, "password", sPass}
        For i As Integer = 0 To pairs.Length - 1 Step 2
            If Not String.IsNullOrEmpty(pairs(i + 1)) Then
                sConn.Append(" " & pairs(i) & "='" & pairs(i + 1).Replace("\", "\\").Replace("'", "\'") & "'")
            End If
        Next
        EnvironmentSetup.InitializeEnvironment()
        Dim ds As DataSource = Ogr.Open(sConn.ToString(), iUpdate)
        If ds Is Nothing Then
            GeneralConstants.WriteToLogFile("Cannot open the database " & sDatabase & " on " & sServer & NativeMethods.GetLastErrorMessage(), sSource, False)
        End If
        Return ds
    End Function

End Module
End Namespace
