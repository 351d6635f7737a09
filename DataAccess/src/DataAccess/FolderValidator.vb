Namespace DataAccess
''' <summary>
''' Output names and the engine's temp folder (the TempPath setting that ralleTra's ETLogs reads).
''' </summary>
Friend Module FolderValidator

    ''' <summary>
    ''' File name part of a path ("C:\data\out.shp" gives "out.shp").
    ''' </summary>
    Friend Function sFileName(ByVal sPath As String) As String
        Return IO.Path.GetFileName(sPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
    End Function

    ''' <summary>
    ''' The path without its extension ("C:\data\out.shp" gives "C:/data/out").
    ''' </summary>
    Friend Function DropExtensionFromPath(ByVal sPath As String) As String
        Dim sNorm As String = sPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Return IO.Path.Combine(IO.Path.GetDirectoryName(sNorm), IO.Path.GetFileNameWithoutExtension(sNorm))
    End Function

    ''' <summary>
    ''' Stores sPath under the folder setting sSetting.
    ''' </summary>
    Friend Function ChangeFolder(ByVal sSetting As String, ByVal sPath As String) As Boolean
        Return ralleTra.ETLogs.ET_WriteSetting(sSetting, sPath)
    End Function

    ''' <summary>
    ''' Points the temp folder back at ET_Temp under the user's temp folder.
    ''' </summary>
    Friend Function RestoreDefaultFolder() As Boolean
        Return ralleTra.ETLogs.ET_SetWinTempPath()
    End Function

End Module
End Namespace
