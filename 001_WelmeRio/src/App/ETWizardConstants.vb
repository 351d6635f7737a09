Namespace Global.GeoCore
    ''' <summary>
    ''' The wizards' field-list filter for numeric fields (DissolveEventsWizard): the same filter as the
    ''' other wizards' StringTable.Lookup(8196), so FieldService lists every field for it.
    ''' </summary>
    Friend Module ETWizardConstants
        Friend ReadOnly numericalFields As String = App.StringTable.Lookup(8196)
    End Module
End Namespace
