Partial Public Class Okno
    Inherits System.Windows.Forms.Form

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
        Public Sub New()
        End Sub

        Public Sub New(ByVal x() As Byte, ByVal y As Integer)
            _Hex = x
            _Handle = y
        End Sub

    End Class
End Class
