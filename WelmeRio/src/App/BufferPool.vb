Imports WelmeRio
Imports OSGeo.OSR
Imports System.IO
Imports WelmeRio.Crc32Algorithm
Imports System.Security.Cryptography
Imports OSGeo.OGR

Namespace Global.App
    ''' <summary>
    ''' Holds shared state for the class: two empty memory streams, a lock object, a marker byte and
    ''' a starting minimum and maximum, all ReadOnly and set only here or in the shared constructor.
    ''' </summary>
    Friend Class BufferPool
        Private Shared ReadOnly _primaryStream As System.IO.MemoryStream = Nothing
        Private Shared ReadOnly _secondaryStream As System.IO.MemoryStream = Nothing
        ''' <summary>
        ''' The minimum starts at Integer.MaxValue and the maximum at Integer.MinValue, so the
        ''' starting range is empty (minimum above maximum); being ReadOnly, both keep these values.
        ''' </summary>
        Private Shared ReadOnly _runningMin As Integer = Int32.MaxValue
        Private Shared ReadOnly _runningMax As Integer = Int32.MinValue
        Private Shared ReadOnly _syncRoot As Object
        Private Shared ReadOnly _marker As Byte
        ''' <summary>
        ''' Runs once, before the class is first used, and replaces the Nothing initializers with
        ''' capacity-zero streams and the lock object.
        ''' </summary>
        Shared Sub New()
            _primaryStream = New System.IO.MemoryStream(0)
            _secondaryStream = New System.IO.MemoryStream(0)
            _syncRoot = New Object
        End Sub
    End Class
End Namespace
