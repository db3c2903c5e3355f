''' <summary>
''' The meters' USB link through FTDI's D2XX driver (FTD2XX.DLL): the list of devices, the serial
''' settings, the meter's text commands, and the ADuC serial download protocol (AN-1074) that its
''' loader speaks. Handles are kept as Integer, as Okno keeps them in the list.
''' </summary>
Module Knihovna_USB

    Public Const FT_OK As Integer = 0
    Private Const FT_LIST_NUMBER_ONLY As Integer = &H80000000
    Private Const FT_LIST_BY_INDEX As Integer = &H40000000
    Private Const FT_OPEN_BY_DESCRIPTION As Integer = 2
    Private Const FT_BITS_8 As Byte = 8
    Private Const FT_STOP_BITS_1 As Byte = 0
    Private Const FT_PARITY_NONE As Byte = 0

    Private Const ADUC_ACK As Byte = &H6
    Private Const ADUC_ID_DELKA As Integer = 25

    Private Declare Function FT_ListNumber Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByRef pocet As Integer, ByVal nic As IntPtr, ByVal flags As Integer) As Integer
    Private Declare Function FT_ListByIndex Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByVal index As IntPtr, ByVal popis() As Byte, ByVal flags As Integer) As Integer
    Private Declare Function FT_Open Lib "FTD2XX.DLL" (ByVal index As Integer, ByRef handle As Integer) As Integer
    Public Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal handle As Integer) As Integer
    Private Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal rychlost As Integer) As Integer
    Private Declare Function FT_SetDataCharacteristics Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal bity As Byte, ByVal stopBity As Byte, ByVal parita As Byte) As Integer
    Public Declare Function FT_SetTimeouts Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal cteni As Integer, ByVal zapis As Integer) As Integer
    Public Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal maska As Integer) As Integer
    Private Declare Function FT_Write Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal data() As Byte, ByVal delka As Integer, ByRef zapsano As Integer) As Integer
    Private Declare Function FT_Read Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal data() As Byte, ByVal delka As Integer, ByRef precteno As Integer) As Integer

    Public FT_NumberOfDevices As Integer
    Public FT_DeviceString() As String

    ''' <summary>
    ''' Fills FT_NumberOfDevices and each device's description; False when the driver could not
    ''' list them.
    ''' </summary>
    Public Function ScanDevices() As Boolean
        Dim pocet As Integer
        If FT_ListNumber(pocet, IntPtr.Zero, FT_LIST_NUMBER_ONLY) <> FT_OK Then Return False
        Dim popisy(pocet - 1) As String
        For i As Integer = 0 To pocet - 1
            Dim popis(63) As Byte
            If FT_ListByIndex(New IntPtr(i), popis, FT_LIST_BY_INDEX Or FT_OPEN_BY_DESCRIPTION) <> FT_OK Then Return False
            popisy(i) = System.Text.Encoding.ASCII.GetString(popis).Split(ControlChars.NullChar)(0)
        Next
        FT_DeviceString = popisy
        FT_NumberOfDevices = pocet
        Return True
    End Function

    Public Function OpenByIndex(ByVal index As Integer, ByRef handle As Integer) As Boolean
        Return FT_Open(index, handle) = FT_OK
    End Function

    Public Function SetCommunication230400(ByVal handle As Integer) As Boolean
        Return SetCommunication(handle, 230400)
    End Function

    Public Function SetCommunication9600(ByVal handle As Integer) As Boolean
        Return SetCommunication(handle, 9600)
    End Function

    ''' <summary>
    ''' The baud rate, with 8 data bits, 1 stop bit and no parity.
    ''' </summary>
    Private Function SetCommunication(ByVal handle As Integer, ByVal rychlost As Integer) As Boolean
        Return FT_SetBaudRate(handle, rychlost) = FT_OK AndAlso _
            FT_SetDataCharacteristics(handle, FT_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE) = FT_OK
    End Function

#Region "Příkazy měřidla"

    ''' <summary>
    ''' Switches the meter from 230400 to 9600 baud. The meter does not answer it.
    ''' </summary>
    Public Function Evnoren_b_DMS(ByVal handle As Integer) As Boolean
        Return Posli(handle, Prikaz("b"))
    End Function

    ''' <summary>
    ''' The firmware version, as "FW: 1.15".
    ''' </summary>
    Public Function Evnoren_I_DMS(ByVal handle As Integer, ByRef odpoved As String) As Boolean
        Return Dotaz(handle, "I", odpoved)
    End Function

    ''' <summary>
    ''' The serial number, as "SN:12345".
    ''' </summary>
    Public Function Evnoren_SerialNumber_Univ(ByVal handle As Integer, ByRef odpoved As String) As Boolean
        Return Dotaz(handle, "N", odpoved)
    End Function

    ''' <summary>
    ''' The meter's type, the whole reply.
    ''' </summary>
    Public Function Evnoren_Type_DMS(ByVal handle As Integer, ByRef odpoved As String) As Boolean
        Return Dotaz(handle, "T", odpoved)
    End Function

    ''' <summary>
    ''' The battery, as four hex digits after "Battery level = ".
    ''' </summary>
    Public Function Evnoren_y_DMS(ByVal handle As Integer, ByRef odpoved As String) As Boolean
        Return Dotaz(handle, "y", odpoved)
    End Function

    ''' <summary>
    ''' Restarts the meter into its serial loader, which listens at 9600 baud. The meter does not
    ''' answer it.
    ''' </summary>
    Public Function Evnoren_ResetProgram_DMS(ByVal handle As Integer) As Boolean
        Return Posli(handle, Prikaz("R"))
    End Function

    Private Function Prikaz(ByVal pismeno As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(pismeno + vbCr)
    End Function

    ''' <summary>
    ''' Sends a command and reads its reply line up to CR, which is left out. False when no whole
    ''' line came before the read timeout.
    ''' </summary>
    Private Function Dotaz(ByVal handle As Integer, ByVal pismeno As String, ByRef odpoved As String) As Boolean
        If Not Posli(handle, Prikaz(pismeno)) Then Return False
        Dim radek As New System.Text.StringBuilder()
        Dim znak(0) As Byte
        Do While Precti(handle, znak)
            If znak(0) = 13 Then
                odpoved = radek.ToString()
                Return True
            End If
            radek.Append(Chr(znak(0)))
        Loop
        Return False
    End Function

#End Region

#Region "Zavaděč ADuC"

    ''' <summary>
    ''' Sends 0x08 and checks that the loader answers with its 25-byte ID, which starts "ADuC".
    ''' </summary>
    Public Function ADUC_ID_reset(ByVal handle As Integer) As Boolean
        Dim id(ADUC_ID_DELKA - 1) As Byte
        Return Posli(handle, New Byte() {&H8}) AndAlso Precti(handle, id) AndAlso _
            System.Text.Encoding.ASCII.GetString(id, 0, 4) = "ADuC"
    End Function

    ''' <summary>
    ''' Sets the loader's baud rate from its timer settings (T3CON, T3FD); the loader acknowledges
    ''' at the old rate and then listens at the new one.
    ''' </summary>
    Public Function ADUC_B(ByVal handle As Integer, ByVal t3con As Byte, ByVal t3fd As Byte) As Boolean
        Return Paket(handle, New Byte() {Asc("B"), t3con, t3fd})
    End Function

    ''' <summary>
    ''' Erases the code memory.
    ''' </summary>
    Public Function ADUC_C(ByVal handle As Integer) As Boolean
        Return Paket(handle, New Byte() {Asc("C")})
    End Function

    ''' <summary>
    ''' Programs page `stranka`, the 256 bytes of the image from stranka * 256 on.
    ''' </summary>
    Public Function ADUC_Q(ByVal handle As Integer, ByVal stranka As Byte, ByVal obraz() As Byte) As Boolean
        Dim data(257) As Byte
        data(0) = Asc("Q")
        data(1) = stranka
        Array.Copy(obraz, stranka * 256, data, 2, 256)
        Return Paket(handle, data)
    End Function

    ''' <summary>
    ''' Leaves the loader and runs the new code from address 0.
    ''' </summary>
    Public Function ADUC_U(ByVal handle As Integer) As Boolean
        Return Paket(handle, New Byte() {Asc("U"), 0, 0, 0})
    End Function

    ''' <summary>
    ''' Sends one command packet, 07 0E, the byte count, the command and its data, and the checksum
    ''' that brings the count and the data to 0 modulo 256; True when the loader answers ACK. The
    ''' count byte is the number of data bytes modulo 256, so a page of Q counts 2.
    ''' </summary>
    Private Function Paket(ByVal handle As Integer, ByVal data() As Byte) As Boolean
        Dim paketData(data.Length + 3) As Byte
        Dim soucet As Integer = data.Length And &HFF
        paketData(0) = &H7
        paketData(1) = &HE
        paketData(2) = CByte(soucet)
        data.CopyTo(paketData, 3)
        For Each b As Byte In data
            soucet += b
        Next
        paketData(paketData.Length - 1) = CByte((256 - (soucet And &HFF)) And &HFF)
        Dim odpoved(0) As Byte
        Return Posli(handle, paketData) AndAlso Precti(handle, odpoved) AndAlso odpoved(0) = ADUC_ACK
    End Function

#End Region

    Private Function Posli(ByVal handle As Integer, ByVal data() As Byte) As Boolean
        Dim zapsano As Integer
        Return FT_Write(handle, data, data.Length, zapsano) = FT_OK AndAlso zapsano = data.Length
    End Function

    ''' <summary>
    ''' Fills the whole buffer; False when fewer bytes came before the read timeout.
    ''' </summary>
    Private Function Precti(ByVal handle As Integer, ByVal data() As Byte) As Boolean
        Dim precteno As Integer
        Return FT_Read(handle, data, data.Length, precteno) = FT_OK AndAlso precteno = data.Length
    End Function

End Module
