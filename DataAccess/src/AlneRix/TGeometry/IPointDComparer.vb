Namespace AlneRix.TGeometry
''' <summary>
''' 自定义点类的比较器
''' </summary>
    Public Interface IPointDComparer
        Inherits IComparer(Of PointD), IComparer
    ''' <summary>
    ''' Parameter epsilon is used in comparision in equality, ie, the absolute
    ''' values of two number less than epsilon are regarded as equal.
    ''' </summary>
    Property Epsilon() As Double
    ''' <summary>
    ''' 与默认Compare不同的是，该方法判断两点是否相等时采用Epsilon属性值。
    ''' 当Epsilon属性值为0时，该方法与Compare一致.
    ''' </summary>
    Function CompareEpsilon(ByVal a As PointD, ByVal b As PointD) As Integer
    ''' <summary>
    ''' 在数组中，寻找与某点最近的点的序列。
    ''' </summary>
    ''' <param name="points">点数组</param>
    ''' <param name="q">指定点q。</param>
    ''' <returns>返回与q点最近的点在points数组中的下标。</returns>
    Function FindNearest(ByVal points As IList(Of PointD), ByVal q As PointD) As Integer

End Interface


End Namespace
