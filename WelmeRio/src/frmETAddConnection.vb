''' <summary>
''' A dialog for entering connection details of a given type, testing them, and saving them to
''' App.ConnectionStore. The Button1 test queries App.LayerCatalog for the layer count and enables
''' cmdAddConnection only when at least one layer is found. Any later edit to an input box disables
''' it again. So a connection can be saved only after a successful test of the current values. The
''' connection type chosen at construction picks both the test query and how the save packs the
''' endpoint and port.
''' </summary>
Public Class frmETAddConnection
    Private slayerName As String
    Private sConType As String

    ''' <summary>
    ''' With this constructor slayerName stays Nothing, and that Nothing is what EditConnection
    ''' would receive.
    ''' </summary>
    Public Sub New(ByVal sType As String)
        Me.InitializeComponent()
        Me.sConType = sType
    End Sub

    ''' <summary>
    ''' sNam is kept in slayerName and is used only when the button text marks an edit.
    ''' </summary>
    Public Sub New(ByVal sType As String, sNam As String)
        Me.InitializeComponent()
        Me.slayerName = sNam
        Me.sConType = sType
    End Sub

    Private Sub cmdAddConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddConnection.Click
        ' In edit mode EditConnection runs first, then control continues into SetConnection below
        ' in every case.
        If Me.cmdAddConnection.Text = My.Resources.str16717 Then
            Dim bRes As Boolean = App.ConnectionStore.EditConnection(Me.sConType, Me.slayerName)
        End If
        ' For this type the endpoint and database are joined with a resource separator into one
        ' value, and the port comes from txtPort. The other types ignore the database box and pass
        ' a string-table value as the port.
        If Me.sConType = My.Resources.str15584 Then
            App.ConnectionStore.SetConnection(Me.sConType, Me.txtConnectionName.Text, Me.txtEndPoint.Text & My.Resources.str16966 & txtDatabase.Text, Me.txtUser.Text, Me.txtPassword.Text, Me.txtPort.Text)
        Else
            App.ConnectionStore.SetConnection(Me.sConType, Me.txtConnectionName.Text, Me.txtEndPoint.Text, Me.txtUser.Text, Me.txtPassword.Text, App.StringTable.Lookup(17426))
        End If

        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Try
            ' The type is compared against resource strings and the first match wins. For an
            ' unmatched type the label and button are left unchanged.
            Select Case Me.sConType

                Case My.Resources.str09839
                    Dim dLayers As Dictionary(Of String, String)
                    Dim settings As App.ExportSettings = Nothing
                    ' The export settings argument is always passed as Nothing here.
                    dLayers = App.LayerCatalog.getAllLayersAndTables(Me.txtEndPoint.Text, Me.txtUser.Text, Me.txtPassword.Text, settings)
                    ' A Nothing result and an empty dictionary show different label texts. Both
                    ' keep saving disabled, while a count such as 3 shows "3" and enables it.
                    If Not dLayers Is Nothing Then
                        If dLayers.Count > 0 Then
                            Me.labNumberLayers.Text = dLayers.Count.ToString()
                            Me.cmdAddConnection.Enabled = True
                        Else
                            Me.labNumberLayers.Text = My.Resources.str11340
                            Me.cmdAddConnection.Enabled = False
                        End If
                    Else
                        Me.labNumberLayers.Text = My.Resources.str16977
                        Me.cmdAddConnection.Enabled = False
                    End If

                Case My.Resources.str09941
                    Dim dLayers As Dictionary(Of Integer, String)
                    dLayers = App.LayerCatalog.GetOraLayers(Me.txtEndPoint.Text, Me.txtUser.Text, Me.txtPassword.Text)
                    If Not dLayers Is Nothing Then
                        If dLayers.Count > 0 Then
                            Me.labNumberLayers.Text = dLayers.Count.ToString()
                            Me.cmdAddConnection.Enabled = True
                        Else
                            Me.labNumberLayers.Text = My.Resources.str11340
                            Me.cmdAddConnection.Enabled = False
                        End If
                    Else
                        Me.labNumberLayers.Text = My.Resources.str16977
                        Me.cmdAddConnection.Enabled = False
                    End If

                Case My.Resources.WFSServerRegPath
                    Dim dLayers As Dictionary(Of Integer, String) = App.LayerCatalog.ReturnServerLayersWithAttributes(Me.txtEndPoint.Text, Me.txtUser.Text, Me.txtPassword.Text)
                    ' This is the same three-way result written inline: Nothing, then empty, then
                    ' the layer count.
                    Me.labNumberLayers.Text = If(dLayers Is Nothing, My.Resources.str16977, If(dLayers.Count > 0, dLayers.Count.ToString(), My.Resources.str11340))
                    Me.cmdAddConnection.Enabled = dLayers IsNot Nothing AndAlso dLayers.Count > 0

                Case My.Resources.str15584
                    Dim dLayers As Dictionary(Of Integer, String)
                    dLayers = App.LayerCatalog.GetPostGISLayers(Me.txtEndPoint.Text, Me.txtDatabase.Text, Me.txtPort.Text, Me.txtUser.Text, Me.txtPassword.Text)
                    If Not dLayers Is Nothing Then
                        If dLayers.Count > 0 Then
                            Me.labNumberLayers.Text = dLayers.Count.ToString()
                            Me.cmdAddConnection.Enabled = True
                        Else
                            Me.labNumberLayers.Text = My.Resources.str11340
                            Me.cmdAddConnection.Enabled = False
                        End If
                    Else
                        Me.labNumberLayers.Text = My.Resources.str16977
                        Me.cmdAddConnection.Enabled = False
                    End If

            End Select


        Catch ex As Exception
            Me.cmdAddConnection.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' This handler is attached only to txtConnectionName, so '#' is blocked there and nowhere
    ''' else.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConnectionName.KeyPress
        Dim txt As TextBox = CType(sender, TextBox)
        Select Case e.KeyChar
            Case "#"c
                e.Handled = True 'блокируем символ #
            Case Else
                e.Handled = False
        End Select
    End Sub

    ''' <summary>
    ''' Editing any input box invalidates the last test, so the user must test again before adding.
    ''' </summary>
    Private Sub Changlistener(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtUser.TextChanged, txtEndPoint.TextChanged, txtPassword.TextChanged, txtConnectionName.TextChanged, txtDatabase.TextChanged, txtPort.TextChanged
        Me.cmdAddConnection.Enabled = False
    End Sub

End Class
