Namespace AlneRix.TGeometry
    ''' <summary>
    ''' 点和有向线段的位置关系
    ''' </summary>
    Public Enum LineLocation
        ''' <summary>
        ''' Values are distinct bits, so a position and a side can be combined, e.g. Between Or Left
        ''' = 36.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' 在Start点之前
        ''' </summary>
        Before = 1
        Start = 2
        ''' <summary>
        ''' 在Start和End点之间
        ''' </summary>
        Between = 4
        [End] = 8
        ''' <summary>
        ''' 在End点之后
        ''' </summary>
        After = 16
        ''' <summary>
        ''' 直线左边
        ''' </summary>
        Left = 32
        ''' <summary>
        ''' 直线右边
        ''' </summary>
        Right = 64
    End Enum
End Namespace
