''' <summary>
''' Checks what Okno shows from its scan of the simulated devices, run when the form is shown and
''' again by the Scan button. The tests cover the texts of each language and the loaded image, the
''' meters that get listed, a meter that gives no answer, a missing library and devices without a
''' driver. Each test starts with Priprav, which writes the devices file and sets an English
''' culture.
''' </summary>
Public Class OknoTests

    Private Const Meric As String = "Evnoren Pressure Meter;DMS 02;10234;1.13;5A10;1" + vbLf

    <Theory>
    <InlineData("en-US", "DMS Updater v1.15", "Refresh list of devices", "Update selected device", "Serial number", "HELP - DMS Updater", "1) Connecting DMS to PC")>
    <InlineData("cs-CZ", "DMS Updater v1.15", "Obnovit seznam zařízení", "Aktualizovat zvolené zařízení", "Sérové číslo", "NÁPOVĚDA - DMS Updater", "1) Připojení DMS k PC")>
    Public Sub Start_ukaze_texty_jazyka_a_nacte_obraz(ByVal kultura As String, ByVal titulek As String, ByVal obnovit As String, ByVal aktualizovat As String, ByVal sloupec As String, ByVal napoveda As String, ByVal kapitola As String)
        Priprav("")
        ' Priprav sets en-US, so the culture under test has to be set after it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(kultura)
        Using okno As New Okno()
            okno.Show()
            Assert.Equal(New String() {titulek, obnovit, aktualizovat, sloupec, napoveda, kapitola},
                         New String() {okno.Text, okno.Tlacitko_Scan.Text, okno.Tlacitko_Update.Text, okno.Sloupec_SN.Text, okno.Label_Obsah.Text, okno.LinkLabel1.Text.TrimEnd()})

            ' The placeholder image: 64 bytes counting up from 1 at 0000, 0010, 0100 and 0180, so
            ' its last page is 1.
            Assert.Equal(1, okno.HEX_Konec)
            ' The runs hold 16 bytes each: 0000 to 000F hold 1 to 16 and 0010 to 001F hold 17 to
            ' 32, so &H1F gives &H20; &H100 starts the third run at 33 (&H21), and &H18F ends the
            ' fourth at 64 (&H40).
            Assert.Equal(New Byte() {&H1, &H20, &H21, &H40}, New Byte() {okno.HEX(0), okno.HEX(&H1F), okno.HEX(&H100), okno.HEX(&H18F)})
            ' Bytes that no record writes stay &HFF.
            Assert.Equal(64, okno.HEX.Count(Function(b) b <> &HFF))
            ' The buffer is &HF800 bytes whatever the size of the image.
            Assert.Equal(&HF800, okno.HEX.Length)
        End Using
    End Sub

    <Fact>
    Public Sub Scan_ukaze_merice_a_vynecha_jina_zarizeni()
        ' The converter has no model and is left out; the three meters keep the order of the file.
        Priprav(Meric +
                "USB Serial Converter;;A50285BI;;;1" + vbLf +
                "MITEZA Pressure Meter;DMS 05;10577;1.15;5B00;1" + vbLf +
                "Evnoren Pressure Meter;DMS 02;10890;1.12;4800;1" + vbLf)
        Using okno As New Okno()
            okno.Show()
            ' The second pass checks that a rescan gives the same list, selection and button
            ' state.
            For opakovani As Integer = 1 To 2
                Assert.Equal({"DMS 02 10234 1.13", "DMS 05 10577 1.15", "DMS 02 10890 1.12"},
                             okno.Seznam_DMS.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(1).Text + " " + r.SubItems(2).Text + " " + r.SubItems(3).Text))
                Assert.True(okno.Seznam_DMS.Items(0).Selected)
                Assert.True(okno.Tlacitko_Update.Enabled)
                Assert.False(okno.Status.Visible)
                ' The meters now listen at 9600 baud, and their handles are still open.
                okno.Tlacitko_Scan.PerformClick()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Scan_zavre_merice_ktery_neodpovida()
        Priprav(Meric)
        ' The meter is left in its loader, as a failed update leaves it, so it answers no query.
        Dim dms As Integer
        ' AndAlso stops at the first call that fails, so the assert shows that all three
        ' succeeded; closing the handle then lets the form's scan open the meter itself.
        Assert.True(Knihovna_USB.OpenByIndex(0, dms) AndAlso Knihovna_USB.SetCommunication230400(dms) AndAlso Knihovna_USB.Evnoren_ResetProgram_DMS(dms))
        Knihovna_USB.FT_Close(dms)
        Using okno As New Okno()
            okno.Show()
            ' A meter that does not answer is not listed.
            Assert.Equal(0, okno.Seznam_DMS.Items.Count)
            ' The scan closed the meter again, so the next one can open it.
            Assert.True(Knihovna_USB.OpenByIndex(0, dms))
            Knihovna_USB.FT_Close(dms)
        End Using
    End Sub

    <Fact>
    Public Sub Scan_bez_knihovny_hlasi_jeji_chybeni()
        ' With the library not copied, the scan stops before listing any device.
        Priprav(Meric, knihovna:=False)
        Using okno As New Okno()
            okno.Show()
            Assert.Equal("ftd2xx.dll library not found.", okno.Status.Text)
            Assert.Equal(Drawing.Color.DarkRed, okno.Status.ForeColor)
            Assert.True(okno.Status.Visible)
            Assert.Equal(0, okno.Seznam_DMS.Items.Count)
            Assert.False(okno.Tlacitko_Update.Enabled)
        End Using
    End Sub

    <Theory>
    <InlineData("0", 1)>
    <InlineData("1", 0)>
    Public Sub Scan_ukaze_varovani_pro_zarizeni_bez_driveru(ByVal driver As String, ByVal dialogu As Integer)
        ' A last field of "0" gives the second meter ConfigManagerErrorCode 28 in the stub, which
        ' is what brings up the warning.
        Priprav(Meric + "Evnoren Pressure Meter;DMS 02;10555;1.13;5A10;" + driver + vbLf)
        Using okno As New Okno()
            ' The scan runs when the form is shown, so Show is the action whose boxes get
            ' answered.
            Dim dialogy As List(Of Form) = Odpovidej(AddressOf okno.Show, "OK")
            Assert.Equal(dialogu, dialogy.Count)
            ' The warning is Okno's own Driver_message form, so its lines are read from its labels
            ' and not through Zprava.
            For Each dialog As Driver_message In dialogy
                Assert.Equal({"DMS Updater v1.15", "Some of devices don't have FTDI driver installed.", okno.str_Driver_Radek_2, okno.str_Driver_Radek_3},
                             {dialog.Text, dialog.Radek_1.Text, dialog.Radek_2.Text, dialog.Radek_3.Text})
            Next
            ' The scan goes on to list the meter whose driver is installed.
            Assert.Equal(2 - dialogu, okno.Seznam_DMS.Items.Count)
        End Using
    End Sub

End Class
