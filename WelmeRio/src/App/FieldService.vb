Imports WelmeRio
Imports OSGeo

Namespace Global.App
    ''' <summary>
    ''' Field metadata of a layer over OGR. Field types are OGR's type names read from the data
    ''' (Integer, Integer64, Real, String, Date ...). Each function stands here once.
    ''' </summary>
    Friend Module FieldService

        ''' <summary>
        ''' The names of the layer's fields whose type matches typeFilter: an OGR type name, or
        ''' "Numeric" for Integer, Integer64 and Real; any other filter lists every field. Nothing
        ''' when the layer does not open. The wizards pass flag True for link and ID field lists; the
        ''' list is the same.
        ''' </summary>
        Friend Function GetFieldNamesList(ByVal layer As String, ByVal typeFilter As String, ByVal flag As Boolean) As List(Of String)
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return Nothing
            Try
                Dim defn As OGR.FeatureDefn = handle.Layer.GetLayerDefn()
                Dim names As New List(Of String)
                For i As Integer = 0 To defn.GetFieldCount() - 1
                    Dim fld As OGR.FieldDefn = defn.GetFieldDefn(i)
                    If MatchesType(If(typeFilter, "").Trim(), fld) Then names.Add(fld.GetName())
                Next
                Return names
            Finally
                handle.Close()
            End Try
        End Function

        Private ReadOnly OgrTypeNames() As String = {"Integer", "IntegerList", "Real", "RealList", "String", "StringList", "Binary", "Date", "Time", "DateTime", "Integer64", "Integer64List"}

        Private Function MatchesType(ByVal typeFilter As String, ByVal fld As OGR.FieldDefn) As Boolean
            Dim type As OGR.FieldType = fld.GetFieldType()
            If String.Equals(typeFilter, "Numeric", StringComparison.OrdinalIgnoreCase) Then
                Return type = OGR.FieldType.OFTInteger OrElse type = OGR.FieldType.OFTInteger64 OrElse type = OGR.FieldType.OFTReal
            End If
            If Not OgrTypeNames.Contains(typeFilter, StringComparer.OrdinalIgnoreCase) Then Return True
            Return String.Equals(typeFilter, fld.GetFieldTypeName(type), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' True when the layer has a field of that name (case-insensitive).
        ''' </summary>
        Friend Function CheckFieldExistence(ByVal layer As String, ByVal fieldName As String) As Boolean
            Dim width, precision As Integer
            Return GetFieldTypeName(layer, fieldName, width, precision).Length > 0
        End Function

        ''' <summary>
        ''' The OGR type name of a field, with its width and precision; "" when the layer or the field
        ''' is not found.
        ''' </summary>
        Friend Function GetFieldTypeName(ByVal layer As String, ByVal fieldName As String, ByRef width As Integer, ByRef precision As Integer) As String
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing OrElse fieldName Is Nothing Then Return String.Empty
            Try
                Dim defn As OGR.FeatureDefn = handle.Layer.GetLayerDefn()
                For i As Integer = 0 To defn.GetFieldCount() - 1
                    Dim fld As OGR.FieldDefn = defn.GetFieldDefn(i)
                    If String.Equals(fld.GetName(), fieldName.Trim(), StringComparison.OrdinalIgnoreCase) Then
                        width = fld.GetWidth()
                        precision = fld.GetPrecision()
                        Return fld.GetFieldTypeName(fld.GetFieldType())
                    End If
                Next
                Return String.Empty
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' RedefineFieldsWizard: a typed field name made usable. Characters other than letters, digits
        ''' and "_" become "_", and a name already taken (usedNames in upper case, or one of the
        ''' ";"-separated fields of the output) gets "_1", "_2" ... appended.
        ''' </summary>
        Friend Function ReplaceSymbols(ByVal name As String, ByVal usedNames As List(Of String), ByVal outputFields As String) As String
            Dim clean As String = New String(name.Select(Function(c) If(Char.IsLetterOrDigit(c) OrElse c = "_"c, c, "_"c)).ToArray())
            Dim taken As New List(Of String)(usedNames)
            taken.AddRange(If(outputFields, "").ToUpper().Split(";"c))
            Dim result As String = clean
            Dim n As Integer = 0
            While clean.Length > 0 AndAlso taken.Contains(result.ToUpper())
                n += 1
                result = clean & "_" & n
            End While
            Return result
        End Function

        ''' <summary>
        ''' The result text of a route event run that did not return 0 (DissolveEventsWizard); the
        ''' engine logs the reason.
        ''' </summary>
        Friend Function CreateEventFLstatsMessage(ByVal stats As Integer) As String
            Return "Route event dissolve failed (result " & stats & "); the log holds the reason."
        End Function
    End Module
End Namespace
