' Holds π, computed as 4 × atan(1) because atan(1) is π/4.
Namespace DataAccess
Module MathConstants

    Private etr_PI As Double = 4 * Math.Atan(1)

End Module
End Namespace
