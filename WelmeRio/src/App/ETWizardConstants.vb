Namespace Global.GeoCore
    ''' <summary>
    ''' The wizards' field-list filter for numeric fields (DissolveEventsWizard): the same filter as the
    ''' other wizards' StringTable.Lookup(8196), so FieldService lists every field for it.
    ''' </summary>
    Friend Module ETWizardConstants
        Friend ReadOnly numericalFields As String = App.StringTable.Lookup(8196)

        ''' <summary>
        ''' The bare names TransferPolygonAttributesWizard and SplitByLocationWizard use (both import
        ''' GeoCore). Help files take the places the sibling wizards give StringTable entries 26263 (the
        ''' URL start) and 44614 (the help file); the rest are the values the engine reads or the data holds.
        ''' </summary>
        Friend ReadOnly msHELP_HTML2 As String = App.StringTable.Lookup(44614)
        Friend ReadOnly HELP_AB2PIxml As String = App.StringTable.Lookup(44614)
        Friend ReadOnly HELPFILE_START As String = App.StringTable.Lookup(26263)
        Friend Const HELPFILE_END As String = "#SplitByLocation"

        ' Transfer rules: "field=rule;" entries the engine's TransferAttributes splits on ";" and on
        ' the first "=", with the rule words its worker compares with.
        Friend Const gcsPAIRSEPARATOR As String = ";"
        Friend Const gcsFIELDSEPARATOR As String = "="
        Friend Const gcsValueEqual As String = "ValueEqual"
        Friend Const gcsNullNot As String = "NullNot"
        Friend Const gcsNullEqual As String = "NullEqual"

        ' Field kinds as FieldService.GetFieldTypeName reads them from the data (OGR type names). OGR
        ' lists no geometry among a layer's fields, so no field has the geometry kind. Any filter but
        ' an OGR type name or "Numeric" lists every field.
        Friend Const msHASIDSTRING As String = ""
        Friend Const msGEOFIELDSTRING As String = "Geometry"
        Friend Const msNUMBERFIELDSTRING As String = "Real"
        Friend Const msTEXTFIELDSTRING As String = "String"

        ''' <summary>The engine entry points' return codes: 0 on success.</summary>
        Friend Enum ResultCode
            Success = 0
        End Enum

        ''' <summary>The text added to a failure message for an entry point's return code.</summary>
        Friend Function GetStringWarning(ByVal code As Integer) As String
            Return " (result " & code & "; the log holds the reason)"
        End Function
    End Module
End Namespace
