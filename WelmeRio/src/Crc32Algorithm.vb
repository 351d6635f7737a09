Imports System.Security.Cryptography

Public Class Crc32Algorithm
    Inherits HashAlgorithm

    ''' <summary>
    ''' The reflected form of the common CRC-32 polynomial, which suits the right-shifting table
    ''' build and update below.
    ''' </summary>
    Private Const DefaultPolynomial As Integer = &HEDB88320
    Private _table() As Integer
    Private _crc As Integer = -1
    Private _polynomial As Integer

    Public Sub New()
        HashSizeValue = 32
        _polynomial = DefaultPolynomial
        Initialize()
    End Sub

    Public Sub New(ByVal Polynomial As Integer)
        _polynomial = Polynomial
        HashSizeValue = 32
        Initialize()
    End Sub

    Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
        Dim index As Integer
        For i As Integer = 0 To cbSize - 1
            index = (_crc And 255) Xor array(ibStart + i)
            _crc = ((_crc And &HFFFFFF00) \ 256) And &HFFFFFF
            _crc = _crc Xor _table(index)
        Next
    End Sub

    Protected Overrides Function HashFinal() As Byte()
        ' The final XOR with all ones is done with Not; BitConverter returns the four bytes in the
        ' machine's byte order.
        Return BitConverter.GetBytes(Not _crc)
    End Function

    ''' <summary>
    ''' Resets the running value to all ones and rebuilds the 256-entry table, so one instance can
    ''' hash again after a finished hash.
    ''' </summary>
    Public Overrides Sub Initialize()
        _crc = -1
        _table = BuildTable(_polynomial)
    End Sub

    Private Shared Function BuildTable(ByVal polynomial As Integer) As Integer()
        Dim table(255) As Integer
        Dim value As Integer
        For i As Integer = 0 To 255
            value = i
            For bit As Integer = 0 To 7
                If (value And 1) = 1 Then
                    ' A logical right shift by one on a signed value: for value = -1, -2 \ 2 = -1,
                    ' and the 31-bit mask turns it into 2147483647.
                    value = Convert.ToInt32((value And -2) \ 2L And 2147483647L)
                    value = value Xor polynomial
                Else
                    value = Convert.ToInt32((value And -2) \ 2L And 2147483647L)
                End If
            Next
            table(i) = value
        Next
        Return table
    End Function
End Class
