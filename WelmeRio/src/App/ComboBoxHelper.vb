Imports WelmeRio

Namespace Global.App
    ''' <summary>
    ''' Fills a wizard's combo box with a layer's field names. Each function stands here once.
    ''' </summary>
    Friend Module ComboBoxHelper
        Friend Sub FillCoboboxWithAllFieldNames(ByVal combo As ComboBox, ByVal layer As String)
            combo.Items.Clear()
            Dim names As List(Of String) = FieldService.GetFieldNamesList(layer, String.Empty, False)
            If names IsNot Nothing Then combo.Items.AddRange(names.ToArray())
        End Sub

        ''' <summary>
        ''' The default entry first (selected), then the layer's field names.
        ''' </summary>
        Friend Sub FillDirectionsField(ByVal combo As ComboBox, ByVal layer As String, ByVal defaultItem As String)
            FillCoboboxWithAllFieldNames(combo, layer)
            combo.Items.Insert(0, defaultItem)
            combo.SelectedIndex = 0
        End Sub
    End Module
End Namespace
