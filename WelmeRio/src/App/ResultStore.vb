Namespace Global.App
    ''' <summary>
    ''' The layers the host passed on the command line and the outputs the wizards made. The host's
    ''' argument lists its layers joined by "*", each item name|index|kind|geometry|path.
    ''' </summary>
    Friend Module ResultStore
        Friend ReadOnly Layers As New List(Of String())
        Friend ReadOnly Results As New List(Of String)
        Friend Property ResultPath As String = ""

        Friend Sub LoadHostLayers(ByVal layerList As String)
            Layers.Clear()
            For Each item As String In layerList.Trim(""""c).Split("*"c)
                Dim parts() As String = item.Split(New Char() {"|"c}, 5)
                If parts.Length = 5 AndAlso parts(4).Trim().Length > 0 Then Layers.Add(parts)
            Next
        End Sub

        Friend Sub SaveResultPath(ByVal path As String)
            ResultPath = path
            Results.Add(path)
        End Sub
    End Module
End Namespace
