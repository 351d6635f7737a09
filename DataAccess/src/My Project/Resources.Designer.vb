'------------------------------------------------------------------------------
' Strongly typed access to My Project/Resources.resx, in the form Visual Studio generates it.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property StrStartProcess() As String
            Get
                Return ResourceManager.GetString("StrStartProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StrProcessEnd() As String
            Get
                Return ResourceManager.GetString("StrProcessEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgSuccess() As String
            Get
                Return ResourceManager.GetString("msgSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgFail() As String
            Get
                Return ResourceManager.GetString("msgFail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrCantOpenDatasetInProcess() As String
            Get
                Return ResourceManager.GetString("ErrCantOpenDatasetInProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrCapCheckOutFirst() As String
            Get
                Return ResourceManager.GetString("ErrCapCheckOutFirst", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrNotLicensed() As String
            Get
                Return ResourceManager.GetString("ErrNotLicensed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrNotLicensedFeatCnt() As String
            Get
                Return ResourceManager.GetString("ErrNotLicensedFeatCnt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrOutXGDB() As String
            Get
                Return ResourceManager.GetString("ErrOutXGDB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrPolygonDataset() As String
            Get
                Return ResourceManager.GetString("ErrPolygonDataset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrArcDataset() As String
            Get
                Return ResourceManager.GetString("ErrArcDataset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrLabelDataset() As String
            Get
                Return ResourceManager.GetString("ErrLabelDataset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StrSettingDefaultDistances() As String
            Get
                Return ResourceManager.GetString("StrSettingDefaultDistances", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StrSettingDefaultWidths() As String
            Get
                Return ResourceManager.GetString("StrSettingDefaultWidths", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CapCleanPgns() As String
            Get
                Return ResourceManager.GetString("CapCleanPgns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CapBuildPgns() As String
            Get
                Return ResourceManager.GetString("CapBuildPgns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property capAggrPgns() As String
            Get
                Return ResourceManager.GetString("capAggrPgns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property capConcaveHull() As String
            Get
                Return ResourceManager.GetString("capConcaveHull", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property capConvPgnToCntrln() As String
            Get
                Return ResourceManager.GetString("capConvPgnToCntrln", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property capDensifyPolygons() As String
            Get
                Return ResourceManager.GetString("capDensifyPolygons", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property capGeneralizePolygons() As String
            Get
                Return ResourceManager.GetString("capGeneralizePolygons", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogCleanPgns() As String
            Get
                Return ResourceManager.GetString("LogCleanPgns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogBuildPgns() As String
            Get
                Return ResourceManager.GetString("LogBuildPgns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogAggrPgns() As String
            Get
                Return ResourceManager.GetString("LogAggrPgns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogConcaveHull() As String
            Get
                Return ResourceManager.GetString("LogConcaveHull", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogConvPgnToCntrln() As String
            Get
                Return ResourceManager.GetString("LogConvPgnToCntrln", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogDensifyPolygons() As String
            Get
                Return ResourceManager.GetString("LogDensifyPolygons", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogGeneralizePolygons() As String
            Get
                Return ResourceManager.GetString("LogGeneralizePolygons", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
