Imports WelmeRio
Imports VB = Microsoft.VisualBasic
Namespace Global.App
Partial Friend Class QueryBuilderForm

    Private lFilePath As String 'Shapefile path/name as passed to form
    Private pFeatureClass As PathValidator 'Feature class object
    Private lFeatClassName As String 'name of feature class
    Private bCF As Boolean 'clear flag field

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Opens the layer at fName; if that fails, the layer, name, path and field list all stay
    ''' unset.
    ''' </summary>
    Sub New(ByVal fName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Open the shapefile ************************************************
        Dim pFC As PathValidator = PathValidator.OpenOGRVectPath(fName)

        'if we didn't get it great
        If pFC Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        'set the module level feature class variable
        pFeatureClass = pFC
        ' Must be read before the caption below, which puts this name after FROM.
        lFeatClassName = pFeatureClass.Layer.GetName()
        lFilePath = fName

        'save the form level definition of the expression label caption
        Me.labSQLStart.Text = ("SELECT * FROM " & lFeatClassName & " WHERE ")

        'populate listbox with field names
        PopulateFieldList()
    End Sub

    'the layer's fields, in their order
    Private Sub PopulateFieldList()
        lstFields.Items.Clear()
        Dim defn As OSGeo.OGR.FeatureDefn = pFeatureClass.Layer.GetLayerDefn()
        For i As Integer = 0 To defn.GetFieldCount() - 1
            lstFields.Items.Add(defn.GetFieldDefn(i).GetName())
        Next
    End Sub

    ''' <summary>
    ''' Shows the builder and hands back the expression accepted with OK; "" when it is closed
    ''' otherwise or the layer did not open. The wizards call it as GetFilter, GetQuery and
    ''' getExpressionSql.
    ''' </summary>
    Public Function GetExpressionSql() As String
        If pFeatureClass Is Nothing OrElse Me.IsDisposed Then Return ""
        Try
            If Me.ShowDialog() = DialogResult.OK Then Return Trim(txtExpression.Text)
            Return ""
        Finally
            pFeatureClass.Close()
        End Try
    End Function

    ''' <summary>
    ''' Counts the features the expression selects, through OGR's attribute filter on the layer. A
    ''' wrong expression is reported in labResult and gives -1.
    ''' </summary>
    Friend Function ValidateExpression() As Long
        Dim lyr As OSGeo.OGR.Layer = pFeatureClass.Layer
        Try
            lyr.SetAttributeFilter(Trim(txtExpression.Text))
            Dim n As Long = lyr.GetFeatureCount(1)
            If n < 0 Then Throw New ApplicationException(OSGeo.GDAL.Gdal.GetLastErrorMsg())
            labResult.Text = n & " features selected"
            Return n
        Catch ex As Exception
            labResult.Text = "The expression is not valid: " & ex.Message
            Return -1
        Finally
            Try
                lyr.SetAttributeFilter(Nothing)
            Catch
            End Try
        End Try
    End Function

    'the text at the caret, set apart by spaces
    Private Sub AddText(ByVal s As String)
        If txtExpression.SelectionStart > 0 AndAlso txtExpression.Text(txtExpression.SelectionStart - 1) <> " "c Then s = " " & s
        txtExpression.SelectedText = s & " "
        txtExpression.Focus()
    End Sub

    'the selected field's index and whether its values are written in quotes
    Private Function SelectedField(ByRef isText As Boolean) As Integer
        If lstFields.SelectedIndex < 0 Then Return -1
        Dim t As OSGeo.OGR.FieldType = pFeatureClass.Layer.GetLayerDefn().GetFieldDefn(lstFields.SelectedIndex).GetFieldType()
        isText = Not (t = OSGeo.OGR.FieldType.OFTInteger OrElse t = OSGeo.OGR.FieldType.OFTInteger64 OrElse t = OSGeo.OGR.FieldType.OFTReal)
        Return lstFields.SelectedIndex
    End Function

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFields.DoubleClick
        If lstFields.SelectedItem IsNot Nothing Then AddText(CStr(lstFields.SelectedItem))
    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFields.SelectedIndexChanged
        lstValues.Items.Clear()
        txtMin.Text = ""
        txtMax.Text = ""
    End Sub

    Private Sub lstValues_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstValues.DoubleClick
        If lstValues.SelectedItem IsNot Nothing Then AddText(CStr(lstValues.SelectedItem))
    End Sub

    Private Sub cmdOperator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdE.Click, cmdNE.Click, cmdG.Click, cmdGE.Click,
            cmdL.Click, cmdLE.Click, cmdLike.Click, cmdAND.Click, cmdOR.Click, cmdNOT.Click, cmdIS.Click, cmdNULL.Click
        AddText(CType(sender, Button).Text)
    End Sub

    'the field's distinct values, text in quotes, numbers in order
    Private Sub cmdUnique_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUnique.Click
        Dim isText As Boolean
        Dim iField As Integer = SelectedField(isText)
        If iField < 0 Then Return
        Dim values As New Dictionary(Of String, Double)
        Dim lyr As OSGeo.OGR.Layer = pFeatureClass.Layer
        lyr.ResetReading()
        Dim f As OSGeo.OGR.Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            If f.IsFieldSetAndNotNull(iField) Then
                Dim v As String = f.GetFieldAsString(iField)
                If isText Then v = "'" & v.Replace("'", "''") & "'"
                If Not values.ContainsKey(v) Then values.Add(v, If(isText, 0, f.GetFieldAsDouble(iField)))
            End If
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
        lstValues.Items.Clear()
        lstValues.Items.AddRange(values.OrderBy(Function(kv) kv.Value).ThenBy(Function(kv) kv.Key, StringComparer.Ordinal).Select(Function(kv) CObj(kv.Key)).ToArray())
    End Sub

    'minimum and maximum of a numeric field
    Private Sub cmdStats_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStats.Click
        Dim isText As Boolean
        Dim iField As Integer = SelectedField(isText)
        txtMin.Text = ""
        txtMax.Text = ""
        If iField < 0 OrElse isText Then Return
        Dim min As Double = Double.MaxValue, max As Double = Double.MinValue
        Dim lyr As OSGeo.OGR.Layer = pFeatureClass.Layer
        lyr.ResetReading()
        Dim f As OSGeo.OGR.Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            If f.IsFieldSetAndNotNull(iField) Then
                min = Math.Min(min, f.GetFieldAsDouble(iField))
                max = Math.Max(max, f.GetFieldAsDouble(iField))
            End If
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
        If min <= max Then
            txtMin.Text = min.ToString(Globalization.CultureInfo.InvariantCulture)
            txtMax.Text = max.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Sub cmdValidate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdValidate.Click
        ValidateExpression()
    End Sub

    'a wrong expression keeps the builder open with its report
    Private Sub cmdRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRun.Click
        If ValidateExpression() < 0 Then Return
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace
