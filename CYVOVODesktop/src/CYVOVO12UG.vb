Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms

Public Class CYVOVO12UG
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()
    End Sub

    'Opens the ET GeoWizards User Guide
    Protected Overrides Sub OnClick()
        ' The guide is expected in the install folder. An empty install path turns this into a
        ' root-relative "\VelriVan.chm" on the current drive.
        Try
            Dim pInstallpath As String = ET_GetInstallPath()
            Dim fileEntry As String = (pInstallpath & "\VelriVan.chm").Replace("\"c, Path.DirectorySeparatorChar)
            If (Not File.Exists(fileEntry)) Then
                MsgBox("ET GeoWizards User Guide not found.")
                Exit Sub
            End If
            Using myProcess As New System.Diagnostics.Process
            ' The file is started through the shell, which is the default here, so the .chm opens
            ' in its associated viewer.
            myProcess.StartInfo.FileName = fileEntry
            myProcess.Start()
            Dim pID As Integer = myProcess.Id
            End Using
            My.ArcMap.Application.CurrentTool = Nothing
        Catch ex As Exception
            MsgBox("Error opening ET GeoWizards User Guide!")
        End Try

    End Sub

    Protected Overrides Sub OnUpdate()

    End Sub
End Class
