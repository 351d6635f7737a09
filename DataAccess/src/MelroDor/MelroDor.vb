Imports DataAccess

Namespace MelroDor

''' <summary>
''' Messages and options of the overlay, polyline, network and smoothing entry points
''' (CYVOVOOutRun.7, .15, .20 and .21).
''' </summary>
Friend Module MelroDor

    ' CYVOVOOutRun.7: overlay tools; numbered entries read as their own keys
    Friend Const msg2 As String = "msg2"
    Friend Const msg3 As String = "msg3"
    Friend Const msg4 As String = "msg4"
    Friend Const msg8 As String = "msg8"
    ''' <summary>
    ''' The four named msg entries follow the same pattern as the numbered ones: each value is
    ''' exactly its own identifier, so msgQuick holds "msgQuick".
    ''' </summary>
    Friend Const msgBasic As String = "msgBasic"
    Friend Const msgLimited As String = "msgLimited"
    Friend Const msgOutExists As String = "msgOutExists"
    Friend Const msgQuick As String = "msgQuick"
    ''' <summary>
    ''' The gs entries hold digit strings, not numbers: gs3122 is the text "3122", so comparing it
    ''' with an Integer needs a conversion first.
    ''' </summary>
    Friend Const gs3122 As String = "3122"
    Friend Const gs13821 As String = "13821"
    Friend Const gs60242 As String = "60242"

    ' CYVOVOOutRun.15: polyline Z and smoothing tools
    Friend Const cModNameP As String = "CYVOVOOutRun."
    ''' <summary>
    ''' cProcDone, cOpStarted and cOpOK are complete sentences ending in a period. cOpOK has the
    ''' same text as bALG_SmoothPolygonsSuccesOp and INF_OPERAT_SUCCESS, so the text alone does not
    ''' show which entry point finished.
    ''' </summary>
    Friend Const cProcDone As String = "Done."
    Friend Const cOpStarted As String = "Started."
    Friend Const cOpOK As String = "Completed."
    Friend Const cModKeyRun As String = "Run"
    ''' <summary>
    ''' It ends in a space, so detail text added after it stays separate: cArcPartSInvalid &amp;
    ''' "Bad input." gives "The run could not be completed. Bad input."
    ''' bALG_SmoothPolygonsFailureOp, ERR_EXECUTINGTOOL, cmE_UnexpectedProcessingError and the two
    ''' cmU_ messages that end in a space work the same way.
    ''' </summary>
    Friend Const cArcPartSInvalid As String = "The run could not be completed. "
    ''' <summary>
    ''' The number 100 is written into the text, as it is in gcsLargeNetwork and
    ''' bFORM_NotValidTrialVersion_Group100, so a different limit means editing each of these
    ''' strings.
    ''' </summary>
    Friend Const cFeatureLimitExceeded As String = "The input holds more than 100 features."
    Friend Const cFileAlreadyExists As String = "The output dataset already exists."
    Friend Const cInvalidFreedomValue As String = "Invalid freedom value."
    Friend Const cInvalidParamValue As String = "Invalid parameter value."
    Friend Const cInvalidTensionValue As String = "Invalid tension value."
    ''' <summary>
    ''' Same text as gcsAllErrID and bFORM_NotValidTrialVersion. cmU_NoSubModuleLicence_ErrNum
    ''' differs only by its trailing space.
    ''' </summary>
    Friend Const cNetworkNotInit As String = "The licence does not allow this operation."
    Friend Const cTopolayerNotInit As String = "Could not open the input dataset."
    Friend Const cTopolayerNotLine As String = "The input is not a polyline dataset."
    ''' <summary>
    ''' This is ReadOnly, not Const, because a Const needs a compile-time value and Decode is a
    ''' run-time call. The value is set when the module's shared fields are initialised. It passes
    ''' the same argument, 773, as ETGlobals.GEO_POLYLINES.
    ''' </summary>
    Friend ReadOnly cTopolayerTypeLine As String = StringDecoder.Decode(773)
    ''' <summary>
    ''' These are three distinct short tags, one for each smoothing kind the constant names. Since
    ''' the texts differ, a stored tag matches exactly one of them.
    ''' </summary>
    Friend Const cGeomSmoothedByBezier As String = "Bezier"
    Friend Const cGeomSmoothedBySpline As String = "BSpline"
    Friend Const cGeomSmoothedByTension As String = "TSpline"
    Friend Const cGeomRMergedLayer As String = "RMerged"
    Friend Const cGeomFixM As String = "FixM"
    Friend Const cNetZMShpFolder As String = ""

    ' CYVOVOOutRun.20: polygon smoothing and network building
    Friend Const sLABELPOLYLAY As String = "Polygon"
    Friend Const sWSHLINKSLAY As String = "LineString"
    Friend Const bALG_runingSmoothPolygons As String = "Running."
    Friend Const bALG_SmoothPolygonsSuccesOp As String = "Completed."
    Friend Const bALG_SmoothPolygonsFailureOp As String = "The operation failed. "
    ''' <summary>
    ''' The three Bad...UsingDefault texts are warnings that name a fallback. The cInvalid...Value
    ''' errors above give no fallback.
    ''' </summary>
    Friend Const bALG_BadSmoothnessValueUsingDefault As String = "Invalid smoothness value; using the default."
    Friend Const bALG_BadFreedomValueUsingDefault As String = "Invalid freedom value; using the default."
    Friend Const bALG_BadTensionValueUsingDefault As String = "Invalid tension value; using the default."

    ' CYVOVOOutRun.21: network analysis; the separators only build log lines
    Friend Const gsEXEName As String = "App"
    Friend Const gcsCommaDelim As String = ","
    ''' <summary>
    ''' vbTab is a single tab character, so a log line joined with it splits back with one Split on
    ''' gcsTabDelim.
    ''' </summary>
    Friend Const gcsTabDelim As String = vbTab
    Friend Const gcsNetworkName As String = "Network"
    Friend Const gcsNetworkTolerance As String = "Tolerance"
    Friend Const gcsMpointLayerName As String = "Points layer"
    Friend Const gcsBarriersLayerName As String = "Barriers layer"
    Friend Const gcsOriginSLayerName As String = "Origins layer"
    ''' <summary>
    ''' Same text as gcsOriginSLayerName. The two destination names also share one text, and
    ''' gcsFacilitiesNL and gsCustomersNL repeat the facilities and customers names, so a message
    ''' built from either member of a pair reads the same.
    ''' </summary>
    Friend Const gcsOriginMLayerName As String = "Origins layer"
    Friend Const gcsDestinSLayerName As String = "Destinations layer"
    Friend Const gcsDestinMLayerName As String = "Destinations layer"
    Friend Const gcsFacilitiesLayerName As String = "Facilities layer"
    Friend Const gcsCustomersLayerName As String = "Customers layer"
    Friend Const gcsFacilitiesNL As String = "Facilities layer"
    Friend Const gsCustomersNL As String = "Customers layer"
    Friend Const gcsMaxNumFacilities As String = "Maximum number of facilities"
    Friend Const gcsNumFacilitiesd As String = "Number of facilities"
    Friend Const gcsPathFNCAP As String = "Output path"
    Friend Const gcsTSPFNCAP As String = "Output route"
    Friend Const gcsODFNCAP As String = "Output OD matrix"
    Friend Const gcsClosestFacFNCAP As String = "Output closest facilities"
    Friend Const gcsOutNetworkAllocFacFNCAP As String = "Output allocated facilities"
    Friend Const gcsOutNetworkAllocLinkFNCAP As String = "Output allocation links"
    ''' <summary>
    ''' It starts with a colon and a space, so appending it to a layer name makes a full sentence:
    ''' "Roads" &amp; gcsCantFindLayer is "Roads: cannot find the layer." gcsNotDESource works the
    ''' same way.
    ''' </summary>
    Friend Const gcsCantFindLayer As String = ": cannot find the layer."
    Friend Const gcsNotDESource As String = ": the layer is not a point dataset."
    Friend Const gcsAllErrID As String = "The licence does not allow this operation."
    Friend Const gcsLargeNetwork As String = "The network holds more than 100 vertices."

End Module

''' <summary>
''' Messages of the polygon eliminate, adjacency and cleaning entry points (CYVOVOOutRun.18).
''' </summary>
Friend Module CommonConstants
    Friend Const ERR_DATASETNOTFOUND As String = "Cannot find the input dataset."
    Friend Const ERR_VECTORDATASET As String = "The input is not a vector dataset."
    ''' <summary>
    ''' Same text as cFileAlreadyExists, cmE_ErrorOverWrite and bVEC_DatasetAlreadyExists.
    ''' </summary>
    Friend Const ERR_OUTDATASETEXIST As String = "The output dataset already exists."
    Friend Const ERR_EXECUTINGTOOL As String = "Error executing the tool. "
    Friend Const ERR_ELIMINMETHOD As String = "Invalid elimination method."
    Friend Const ERR_INVELININMETHOD As String = "Invalid selection method."
    Friend Const ERR_NOEXPRESSION As String = "No expression given."
    ''' <summary>
    ''' By this text, 0.25 and 1 are accepted ratios, while 0 and 1.5 are not.
    ''' </summary>
    Friend Const ERR_INVALIDPERCENTAGE As String = "The ratio must be greater than 0 and at most 1."
    Friend Const ERR_NOJOINFIELD As String = "No join field given."
    Friend Const INF_RUNNINGTOOL As String = "Running."
    Friend Const INF_OPERAT_SUCCESS As String = "Completed."
    Friend Const INF_SCS_NORMALEND As String = ""
    Friend Const K_BASIC_FEA_OGIS As String = "Basic"
    Friend Const OUTPUTTEXT_P As String = "P"
    ''' <summary>
    ''' The value is upper case. A VB = comparison of strings is case-sensitive by default, so
    ''' "vector" would not match it.
    ''' </summary>
    Friend Const VECTOR_DATASET_TYPE As String = "VECTOR"
    ''' <summary>
    ''' The six s_ values are single PascalCase words with no spaces, and matching them with =
    ''' likewise needs the same letter case.
    ''' </summary>
    Friend Const s_SELECT_BY_ATTRIBUTES As String = "SelectByAttributes"
    Friend Const s_AREA_SMALLEST_PERC As String = "AreaSmallestPercent"
    Friend Const s_PERIM_SMALLEST_PERC As String = "PerimeterSmallestPercent"
    Friend Const s_LARGEST_AREA As String = "LargestArea"
    Friend Const s_LARGEST_PERIM As String = "LargestPerimeter"
    Friend Const s_LARGEST_COMMON_BOR As String = "LargestCommonBorder"
End Module

''' <summary>
''' Geometry kinds and localised messages of the geometry converters (CYVOVOOutRun.16): the GEO_
''' kinds are GetDatasetType's codes; LOC_ entries read as their own keys.
''' </summary>
Friend Module ETGlobals
    ''' <summary>
    ''' These are fields, not constants, because their values come from StringDecoder.Decode at run
    ''' time. Each passes a different argument.
    ''' </summary>
    Friend ReadOnly GEO_POINTS As String = StringDecoder.Decode(324)
    Friend ReadOnly GEO_MULTIPOINTS As String = StringDecoder.Decode(335)
    Friend ReadOnly GEO_POLYLINES As String = StringDecoder.Decode(773)
    Friend ReadOnly GEO_POLYGONS As String = StringDecoder.Decode(790)
    Friend Const GEO_ESRI_SHAPEFILE As String = "ESRI Shapefile"
    ''' <summary>
    ''' It includes the leading dot, the same form Path.GetExtension returns, so "report" &amp;
    ''' DOT_TXT gives "report.txt".
    ''' </summary>
    Friend Const DOT_TXT As String = ".txt"
    Friend Const LOC_GEN001 As String = "LOC_GEN001"
    Friend Const LOC_GEN002 As String = "LOC_GEN002"
    Friend Const LOC_GEN004 As String = "LOC_GEN004"
    Friend Const LOC_GEN036 As String = "LOC_GEN036"
    Friend Const LOC_GEN037 As String = "LOC_GEN037"
    Friend Const LOC_GEN045 As String = "LOC_GEN045"
    Friend Const LOC_GEN050 As String = "LOC_GEN050"
    Friend Const LOC_GEN052 As String = "LOC_GEN052"
    Friend Const LOC_GEN053 As String = "LOC_GEN053"
    Friend Const LOC_GEN064 As String = "LOC_GEN064"
End Module

''' <summary>
''' Errors of the tiles and points-in-polygons entry points (CYVOVOOutRun.2).
''' </summary>
Friend Module cyvoVoErrorEnums
    Friend Const cmE_ErrorOverWrite As String = "The output dataset already exists."
    Friend Const cmE_UnexpectedProcessingError As String = "Unexpected processing error. "
End Module

''' <summary>
''' User messages of CYVOVOOutRun.2.
''' </summary>
Friend Module cyvoVoUserMsgEnums
    Friend Const cmU_CouldNotComplete_ErrNum As String = "The operation could not be completed. "
    Friend Const cmU_NoSubModuleLicence_ErrNum As String = "The licence does not allow this operation. "
    Friend Const cmU_ParameterError As String = "Invalid parameter."
End Module

''' <summary>
''' Warnings of CYVOVOOutRun.2.
''' </summary>
Friend Module cyvoVoWarningEnums
    ''' <summary>
    ''' The only entry of this module. Unlike the cmU_ user messages, it reports a run that finished
    ''' with warnings rather than a failure.
    ''' </summary>
    Friend Const cmU_WarningOperationCompleted As String = "The operation completed with warnings."
End Module

''' <summary>
''' Tile types and tile size meanings, as the tiles wizard passes them (lower case).
''' </summary>
Friend Module cyvoVoOutNames
    ''' <summary>
    ''' These values are compared as written, so a caller holding "SqTile" would not match
    ''' cmO_SQUAREGRID with a case-sensitive =.
    ''' </summary>
    Friend Const cmO_SQUAREGRID As String = "sqtile"
    Friend Const cmO_HEXAGONGRID As String = "hextile"
    Friend Const cmO_TRIANGULARGRID As String = "tritile"
    Friend Const cmO_HEXAGONWIDTH As String = "sizeside"
    Friend Const cmO_HEXAGONSIDELENGTH As String = "sizediameter"
    Friend Const cmO_DISTANCELIMIT As String = "sizearea"
End Module

''' <summary>
''' Messages of the polygon smoothing entry points (CYVOVOOutRun.20).
''' </summary>
Friend NotInheritable Class cGWUtil
    ''' <summary>
    ''' Const members of a class are implicitly Shared, so code reads them as
    ''' cGWUtil.bFERR_OpeningInDs without creating an instance. NotInheritable means no class can
    ''' derive from this one.
    ''' </summary>
    Friend Const bFERR_OpeningInDs As String = "Could not open the input dataset."
    Friend Const bFERR_InvalidGeomType As String = "The input has the wrong geometry type."
    Friend Const bFORM_NotValidTrialVersion As String = "The licence does not allow this operation."
    Friend Const bFORM_NotValidTrialVersion_Group100 As String = "The input holds more than 100 features."
End Class

''' <summary>
''' Holds two constants, read through the class name in the same way as cGWUtil's, for example
''' cGVUtil.bVEC_CreateFeatureClassFailure.
''' </summary>
Friend NotInheritable Class cGVUtil
    Friend Const bVEC_CreateFeatureClassFailure As String = "Could not create the output dataset."
    Friend Const bVEC_DatasetAlreadyExists As String = "The output dataset already exists."
End Class

''' <summary>
''' Type name the smoothing worker gives its output.
''' </summary>
Friend NotInheritable Class etVecDSI
    ''' <summary>
    ''' Same text as MelroDor.sLABELPOLYLAY.
    ''' </summary>
    Friend Const cgADSITypeName As String = "Polygon"
End Class

''' <summary>
''' Module ids for licence reports.
''' </summary>
Friend Enum enuMODID
    ''' <summary>
    ''' The only member. Its value is 1, so an enuMODID variable left at its default of 0 matches no
    ''' named member.
    ''' </summary>
    rtView = 1
End Enum

End Namespace
