' Starts the external program from the install folder and hands it the focus map's feature layers.
' Records from ET_GetAllFeatureLayers are joined with * into one quoted argument. If starting the
' process fails, it retries with only the first 25 records and then with no arguments.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Public Class RunCYVOVOButton
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()
        Try
            Dim inputList As String = String.Empty
            Dim inputListLim As String = String.Empty
            Dim pFeatureClassList As List(Of String) = ET_GetAllFeatureLayers()
            Dim inpLen As Integer = 0
            If Not pFeatureClassList Is Nothing Then
                If pFeatureClassList.Count > 0 Then
                    ' inpLen counts records so that the fallback list keeps only records 0 to 24;
                    ' for example, 30 layers give a full list of 30 records and a limited list of
                    ' 25.
                    For Each item As String In pFeatureClassList
                        If inputList = String.Empty Then
                            inputList = inputList & item
                            If inpLen < 25 Then
                                inputListLim = inputListLim & item
                            End If
                        Else
                            inputList = inputList & "*" & item
                            If inpLen < 25 Then
                                inputListLim = inputListLim & "*" & item
                            End If
                        End If
                        inpLen = inpLen + 1
                    Next
                End If
            End If

            ' A null or empty layer list still passes an argument: two quote characters around
            ' nothing.
            inputList = Chr(34) & inputList & Chr(34)  'If list of fc names contains white spaces
            Dim regVal, exePath, arguments As String
            Dim sOutFeatureClass As String
            regVal = ET_GetInstallPath()
            exePath = (regVal & "\WelmeRio.exe").Replace("\"c, Path.DirectorySeparatorChar)

            If (Not File.Exists(exePath)) Then
                MsgBox("ET GeoWizards not installed or not correctly configured!" & vbCrLf & "Open ET GeoWizards dialog from Windows ==> Settings to correct.")
                Exit Sub
            End If
            Using myProcess As New System.Diagnostics.Process
            arguments = inputList
            ' Each fallback reuses the same Process object and only shortens its arguments. An
            ' exception from the last Start reaches the outer catch, which shows its message.
            Try
                myProcess.StartInfo.FileName = exePath
                myProcess.StartInfo.Arguments = arguments
                myProcess.Start()
            Catch ex As Exception
                Try
                    myProcess.StartInfo.FileName = exePath
                    myProcess.StartInfo.Arguments = Chr(34) & inputListLim & Chr(34)
                    myProcess.Start()
                Catch ex2 As Exception
                    myProcess.StartInfo.FileName = exePath
                    myProcess.StartInfo.Arguments = ""
                    myProcess.Start()
                End Try
            End Try
            Dim pID As Integer = myProcess.Id
            End Using
            My.ArcMap.Application.CurrentTool = Nothing

        Catch ex As Exception
            MsgBox(ex.Message & " " & "ET GeoWizards" & "1")
        End Try



    End Sub

    Protected Overrides Sub OnUpdate()
        ' The button is enabled whenever an ArcMap application object exists, whether or not the
        ' map has layers.
        Enabled = My.ArcMap.Application IsNot Nothing
    End Sub

End Class
