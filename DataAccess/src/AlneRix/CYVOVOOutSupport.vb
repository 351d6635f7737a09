Imports DataAccess

Namespace AlneRix
''' <summary>
''' Messages and options of the grid, point and geometry entry points (CYVOVOOutRun.2, .3, .11 and
''' .14). Being in namespace AlneRix, they are visible to every part of CYVOVOOutRun.
''' </summary>
Friend Module CYVOVOOutSupport

    ' CYVOVOOutRun.2: tiles and points in polygons
    Friend Const Done As String = "Done."
    Friend Const DS_RestrictedDataset As String = "The reference dataset is restricted."
    Friend Const cDSP_RestrictedDataset As String = "No reference dataset; the output gets no spatial reference."
    Friend Const RG_BadVectorData_NxNCellSize As String = "The extent has no width or height."

    ' CYVOVOOutRun.3: the project name that prefixes procedure names
    Friend Const gsProjectName As String = "App"
    Friend Const gcProjNameEngl As String = "App"

    ' CYVOVOOutRun.11: the polygon commands need a polygon input
    Friend ReadOnly ET_FILE As String = StringDecoder.Decode(790)
    Friend Const GWBasicItem As String = "GWBasic"

    ' CYVOVOOutRun.14: polyline tools
    Friend Const geomPOLYLINE As String = "LineString"
    Friend Const geomMPOLYLINE As String = "MultiLineString"
    Friend Const gSBLANKSTRING As String = ""
    Friend Const gFIELDMAPDELIMITER As String = "|"
    Friend Const gsFREEOPERATION As String = "Free operation"
    Friend Const gUSERSTATUSSTARTEDFNC As String = "Started."
    Friend Const gUSERSTATUSENDEDFNC As String = "Finished."
    Friend Const gERRORFAILED As String = "The operation failed. "
    Friend Const gERRORFREEFUNCNOTAVAILABLE As String = "This function is not available in the free version. "
    Friend Const gERRORNOEXTENSION As String = "The extension is not available. "
    Friend Const gERRORNOTTARGETGEOMETRY As String = "The input is not a polyline dataset."
    Friend Const gERROROUTDATASETEXISTS As String = "The output dataset already exists. "
    Friend Const gERRORSLICEBADNET1 As String = "The input holds more than 100 features. "
    Friend Const gERRORUNABLETOOPENDATASET As String = "Unable to open the input dataset."
    Friend Const gERRORUNABLETOOPENREFDATASET As String = "Unable to open the reference dataset."

End Module

''' <summary>
''' Geometry kind the polygon tools expect, as DatasetKind.GetDatasetType answers it.
''' </summary>
Friend NotInheritable Class cyvoVoGeoTypeExpected
    Friend Shared ReadOnly Polygon As String = StringDecoder.Decode(790)
End Class

''' <summary>
''' Point options of PolylinesToPoints, as the wizard passes them (compared in upper case).
''' </summary>
Friend NotInheritable Class TorvaRiaWareTypes
    Friend Const PLPT_OPT_VERTEX As String = "vertices"
    Friend Const PLPT_OPT_DN As String = "nodes"
    Friend Const PLPT_OPT_EVERY As String = "middle"
End Class

End Namespace
