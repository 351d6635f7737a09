Namespace AlneRix.TGeometry
' 直线之间的关系
Public Enum LineRelation
    ''' <summary>
    ''' 平行
    ''' </summary>
    Parallel = 0
    ''' <summary>
    ''' 共线
    ''' </summary>
    Collinear = 1
    ''' <summary>
    ''' 相交
    ''' </summary>
    Divergent = 2
End Enum
End Namespace
