Namespace DataAccess
''' <summary>
''' Reads the list arguments of the entry points: plain lists (layer or dataset names), field lists
''' checked against a dataset, and "field=rule" lists (update rules, field pairs).
''' </summary>
Friend Module UpdateRuleParser

    ''' <summary>
    ''' Separators a list may use when the one given is not in the text (the wizards join with
    ''' Chr(0), line feeds, semicolons or commas).
    ''' </summary>
    Private ReadOnly ListSeparators As String() = {ChrW(0), vbCrLf, vbLf, ";", ","}

    ''' <summary>
    ''' Separators between a field and its rule or paired field.
    ''' </summary>
    Private ReadOnly PairSeparators As Char() = {"="c, ":"c, "/"c, ControlChars.Tab}

    ''' <summary>
    ''' Splits a list on sSeparator, or, when the text does not hold it, on the first of Chr(0),
    ''' line feed, ";" or "," that it holds. Entries are trimmed and empty ones dropped.
    ''' </summary>
    Friend Function SplitList(ByVal sList As String, Optional ByVal sSeparator As String = "") As List(Of String)
        Dim result As New List(Of String)
        If String.IsNullOrEmpty(sList) Then Return result
        Dim sSep As String = sSeparator
        If String.IsNullOrEmpty(sSep) OrElse Not sList.Contains(sSep) Then
            sSep = ListSeparators.FirstOrDefault(Function(s) sList.Contains(s))
        End If
        Dim parts As String() = If(sSep Is Nothing, New String() {sList}, sList.Split(New String() {sSep}, StringSplitOptions.None))
        For Each sPart As String In parts
            If sPart.Trim().Length > 0 Then result.Add(sPart.Trim())
        Next
        Return result
    End Function

    ''' <summary>
    ''' The listed names that are fields of ds, in list order and spelt as ds spells them; names
    ''' that are not fields are dropped. The list is split on the wizards' separators, and on
    ''' sSeparator only when it holds none of them and is no field name (some callers pass a word or
    ''' "0" there that is no separator).
    ''' </summary>
    Friend Function ParseFieldList(ByVal ds As DatasetHandle, ByVal sList As String, ByVal sSeparator As String) As List(Of String)
        Dim result As New List(Of String)
        Dim names As List(Of String) = SplitList(sList)
        If names.Count = 1 AndAlso FindField(ds, names(0)) Is Nothing Then names = SplitList(sList, sSeparator)
        For Each sName As String In names
            Dim sField As String = FindField(ds, sName)
            If sField IsNot Nothing AndAlso Not result.Contains(sField) Then result.Add(sField)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Entries "field=rule" (or field:rule, field/rule, field TAB rule, or field, entry 7802, rule
    ''' as the wizards' grids join them) keyed by the fields of ds they name; an entry without a
    ''' rule maps to "". Entries naming no field of ds are dropped.
    ''' </summary>
    Friend Function ParseUpdateRules(ByVal ds As DatasetHandle, ByVal sList As String, ByVal sSeparator As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim sGridPair As String = StringDecoder.Decode(7802)
        For Each sEntry As String In SplitList(sList, sSeparator)
            Dim k As Integer = sEntry.IndexOf(sGridPair, StringComparison.Ordinal)
            Dim iSkip As Integer = sGridPair.Length
            If k < 0 Then
                k = sEntry.IndexOfAny(PairSeparators)
                iSkip = 1
            End If
            Dim sField As String = FindField(ds, If(k < 0, sEntry, sEntry.Substring(0, k)).Trim())
            If sField IsNot Nothing Then result(sField) = If(k < 0, String.Empty, sEntry.Substring(k + iSkip).Trim())
        Next
        Return result
    End Function

    ''' <summary>
    ''' A flat list "field;value;field;value;..." (the sort wizard's fields, each followed by
    ''' Ascending or Descending) as field -> value, keyed by the fields of ds as ds spells them, in
    ''' list order; a last field without a value maps to "". Pairs naming no field of ds are dropped,
    ''' and a field listed again keeps its first value.
    ''' </summary>
    Friend Function FieldsListToDictionary(ByVal ds As DatasetHandle, ByVal sList As String, ByVal sSeparator As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim items As List(Of String) = SplitList(sList, sSeparator)
        For i As Integer = 0 To items.Count - 1 Step 2
            Dim sField As String = FindField(ds, items(i))
            If sField IsNot Nothing AndAlso Not result.ContainsKey(sField) Then result.Add(sField, If(i + 1 < items.Count, items(i + 1), String.Empty))
        Next
        Return result
    End Function

    Private Function FindField(ByVal ds As DatasetHandle, ByVal sName As String) As String
        Dim oDefn As OSGeo.OGR.FeatureDefn = ds.ActiveLayer.GetLayerDefn()
        For i As Integer = 0 To oDefn.GetFieldCount() - 1
            Dim sField As String = oDefn.GetFieldDefn(i).GetName()
            If String.Equals(sField, sName, StringComparison.OrdinalIgnoreCase) Then Return sField
        Next
        Return Nothing
    End Function

End Module
End Namespace
