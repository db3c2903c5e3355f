' Stand-in for WMI (System.Management), which Mono leaves empty: the members that Okno calls,
' reporting each device of the simulated USB devices file named by DMS_DEVICES (see
' stubs/ftd2xx/ftd2xx.c) as a Win32_PnPEntity with its deviceid and ConfigManagerErrorCode
' (0 where its driver is installed, else 28).
Namespace System.Management

    ''' <summary>
    ''' Get returns every device of the file whatever the query says, where WMI runs the query; each
    ''' object carries only deviceid and ConfigManagerErrorCode.
    ''' </summary>
    Public Class ManagementObjectSearcher
        Inherits ComponentModel.Component

        ''' <summary>
        ''' Every device of the file is a USB device, so the query's condition keeps them all.
        ''' </summary>
        Public Sub New(ByVal queryString As String)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim zarizeni As New List(Of ManagementBaseObject)
            Dim soubor As String = Environment.GetEnvironmentVariable("DMS_DEVICES")
            If soubor IsNot Nothing AndAlso IO.File.Exists(soubor) Then
                For Each radek As String In IO.File.ReadAllLines(soubor)
                    Dim pole() As String = radek.Split(";"c)
                    If radek.StartsWith("#") OrElse pole.Length < 6 Then Continue For
                    Dim objekt As New ManagementObject()
                    objekt("deviceid") = "USB\VID_0403&PID_6015\" + pole(2)
                    objekt("ConfigManagerErrorCode") = If(pole(5) = "1", 0UI, 28UI)
                    zarizeni.Add(objekt)
                Next
            End If
            Return New ManagementObjectCollection(zarizeni)
        End Function
    End Class

    Public Class ManagementBaseObject
        Private ReadOnly _Vlastnosti As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(ByVal propertyName As String) As Object
            Get
                ' A property the object lacks throws KeyNotFoundException here, where WMI's
                ' ManagementBaseObject throws ManagementException.
                Return _Vlastnosti(propertyName)
            End Get
            Set(ByVal value As Object)
                _Vlastnosti(propertyName) = value
            End Set
        End Property
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject
    End Class

    Public Class ManagementObjectCollection
        Implements IDisposable

        Private ReadOnly _Objekty As List(Of ManagementBaseObject)

        Friend Sub New(ByVal objekty As List(Of ManagementBaseObject))
            _Objekty = objekty
        End Sub

        Public Function GetEnumerator() As ManagementObjectEnumerator
            Return New ManagementObjectEnumerator(_Objekty)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Class ManagementObjectEnumerator
            Implements IDisposable

            Private ReadOnly _Objekty As List(Of ManagementBaseObject)
            Private _Index As Integer = -1

            Friend Sub New(ByVal objekty As List(Of ManagementBaseObject))
                _Objekty = objekty
            End Sub

            Public Function MoveNext() As Boolean
                _Index += 1
                Return _Index < _Objekty.Count
            End Function

            Public ReadOnly Property Current As ManagementBaseObject
                Get
                    Return _Objekty(_Index)
                End Get
            End Property

            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
    End Class

End Namespace
