Namespace DataAccess
''' <summary>
''' The private constructor prevents instances, and the Private constants are readable only inside
''' this class.
''' </summary>
Friend NotInheritable Class Tolerances

    ''' <summary>
    ''' Const values are fixed at compile time and cannot change at run time. The later names come
    ''' in four groups of three, each with the suffixes A, B and C.
    ''' </summary>
    Private Const Epsilon As Double = 1.11022302462516E-16
    Private Const ResultErrBound As Double = 3.330669073875481E-16
    Private Const CcwErrBoundA As Double = 3.330669073875482E-16
    Private Const CcwErrBoundB As Double = 2.2204460492503215E-16
    ''' <summary>
    ''' In each group, the C bound is about 1E-31, far smaller than the A and B bounds of that
    ''' group, which are about 1E-16 to 1E-15.
    ''' </summary>
    Private Const CcwErrBoundC As Double = 1.1093356479670557E-31
    Private Const O3dErrBoundA As Double = 7.771561172376127E-16
    Private Const O3dErrBoundB As Double = 3.3306690738754834E-16
    Private Const O3dErrBoundC As Double = 3.2047474274603845E-31
    Private Const IccErrBoundA As Double = 1.1102230246251613E-15
    Private Const IccErrBoundB As Double = 4.440892098500646E-16
    Private Const IccErrBoundC As Double = 5.423418723394497E-31
    Private Const IspErrBoundA As Double = 1.7763568394002587E-15
    Private Const IspErrBoundB As Double = 5.551115123125809E-16
    Private Const IspErrBoundC As Double = 8.751425667295675E-31

    Private Sub New()
    End Sub

End Class
End Namespace
