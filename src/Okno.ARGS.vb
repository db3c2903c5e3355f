Partial Public Class Okno
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Carries the device handle and firmware image that Tlacitko_Update_Click passes to
    ''' BW.RunWorkerAsync, for BW_DoWork on the worker thread.
    ''' </summary>
    Public Class ARGS
        Private _Hex() As Byte
        Private _Handle As Integer
        Public ReadOnly Property HEX() As Byte()
            Get
                Return _Hex
            End Get
        End Property
        Public ReadOnly Property Handle() As Integer
            Get
                Return _Handle
            End Get
        End Property
        ''' <summary>
        ''' Leaves HEX as Nothing and Handle as 0.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal obraz() As Byte, ByVal dmsHandle As Integer)
            ' Stores a reference to the array, not a copy.
            _Hex = obraz
            _Handle = dmsHandle
        End Sub

    End Class
End Class
