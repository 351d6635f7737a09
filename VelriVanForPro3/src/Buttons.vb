Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Framework.Contracts
Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Mapping
Imports ArcGIS.Desktop.Framework.Dialogs
Imports System.Windows.Forms
Imports GarteMex
Imports ArcGIS.Desktop.Catalog
Imports System.Diagnostics
Imports System.Diagnostics.Eventing.Reader
Imports System.IO
Friend Class CYVOVO12Results
    Inherits ArcGIS.Desktop.Framework.Contracts.Button
    Protected Overrides Sub OnClick()
        Try
            Dim sPath As String = ""
            Dim FilePath As String
            ' The user's temp folder (Mono reads no user-level environment variables) as the engine's log writer
            ' (ralleTra's ETLogs) takes it: cut after its first Temp or tmp folder unless it ends in one, so a
            ' TMPDIR of /tmp/user/0 still finds the history the engine wrote to /tmp/ET_Temp.
            FilePath = System.Text.RegularExpressions.Regex.Match(System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar), "^(.*[\\/](temp|tmp)$|.*?[\\/](temp|tmp)(?=[\\/]))", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value
            FilePath = System.IO.Path.Combine(FilePath, "ET_Temp", "CYVOVO_History.xml")
            If Not System.IO.File.Exists(FilePath) Then
                MsgBox("No history file found")
                Exit Sub
            End If
            ' The map is checked before the dialog opens, so the user never picks an output when
            ' there is no map to add it to.
            Dim map As Map = EGWFunc.GetCurrentMap()
            If map Is Nothing Then
                MsgBox("Make a Map Active and try again")
                Exit Sub
            End If
            Dim viewForm As New GarteMex.EtHistoryViewForm(FilePath)
            viewForm.Text = "ET GeoWizards Results"
            Dim result As System.Windows.Forms.DialogResult = viewForm.ShowDialog()
            ' Only an OK close adds the chosen output; Cancel or closing the window does nothing.
            If result = System.Windows.Forms.DialogResult.OK Then
                sPath = viewForm.ReturnPath
                EGWFunc.ET_AddLayerToCurrentMap(sPath)
            End If
            viewForm.Dispose()
        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught.
            MsgBox(Err.Description)
        Finally
        End Try
    End Sub
End Class
Friend Class CYVOVO12UG
    Inherits ArcGIS.Desktop.Framework.Contracts.Button
    Protected Overrides Sub OnClick()
        'opens browser version of user guide'
        Try
            Dim bResult As Boolean
            Dim sURL As String

            sURL = "www.gis-docs.example/ET_GeoWizards/CYVOVO12UG_WEB/cyvovo/VelriVan.htm"

            bResult = ETStartBrowser(sURL)

            If bResult = False Then
                MsgBox("Error opening ET GeoWizards User Guide!", vbApplicationModal)
            End If

        Catch ex As Exception
            MsgBox("Error opening ET GeoWizards User Guide!" + ex.Message, vbApplicationModal)
        End Try
    End Sub

    Private Function ETStartBrowser(sURL As String) As Boolean
        Try
            System.Windows.Input.Mouse.OverrideCursor = System.Windows.Input.Cursors.AppStarting

            Dim procStartInfo As ProcessStartInfo = New ProcessStartInfo

            procStartInfo.FileName = sURL
            ' .NET 6 defaults this to False, so without it the URL would be run as a program name
            ' instead of opening in the default browser.
            procStartInfo.UseShellExecute = True
            Process.Start(procStartInfo)?.Dispose()

            Return True
        Catch ex As Exception
            Return False
        Finally
            ' The cursor is reset here whether or not Process.Start throws, so a failure still
            ' returns False with a normal cursor.
            System.Windows.Input.Mouse.OverrideCursor = Nothing
        End Try
    End Function
End Class
Friend Class RunCYVOVO
    Inherits ArcGIS.Desktop.Framework.Contracts.Module

    Private Shared Property _this As Object
    ''' <summary>
    ''' Retrieve the singleton instance to this module here
    ''' </summary>
    Public Shared ReadOnly Property Current As RunCYVOVO
        Get
            ' If the lookup finds nothing, _this stays Nothing and the lookup runs again on the
            ' next call.
            If _this Is Nothing Then _this = CType(FrameworkApplication.FindModule("VelriVanForPro3_Module"), RunCYVOVO)
            Return CType(_this, RunCYVOVO)
        End Get
    End Property

    Protected Overrides Function CanUnload() As Boolean
        'return false to ~cancel~ Application close
        Return True
    End Function

End Class
Friend Class RunCYVOVOButton
    Inherits ArcGIS.Desktop.Framework.Contracts.Button
    Protected Overrides Sub OnClick()
        Dim currentProject = Project.Current
        Try

            EGWFunc.ET_GetAllLayersInProject()

        Catch ex As Exception
        Finally
            currentProject = Nothing
        End Try

    End Sub
End Class
