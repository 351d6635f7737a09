Namespace My

    ''' <summary>
    ''' The ArcMap application the add-in runs in (My.ArcMap of the add-in template): the host hands it over when
    ''' it loads the add-in.
    ''' </summary>
    Friend Module ArcMap
        Friend ReadOnly Property Application As ESRI.ArcGIS.Framework.IApplication
            Get
                Return TryCast(ESRI.ArcGIS.Desktop.AddIns.AddIn.Hook, ESRI.ArcGIS.Framework.IApplication)
            End Get
        End Property
    End Module

End Namespace
