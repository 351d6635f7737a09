Namespace My.Resources
    ''' <summary>
    ''' The program's own named text resources (PointGridsInPolygonsWizard). The two tangent angle
    ''' sources are the strings the square grids wizard hands the engine for the same choices
    ''' (StringTable entries 106141 and 106118), which the engine compares with.
    ''' </summary>
    Friend Module Resources
        Friend Const rsAngleFromText As String = "Значение угла"
        Friend Const rsAngleFromAttributeText As String = "Угол из поля"
        Friend ReadOnly rsAngleFromTangent As String = Global.App.StringTable.Lookup(106141)
        Friend ReadOnly rsAngleFromTan4 As String = Global.App.StringTable.Lookup(106118)
        Friend Const rsLayerNameNotFilled As String = "Не задан входной слой"
        Friend Const rsBadLayerName As String = "Не задано имя слоя"
        Friend Const rsLayerForNameNotFound As String = "Слой с таким именем не найден"
        Friend Const rsNoResultLayer As String = "Не задан выходной слой"
        Friend Const rsNoForSizeLayer As String = "Нет слоя для размера ячейки"
        Friend Const rsFieldSizeIsInvalid As String = "Неверный размер ячейки"
        Friend Const rsNoFieldForAngle As String = "Нет поля для угла кадра"
        Friend Const rsSuccessfullyFinish As String = "Выполнено успешно"
        Friend Const rsFinishedWithError As String = "Завершено с ошибкой"
    End Module
End Namespace
