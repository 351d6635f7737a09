' Exposes the ArcGIS Pro module as a lazily cached singleton, found once through the framework by
' its module ID, and allows the framework to unload it.
Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Framework.Contracts

Friend Class RunCYVOVO
    Inherits [Module]

    Private Shared Property _this As Object

    Public Shared ReadOnly Property Current() As RunCYVOVO
        Get
            ' If the lookup returns Nothing, the cache stays empty and the next call retries the
            ' lookup.
            If _this Is Nothing Then _this = DirectCast(FrameworkApplication.FindModule("VelriVanForPro_Module"), RunCYVOVO)
            Return DirectCast(_this, RunCYVOVO)
        End Get
    End Property

    Protected Overrides Function CanUnload() As Boolean
        Return True
    End Function

End Class
