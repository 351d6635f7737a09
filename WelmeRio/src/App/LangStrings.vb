Namespace Global.App
    ' Stand-ins for the wizards' hidden string modules (Lang, Lng, MSG, LangCommon): the strings are
    ' not decoded, so each member gives its own name as text (Lang.c742 = "c742"), as StringTable.Lookup
    ' gives its key. Only the members the wizards in the build read.

    Friend Module Lang
        Friend Const cTable As String = "cTable"
        Friend Const c742 As String = "c742"
        Friend Const c743 As String = "c743"
        Friend Const c1184 As String = "c1184"
        Friend Const c1185 As String = "c1185"
        Friend Const c1753 As String = "c1753"
        Friend Const c1923 As String = "c1923"
        Friend Const c2306 As String = "c2306"
        Friend Const c2307 As String = "c2307"
        Friend Const c2672 As String = "c2672"
        Friend Const c2676 As String = "c2676"
        Friend Const c2679 As String = "c2679"
        Friend Const c3245 As String = "c3245"
        Friend Const c3246 As String = "c3246"
        Friend Const c3260 As String = "c3260"
        Friend Const c3261 As String = "c3261"

        ' MultipointToPolylineWizard's result texts (Lang.NameServ.labResOK).
        Friend NotInheritable Class NameServ
            Friend Const labResOK As String = "labResOK"
            Friend Const labResError As String = "labResError"
        End Class
    End Module

    Friend Module Lng
        Friend Const _1102 As String = "_1102"
        Friend Const _1108 As String = "_1108"
    End Module

    Friend Module MSG
        Friend Const _734 As String = "_734"
        Friend Const _1157 As String = "_1157"
    End Module

    Friend Module LangCommon
        Friend Const s8183 As String = "s8183"
        Friend Const s8196 As String = "s8196"
        Friend Const mp11 As String = "mp11"
        Friend Const mp62 As String = "mp62"
        Friend Const mp650 As String = "mp650"
        Friend Const mp651 As String = "mp651"
    End Module

    ' ImportMapInfoWizard's hidden strings (help folder, result texts).
    Friend Module vrc
        Friend Const dpulsX As String = "dpulsX"
        Friend Const lrc As String = "lrc"
        Friend Const lrci As String = "lrci"
    End Module

    ' Points2PiesWizard's hidden result texts (g.m.res_ok).
    Friend Module g
        Friend Class m
            Friend Const res_ok As String = "res_ok"
            Friend Const res_er As String = "res_er"
        End Class
    End Module
End Namespace
