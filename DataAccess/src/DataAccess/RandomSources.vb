Namespace DataAccess
Module RandomSources

    Function DegreesToRadians(ByVal degrees As Double) As Double
        ' Scales by pi/180, so 180 degrees gives pi and 90 gives pi/2.
        Return degrees * Math.PI / 180.0
    End Function

End Module
End Namespace
