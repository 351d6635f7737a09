Imports WelmeRio

Namespace Global.App
    ''' <summary>
    ''' The last checks before a wizard runs its engine call.
    ''' </summary>
    Friend Module InputValidator
        ''' <summary>
        ''' True when the input layer (and the reference layer, when one is given) opens in OGR;
        ''' otherwise errorText tells which does not, and the wizard shows it in ResultDialog.
        ''' </summary>
        Friend Function CheckLayerSelection(ByVal layer As String, ByRef errorText As String, Optional ByVal reference As String = "") As Boolean
            For Each path As String In {layer, reference}
                If path Is layer OrElse Not String.IsNullOrEmpty(path) Then
                    If Not PathValidator.IsValidPath(path) Then
                        errorText = "The layer does not open: " & path
                        Return False
                    End If
                End If
            Next
            errorText = String.Empty
            Return True
        End Function

        ''' <summary>
        ''' State of the language certificate: none is installed.
        ''' </summary>
        Friend Function sa() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Whether the extension licence the batch tools ask for before a run is present: this install
        ''' is unregistered, so it is not (BatchErase, BatchClip and MergeMulti show their refusal).
        ''' </summary>
        Friend Function checkExtensionLicense() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Whether GDAL/OGR (libgdal) loads and has its vector drivers, which ExportToGeoPackage asks
        ''' before a run.
        ''' </summary>
        Friend Function CheckGdalDll() As Boolean
            Try
                OSGeo.OGR.Ogr.RegisterAll()
                Return OSGeo.OGR.Ogr.GetDriverCount() > 0
            Catch ex As DllNotFoundException
                Return False
            End Try
        End Function
    End Module
End Namespace
