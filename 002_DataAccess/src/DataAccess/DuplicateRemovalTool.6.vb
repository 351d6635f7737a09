Option Strict On

' Workers of DuplicateRemovalTool that the entry points of AlneRix/CYVOVOOutRun.6.vb call.

Namespace DataAccess
Partial Module DuplicateRemovalTool

    ''' <summary>
    ''' Copies the mapped source fields onto the target features they relate to; the entry passes True as bOption.
    ''' </summary>
    Public Function CTransferAttributes(ByVal pSourceDS As DatasetHandle, ByVal pTargetDS As DatasetHandle,
                                        ByVal sOutFName As String,
                                        ByVal dicTargetFieldMap As Dictionary(Of String, String),
                                        ByVal bOption As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Appends every listed dataset into a copy of the base schema.
    ''' </summary>
    Public Function CMergeMulti(ByVal pBaseDS As DatasetHandle, ByVal lstMergeDTName As List(Of String),
                                ByVal sOutFName As String, ByVal sOutput As String, ByVal sListFlag As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes one dataset per separator feature, named sPrefix plus its sField value, with the input features inside it.
    ''' </summary>
    Public Function CSplitByLocation(ByVal pInDS As DatasetHandle, ByVal pSeparatorDS As DatasetHandle,
                                     ByVal sOutWorkspaceName As String, ByVal sField As String,
                                     ByVal sPrefix As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes one dataset per distinct sField value, named with sPrefix.
    ''' </summary>
    Public Function CSplitByAttributes(ByVal pInDS As DatasetHandle, ByVal sOutWorkspaceName As String,
                                       ByVal sField As String, ByVal sPrefix As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Clips ("CLIP_") or erases ("ERASE_") each listed dataset with the clip polygons into the workspace.
    ''' </summary>
    Public Function CBatchClip(ByVal pClipDS As DatasetHandle, ByVal lstInDTName As List(Of String),
                               ByVal sOutWorkspaceName As String, ByVal sSuffix As String,
                               ByVal sOperationPrefix As String, ByVal bForceTopology As Boolean) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Keeps the parts of each input that the other does not cover.
    ''' </summary>
    Public Function CSymmetricalDifference(ByVal pInDS As DatasetHandle, ByVal pMergeDS As DatasetHandle,
                                           ByVal sOutFName As String, ByVal bAllAttributes As Boolean,
                                           ByVal sSubsysName As String, ByVal sSubsysCode As String,
                                           ByVal bForceTopology As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Merges two layers, resolving overlaps by iMergeOption (-1 none, 0 first, 1 last, 2 new).
    ''' </summary>
    Public Function CAdvancedMerge(ByVal pInDS As DatasetHandle, ByVal pMergeDS As DatasetHandle,
                                   ByVal sOutFName As String, ByVal iMergeOption As Short,
                                   ByVal bAllAttributes As Boolean, ByVal bForceTopology As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
