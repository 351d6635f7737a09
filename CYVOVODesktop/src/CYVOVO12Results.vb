Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase


Public Class CYVOVO12Results
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Shows the history list and adds the chosen dataset to the focus map. Cancelling the dialog
    ''' does nothing.
    ''' </summary>
    Protected Overrides Sub OnClick()
        Dim pApp As IApplication = My.ArcMap.Application
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Try
            Dim dlgRes As DialogResult
            Dim aHistList As GarteMex.EtHistoryViewForm
            Dim sOutFCPath As String = ""

            Dim pTempPath As String
            ' The user's temp folder (Mono reads no user-level environment variables) as the engine's log writer
            ' (ralleTra's ETLogs) takes it: cut after its first Temp or tmp folder unless it ends in one, so a
            ' TMPDIR of /tmp/user/0 still finds the history the engine wrote to /tmp/ET_Temp.
            pTempPath = System.Text.RegularExpressions.Regex.Match(System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar), "^(.*[\\/](temp|tmp)$|.*?[\\/](temp|tmp)(?=[\\/]))", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value
            pTempPath = System.IO.Path.Combine(pTempPath, "ET_Temp", "CYVOVO_History.xml")

            aHistList = New GarteMex.EtHistoryViewForm(pTempPath)
            aHistList.Text = "ET GeoWizards Results"
            dlgRes = aHistList.ShowDialog()
            If dlgRes = Windows.Forms.DialogResult.OK Then
                sOutFCPath = aHistList.ReturnPath
                Dim pFeatureClass As IFeatureClass = ET_FCFromString(sOutFCPath)
                If Not pFeatureClass Is Nothing Then
                    ET_AddLayerToMap(pFeatureClass, pMap)
                Else
                    ' ET_FCFromString may already have shown its own message when the class itself
                    ' came back Nothing.
                    MsgBox("Cannot open dataset " & sOutFCPath)
                End If
            End If
            aHistList.Dispose()
        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()

    End Sub
End Class
