Public Class CryptoEventArgs
    Inherits EventArgs
    Implements IDisposable

#Region " Friend "

    ''' <summary>
    ''' Set by Crypto while an operation runs.
    ''' </summary>

    Friend StartTimeInternal, EndTimeInternal As Date
    Friend StatusDescriptionInternal As String
    Friend BytesTotalInternal, BytesDoneInternal As Long
    Friend BytesThisCycleInternal As Integer

#End Region
#Region " Public "

    ''' <summary>
    ''' Set by a handler to stop the operation; Crypto then deletes the output.
    ''' </summary>

    Public Cancel As Boolean

    ''' <summary>
    ''' Describes what the operation is doing.
    ''' </summary>

    Public ReadOnly Property StatusDescription() As String
        Get
            Return StatusDescriptionInternal
        End Get
    End Property

    ''' <summary>
    ''' The bytes done of the bytes total, from 0 to 100.
    ''' </summary>

    Public ReadOnly Property PercentageDone() As Double
        Get
            Return BytesDoneInternal / BytesTotalInternal * 100
        End Get
    End Property

    ''' <summary>
    ''' The bytes done over the seconds from the start to the end.
    ''' </summary>

    Public ReadOnly Property BytesPerSecond() As Double
        Get
            Dim seconds As Double = (EndTimeInternal - StartTimeInternal).TotalSeconds
            If seconds = 0 Then Return 0
            Return BytesDoneInternal / seconds
        End Get
    End Property

    ''' <summary>
    ''' Releases all resources used by this object; it holds none.
    ''' </summary>

    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
