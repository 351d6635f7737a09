Namespace Global.App
    ''' <summary>
    ''' Shows the outcome of a wizard's run (labRes) after Finish; the wizards reach its default
    ''' instance as AppContext.MainForms.ResultDialog and set the text, position and owner. OK closes
    ''' it.
    ''' </summary>
    Partial Friend Class ResultDialog
    End Class
End Namespace
