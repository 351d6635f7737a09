' Keeps rows of Double values with a column count fixed at construction and renders them as
' delimited text.
Imports System.Text

Namespace DataAccess
Friend Class SampleTable

    Private _rows As List(Of Double())
    Private _columnCount As Integer

    Friend Sub New(ByVal columnCountValue As Integer)

        _rows = New List(Of Double())
        _columnCount = columnCountValue

    End Sub

    Friend ReadOnly Property ColumnCount() As Integer
        Get
            Return _columnCount
        End Get
    End Property

    Friend ReadOnly Property RowCount() As Integer
        Get
            Return (_rows.Count)
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when there are no rows. Otherwise it joins the values in a row with
    ''' one separator and the rows with another, with none after the last column or row. Only the
    ''' first ColumnCount values of each row are written, and a row shorter than that throws.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim nCount As Integer = _rows.Count

        If nCount = 0 Then
            Return ""
        Else
            Dim sb As New StringBuilder

            For i As Integer = 0 To _rows.Count - 1
                For j As Integer = 0 To _columnCount - 1
                    ' Double.ToString uses the current culture, so the decimal mark in the output
                    ' can differ between machines.
                    sb.Append(_rows.Item(i)(j).ToString)
                    If Not (j = _columnCount - 1) Then sb.Append(StringDecoder.hy(33104))
                Next
                If Not (i = _rows.Count - 1) Then
                    sb.Append(StringDecoder.hy(14043))
                End If
            Next

            Return sb.ToString
        End If

    End Function

End Class
End Namespace
