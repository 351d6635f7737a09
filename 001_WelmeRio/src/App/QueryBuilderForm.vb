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
End Class
End Namespace
