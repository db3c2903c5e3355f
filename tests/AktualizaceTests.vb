''' <summary>
''' Drives Okno's firmware update through its Update button against one simulated meter set up by
''' Priprav, answering each modal box with Odpovidej. The accepting case checks the confirmation
''' text, waits until OK is enabled, then compares the file the meter wrote with Okno's image and
''' checks that OK brings back the panel and a fresh list. The refusing cases check that an
''' up-to-date version or a weak battery gives a single box and never starts writing.
''' </summary>
Public Class AktualizaceTests

    ''' <param name="obraz">"" for the image that the program ships; else one ending on a page
    ''' boundary, at &H200, with the end-of-file record on a line of its own.</param>
    <Theory>
    <InlineData("")>
    <InlineData(":1001F0000102030405060708090A0B0C0D0E0F1077" + vbCrLf + ":00000001FF" + vbCrLf)>
    Public Sub Aktualizace_zapise_obraz_do_merice(ByVal obraz As String)
        ' The fields are split at semicolons: the third, 10234, is the serial number that names
        ' the written file, the fourth is the firmware shown in the question, and the last 1 marks
        ' an installed driver.
        Dim slozka As String = Priprav("Evnoren Pressure Meter;DMS 02;10234;1.13;5A10;1" + vbLf)
        Using okno As New Okno()
            If obraz <> "" Then okno.HEX_Soubor = obraz
            okno.Show()
            ' Both images end in page 1: the inline record fills &H1F0 to &H1FF, the last bytes
            ' before the &H200 boundary.
            Assert.Equal(1, okno.HEX_Konec)
            Dim dotazy As List(Of Form) = Odpovidej(AddressOf okno.Tlacitko_Update.PerformClick, "Yes")
            Assert.Equal("Do you really want to update selected DMS (SN: 10234, FW: 1.13) firmware to version 1.15?", Zprava(dotazy.Single()))
            Assert.False(okno.ControlPanel.Visible)
            Cekej(Function() okno.Tlacitko_OK.Enabled)

            Assert.StartsWith("Firmware has been successfully updated." + vbCrLf + vbCrLf + "After updating firmware", okno.UpdateMessage.Text)
            Assert.Equal(Drawing.Color.DarkGreen, okno.UpdateMessage.ForeColor)
            ' The bar ends on the image's last page, here 1.
            Assert.Equal(okno.HEX_Konec, okno.UpdateProgressBar.Value)
            ' The meter erased its code memory and holds the image's pages 0 to HEX_Konec.
            Assert.Equal(okno.HEX, IO.File.ReadAllBytes(IO.Path.Combine(slozka, "10234.bin")))

            okno.Tlacitko_OK.PerformClick()
            Assert.True(okno.ControlPanel.Visible)
            ' OK rescans, so the meter is listed again with its serial number.
            Assert.Equal("10234", okno.Seznam_DMS.Items.Cast(Of ListViewItem)().Single().SubItems(2).Text)
        End Using
    End Sub

    <Theory>
    <InlineData("1.15", "5A10", "The firmware version in selected DMS is up to date.")>
    <InlineData("1.13", "4962", "The batteries are too weak. Recharge or replace batteries to enable firmware update.")>
    Public Sub Aktualizace_odmitne_aktualni_merice_a_slabou_baterii(ByVal verze As String, ByVal baterie As String, ByVal ocekavana As String)
        Dim slozka As String = Priprav("Evnoren Pressure Meter;DMS 02;10234;" + verze + ";" + baterie + ";1" + vbLf)
        Using okno As New Okno()
            okno.Show()
            Dim dialogy As List(Of Form) = Odpovidej(AddressOf okno.Tlacitko_Update.PerformClick, "OK")
            ' Exactly one box appears, so the refusal comes before any confirmation is asked.
            Assert.Equal({ocekavana}, dialogy.Select(AddressOf Zprava))
            Assert.True(okno.ControlPanel.Visible)
            ' No file means the update never reached the meter.
            Assert.False(IO.File.Exists(IO.Path.Combine(slozka, "10234.bin")))
        End Using
    End Sub

End Class
