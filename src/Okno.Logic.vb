' Drives a firmware updater form that reads a bundled hex image into a byte array, lists the
' matching USB meters and writes the image to the one the user picks. On load, Nacti_Jazyk sets
' the UI texts for the culture, and Zpracuj_HEX parses HEX_Soubor into HEX and reduces HEX_Konec
' to the last 256-byte page. A simulated scan click then opens each meter and stores its handle as
' the text of a list item. Tlacitko_Update_Click reads that handle back, checks the version and
' battery, and runs the bootloader steps. The BW worker then sends pages 0 to HEX_Konec, and
' RunWorkerCompleted does a final check and re-enables the OK button, whose click rescans.
Imports System.IO

Partial Public Class Okno
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown in the title and in the confirmation question, and compared as text with the list's
    ''' firmware column to decide whether an update is needed.
    ''' </summary>
    Public ReadOnly Property Verze As String
        Get
            Return _Verze
        End Get
    End Property

    ''' <summary>
    ''' Creates HEX and loads the firmware image that the program ships into HEX_Soubor, so that
    ''' Load can parse it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Indices 0 to &HF7FF give &HF800 (63488) bytes; Zpracuj_HEX writes by absolute address,
        ' so any data record past &HF7FF raises an index error.
        ReDim HEX(&HF7FF)
        Using soubor As New StreamReader(GetType(Okno).Assembly.GetManifestResourceStream("DMS_update.Firmware.hex"))
            HEX_Soubor = soubor.ReadToEnd()
        End Using
    End Sub

    Sub Zpracuj_HEX()
        Dim radek_konec As Integer
        Dim radek_start As Integer
        Dim pocet As Integer
        Dim adresa As Integer

        ' Every byte a record does not cover keeps &HFF, so gaps inside a page are still sent with
        ' a defined value.
        For i As Integer = 0 To &HF7FF
            HEX(i) = &HFF
        Next

        Do
            ' Each line must end with LF; text after the last LF is never parsed. A CR before the
            ' LF is harmless because every field is read at a fixed offset from the line start.
            radek_konec = HEX_Soubor.IndexOf(vbLf, radek_start)
            If (radek_konec = -1) Then Exit Do
            ' Fixed Intel HEX offsets: after the leading colon come the byte count (2 hex chars),
            ' the address (4) and the record type (2, never read), then data from offset 9. For
            ' example, ":10 1F80 00 …" gives pocet 16 and adresa &H1F80, and fills HEX(&H1F80) to
            ' HEX(&H1F8F). Records of any type are written the same way when pocet > 0.
            pocet = Convert.ToInt32(HEX_Soubor.Substring(radek_start + 1, 2), 16)
            adresa = Convert.ToInt32(HEX_Soubor.Substring(radek_start + 3, 4), 16)
            For i As Integer = 0 To pocet - 1
                HEX(adresa + i) = Convert.ToByte(HEX_Soubor.Substring(radek_start + 9 + 2 * i, 2), 16)
            Next
            ' Comes only from the last line with data, not from the end-of-file record.
            If pocet > 0 Then HEX_Konec = adresa + pocet
            radek_start = radek_konec + 1
        Loop

        ' For example, a record at &H1F80 with 16 bytes ends at &H1F90; \ 256 gives page 31, so
        ' BW_DoWork sends pages 0..31. An image ending at &H2000 ends in page 31 too.
        If (HEX_Konec Mod 256 = 0) Then
            HEX_Konec -= 1
        End If
        ' After this division HEX_Konec is the index of the last page, not a byte address.
        ' BW_DoWork and the progress bar maximum rely on it.
        HEX_Konec = HEX_Konec \ 256

        ' Drops the text once parsed. A second call would fail on IndexOf against Nothing, so this
        ' must run only once per constructed form.
        HEX_Soubor = Nothing
    End Sub

    Public ReadOnly Property str_Titulek As String
        Get
            Return _str_Titulek
        End Get
    End Property

    Public ReadOnly Property str_Driver_Radek_1 As String
        Get
            Return _str_Driver_Radek_1
        End Get
    End Property

    Public ReadOnly Property str_Driver_Radek_2 As String
        Get
            Return _str_Driver_Radek_2
        End Get
    End Property

    Public ReadOnly Property str_Driver_Radek_3 As String
        Get
            Return _str_Driver_Radek_3
        End Get
    End Property

    Sub AddFormatedText(ByVal Text As String, ByVal Style As FontStyle, ByVal Color As System.Drawing.Color)
        ' Records where the new text starts before appending, so the selection covers only the
        ' appended part and earlier formatting is kept.
        Dim poz As Integer = Len(Help.Text)
        Help.AppendText(Text)
        Help.Select(poz, Len(Text))
        Help.SelectionFont = New Font("Microsoft Sans Serif", 8, Style)
        Help.SelectionColor = Color
    End Sub

    Sub Nacti_Jazyk()
        ' Only cs-CZ and sk-SK select the Czech texts. Every other culture, including plain "cs"
        ' or another Slovak variant name, gets English.
        Dim Jazyk As String = System.Globalization.CultureInfo.CurrentCulture.Name

        ' Built from Verze, so the title and str_Question_3 carry the same version string that
        ' Tlacitko_Update_Click compares with the device.
        _str_Titulek = "DMS Updater v" + Verze

        If Jazyk = "cs-CZ" OrElse Jazyk = "sk-SK" Then
            str_Refresh = "Obnovit seznam zařízení"
            str_Refreshing = "Obnovuji..."
            str_Update = "Aktualizovat zvolené zařízení"
            str_Updating = "Aktualizuji..."
            str_Finished = "Dokončeno."
            str_Warning = "NEODPOJUJTE USB KABEL A NEVYPÍNEJTE PROGRAM BĚHEM AKTUALIZACE FIRMWARU."
            str_Typ = "Typ"
            str_SN = "Sérové číslo"
            str_FW = "Aktuální verze FW"
            str_OK = "Aktualizace OK"
            str_FW_is_actual = "Verze firmwaru ve zvoleném DMS je aktuální."
            str_Result_Ok = "Aktualizace firmwaru proběhla úspěšně."
            str_Result_Err = "Během aktualizace firmwaru nastala chyba - viz Nápověda."
            str_Question_1 = "Opravdu si přejete aktualizovat firmware zvoleného DMS (SN: "
            str_Question_2 = ", FW: "
            str_Question_3 = ") na verzi " & Verze & "?"
            str_Battery_Low = "Baterie jsou příliš vybité. Nabijte nebo vyměnte baterie, aby mohl být firmware aktualizován."
            str_Error = "Chyba komunikace."
            str_Missing_Library = "Nenalezena knihovna ftd2xx.dll."
            str_Help_Obsah = "NÁPOVĚDA - DMS Updater"
            str_Help_Back = "Zpět"
            str_Lock_Warning = "Po aktualizaci firmwaru z verze 1.13 a starších, je potřeba zrušit zámek klávesnice. Pro zrušení zámku klávesnice nejprve zvolte typ baterií a pak zmáčkněte současně tlačítka OK+MENU na dobu delší než 3s."
            str_Help_1 = "1) Připojení DMS k PC" + ControlChars.NewLine 'Help_1
            str_Help_1_1 = "- Po připojení trvá několik vteřin, než proběhne enumerace zařízení." + ControlChars.NewLine     'Help_1_1
            str_Help_1_2 = "- Pokud systém signalizuje připojení nového zařízení, je třeba nainstalovat jeho driver. Ten si systém Win XP a novější automaticky vyhledá přes internet a nainstaluje sám. Pokud se automatická instalace z nějakého důvodu nezdaří, lze driver stáhnout z webu http://www.manufacturer.example/meridla-tlaku/serie-dms-podpora a nainstalovat manuálně. " 'Help_1_2
            str_Help_1_i = "(Pozn.: Instalaci provádějte, když je DMS připojeno k PC.)"
            str_Help_2 = "2) Seznam zařízení" + ControlChars.NewLine 'Help_2
            str_Help_2_1 = "- Jakmile je zařízení připojeno a má nainstalován driver, zobrazí se v seznamu zařízení." + ControlChars.NewLine 'Help_2_1
            str_Help_2_2 = "- Pokud se zařízení nezobrazí v seznamu, zkontrolujte, zda není používáno jiným programem. " 'Help_2_2
            str_Help_2_i = "(Např. DMS Config.)" + ControlChars.NewLine
            str_Help_2_3 = "- Seznam lze aktualizovat stiskem tlačítka ""Obnovit seznam zařízení""." 'Help_2_3
            str_Help_3 = "3) Aktualizace firmwaru" + ControlChars.NewLine     'Help_3
            str_Help_3_1 = "- Aktualizaci firmwaru vybraného DMS ze seznamu, lze provést stiskem tlačítka ""Aktualizovat zvolené zařízení""." + ControlChars.NewLine 'Help_3_1
            str_Help_3_2 = "- Po potvrzení této akce se spustí aktualizace, která trvá cca 10 vteřin." + ControlChars.NewLine 'Help_3_2
            str_Help_3_3 = "- BĚHEM AKTUALIZACE FIRMWARU NEODPOJUJTE DMS OD PC!" + ControlChars.NewLine 'Help_3_3
            str_Help_4 = "4) Rešení problémů" + ControlChars.NewLine  'Help_4
            str_Help_4_1 = "- V případě, že aktualizace skončila chybou, odpojte DMS od PC a resetujte vyjmutím baterií." + ControlChars.NewLine 'Help_4_1
            str_Help_4_2 = "- V případě jakýchkoliv nejasností, kontaktujte  prosím výrobce http://www.manufacturer.example/kontakt." + ControlChars.NewLine    'Help_4_2
            _str_Driver_Radek_1 = "Některé z připojených zařízení, nemá nainstalován FTDI driver."
            _str_Driver_Radek_2 = "Pokud je FTDI driver právě instalován, vyčkejte na dokončení instalace a znovu obnovte seznam zařízení."
            _str_Driver_Radek_3 = "FTDI driver lze  stáhnout  a nainstalovat automaticky pomocí služby Windows Update po připojení DMS k PC nebo ručně z webových stránek http://www.manufacturer.example/meridla-tlaku/serie-dms-podpora."
        Else
            str_Refresh = "Refresh list of devices"
            str_Refreshing = "Refreshing..."
            str_Update = "Update selected device"
            str_Updating = "Updating..."
            str_Finished = "Finished."
            str_Warning = "DO NOT DISCONNECT USB CABLE OR ABORT PROGRAM DURING FIRMWARE UPDATE."
            str_Typ = "Type"
            str_SN = "Serial number"
            str_FW = "Current FW version"
            str_OK = "Update OK"
            str_FW_is_actual = "The firmware version in selected DMS is up to date."
            str_Result_Ok = "Firmware has been successfully updated."
            str_Result_Err = "Error during firmware update - see Help."
            str_Question_1 = "Do you really want to update selected DMS (SN: "
            str_Question_2 = ", FW: "
            str_Question_3 = ") firmware to version " & Verze & "?"
            str_Battery_Low = "The batteries are too weak. Recharge or replace batteries to enable firmware update."
            str_Error = "Communication error."
            str_Missing_Library = "ftd2xx.dll library not found."
            str_Help_Obsah = "HELP - DMS Updater"
            str_Help_Back = "Back"
            str_Lock_Warning = "After updating firmware from version 1.13 and earlier, you need to unlock the keyborad. To turn off the keyboard lock, select the battery type first and then simultaneously press the OK + MENU buttons for more than 3 seconds."
            str_Help_1 = "1) Connecting DMS to PC" + ControlChars.NewLine 'Help_1
            str_Help_1_1 = "- Once the DMS is connected, it takes several seconds to enumerate device." + ControlChars.NewLine   'Help_1_1
            str_Help_1_2 = "- If the system indicates that new hardware has been connected, driver needs to be installed. System Win XP and newer automatically searches and installs driver trought internet. If the automatic installation fails for any reason, the driver can be downloaded from the website http://www.manufacturer.example/pressure-gauges/serie-dms and installed manually. " 'Help_1_2
            str_Help_1_i = "(Note: Carry out manual instalation when DMS is connected to the PC.)"
            str_Help_2 = "2) List of devices" + ControlChars.NewLine 'Help_2
            str_Help_2_1 = "- Once the DMS is connected and the driver is installed, it appears in the device list." + ControlChars.NewLine  'Help_2_1
            str_Help_2_2 = "- If the device does not appear in the list, make sure it is not used by another program. " + ControlChars.NewLine 'Help_2_2
            str_Help_2_i = "(e.g. DMS Config)" + ControlChars.NewLine
            str_Help_2_3 = "- List can be updated by pressing ""Refresh list of devices""." 'Help_2_3
            str_Help_3 = "3) Updating firmware" + ControlChars.NewLine 'Help_3
            str_Help_3_1 = "- Selected DMS firmware can be updated by pressing ""Update selected device""." + ControlChars.NewLine 'Help_3_1
            str_Help_3_2 = "- After confirming this action update begins immediately. It takes about 10 seconds until update is finished." + ControlChars.NewLine 'Help_3_2
            str_Help_3_3 = "- DMS MUST NOT BE DISCONNECTED FROM PC DURING FIRMWARE UPDATE!" 'Help_3_3
            str_Help_4 = "4) Troubleshooting" + ControlChars.NewLine 'Help_4
            str_Help_4_1 = "- If update finished with error, disconnect DMS from the PC and reset it by removing the batteries." + ControlChars.NewLine 'Help_4_1
            str_Help_4_2 = "- In case of any doubt, please contact the manufacturer http://www.manufacturer.example/contact."    'Help_4_2
            _str_Driver_Radek_1 = "Some of devices don't have FTDI driver installed."
            _str_Driver_Radek_2 = "If FTDI driver is being currently instaled, wait for instalation to finish and refresh list of devices again."
            _str_Driver_Radek_3 = "FTDI driver can be downloaded and installed automatically via Windows Update service after connecting DMS to PC or manually from website http://www.manufacturer.example/pressure-gauges/serie-dms-support."
        End If

        ' Copies the chosen texts onto the controls. Runs before Zpracuj_HEX and the first scan in
        ' Okno_load, so the status label already shows the refreshing text.
        Me.Text = str_Titulek
        Tlacitko_Scan.Text = str_Refresh
        Tlacitko_Update.Text = str_Update
        Sloupec_Typ.Text = str_Typ
        Sloupec_SN.Text = str_SN
        Sloupec_FW.Text = str_FW
        Label_Obsah.Text = str_Help_Obsah
        LinkLabel1.Text = str_Help_1
        LinkLabel2.Text = str_Help_2
        LinkLabel3.Text = str_Help_3
        LinkLabel4.Text = str_Help_4
        LinkLabelBack.Text = str_Help_Back
        Status.Text = str_Refreshing
    End Sub

    Private Sub Zkontroluj_Zarizeni()
        ' Lists every USB Plug and Play entity. A non-zero ConfigManagerErrorCode marks a device
        ' Windows reports a problem with, for example no driver installed.
        Dim query As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_PnPEntity WHERE deviceid LIKE 'USB%'")
        Dim zarizeni As System.Management.ManagementObjectCollection = query.Get()
        For Each obj As System.Management.ManagementObject In zarizeni
            If obj("ConfigManagerErrorCode").ToString() <> "0" Then
                Try
                    ' Substring throws when the id is shorter than 21 characters, and ToString
                    ' throws on a missing property; the empty Catch skips such entries. The dialog
                    ' is shown at most once per scan because of Exit For.
                    If obj("deviceid").ToString().Substring(0, 21) = "USB\VID_0403&PID_6015" Then
                        DriverMsgBox.ShowDialog()
                        Exit For
                    End If
                Catch
                End Try
            End If
        Next
        zarizeni.Dispose()
        query.Dispose()
    End Sub

    Private Sub Zkontroluj_Knihovnu()
        'kontrola ftd2xx.dll
        Library_OK = File.Exists(System.Environment.SystemDirectory + "\FTD2XX.DLL")
    End Sub

    Private Sub BW_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BW.DoWork
        ' Runs on the worker thread with the image and handle passed in ARGS, so it touches no
        ' controls directly; progress goes through ReportProgress.
        Dim argumenty As ARGS = CType(e.Argument, ARGS)
        Dim vysledek As Boolean = True

        For i As Integer = 0 To HEX_Konec
            ' VB And is not short-circuit, so every page is still sent after a failed one, and the
            ' result is False if any page failed.
            vysledek = vysledek And Knihovna_USB.ADUC_Q(argumenty.Handle, CByte(i), argumenty.HEX)
            ' Reports the page index, not a percentage. This matches UpdateProgressBar.Maximum
            ' being HEX_Konec, so the bar is full after the last page.
            BW.ReportProgress(i)
        Next
        e.Result = vysledek
    End Sub

    Private Sub BW_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BW.ProgressChanged
        ' Raised on the UI thread by BackgroundWorker, so setting the progress bar here is
        ' allowed.
        UpdateProgressBar.Value = e.ProgressPercentage
    End Sub

    Private Sub BW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BW.RunWorkerCompleted
        ' e.Result is the Boolean set by BW_DoWork. The extra ADUC_U call runs only when every
        ' page was accepted.
        If e.Result Then
            ' Column 0 text is the device handle stored by Tlacitko_Scan_Click, so the selected
            ' item must still be the one being updated.
            If ADUC_U(Convert.ToInt32(Seznam_DMS.SelectedItems(0).Text)) Then
                UpdateMessage.Text = str_Result_Ok + ControlChars.NewLine + ControlChars.NewLine + str_Lock_Warning
                UpdateMessage.ForeColor = Drawing.Color.DarkGreen
            Else
                ' ForeColor is left as the dark red set when the update started, so both error
                ' paths show red text.
                UpdateMessage.Text = str_Result_Err
            End If
        Else
            UpdateMessage.Text = str_Result_Err
        End If
        UpdateStatus.Text = str_Finished
        System.Windows.Forms.Application.DoEvents()
        ' Re-enabled only here or on a failed bootloader start; its click restores the panel and
        ' rescans, which closes and reopens every handle.
        Tlacitko_OK.Enabled = True
    End Sub

    Private Sub Okno_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters: texts first, then the image so HEX_Konec is ready before any update, then
        ' the first scan.
        Nacti_Jazyk()
        Zpracuj_HEX()
        ResizeColumns()
        Tlacitko_Scan.PerformClick()
    End Sub

    Private Sub Tlacitko_Scan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tlacitko_Scan.Click
        Status.ForeColor = Drawing.SystemColors.ControlText
        Status.Text = str_Refreshing
        Status.Visible = True
        Tlacitko_Update.Enabled = False

        ' Each item's text is an open handle, so every one is closed before the list is cleared;
        ' the scan below reopens the devices.
        If Seznam_DMS.Items.Count > 0 Then
            For Each item As ListViewItem In Seznam_DMS.Items
                FT_Close(Convert.ToInt32(item.Text))
            Next
            Seznam_DMS.Items.Clear()
        End If

        ' Lets the status label repaint before the WMI query and the device scan block the UI
        ' thread.
        System.Windows.Forms.Application.DoEvents()
        Zkontroluj_Knihovnu()
        Zkontroluj_Zarizeni()

        If Library_OK Then
            If ScanDevices() Then
                Dim Radek(3) As String

                Dim dmsHandle As Integer

                For i As Integer = 0 To FT_NumberOfDevices - 1
                    ' Or evaluates both string comparisons, while AndAlso keeps OpenByIndex from
                    ' being called for devices with any other description.
                    If (FT_DeviceString(i) = "Evnoren Pressure Meter" Or FT_DeviceString(i) = "MITEZA Pressure Meter") AndAlso _
                        OpenByIndex(i, dmsHandle) Then

                        ' Handshake order: 300 ms timeouts, Evnoren_b_DMS sent at 230400 baud,
                        ' then the queries at 9600 baud.
                        FT_SetTimeouts(dmsHandle, 300, 300)
                        SetCommunication230400(dmsHandle)
                        Evnoren_b_DMS(dmsHandle)
                        SetCommunication9600(dmsHandle)
                        ' And does not short-circuit, so all three queries are sent even if one
                        ' fails; the row is added only when all succeed.
                        If Evnoren_I_DMS(dmsHandle, Radek(3)) And _
                            Evnoren_SerialNumber_Univ(dmsHandle, Radek(2)) And _
                            Evnoren_Type_DMS(dmsHandle, Radek(1)) Then
                            Radek(0) = Convert.ToString(dmsHandle)
                            ' Keeps 5 characters from offset 3 of the serial reply and 4 from
                            ' offset 4 of the version reply. The version column is later compared
                            ' directly with Verze, so both must use the same form.
                            Radek(2) = Radek(2).Substring(3, 5)
                            Radek(3) = Radek(3).Substring(4, 4)
                            Seznam_DMS.Items.Add(New ListViewItem(Radek))
                        Else
                            ' A meter that is not listed has no item to close its handle later.
                            FT_Close(dmsHandle)
                        End If
                    End If
                Next

            End If
            ' Hidden whether or not ScanDevices succeeded; an empty list then leaves the update
            ' button disabled.
            Status.Visible = False
            System.Windows.Forms.Application.DoEvents()
            If Seznam_DMS.Items.Count > 0 Then
                ' Selecting the first row raises SelectedIndexChanged, which sets Posledni_Vyber
                ' to an item of the new list before Seznam_DMS_MouseUp can use it.
                Seznam_DMS.Items(0).Selected = True
                Tlacitko_Update.Enabled = True
            End If
        Else
            Status.Text = str_Missing_Library
            Status.ForeColor = Drawing.Color.DarkRed
            Status.Visible = True
        End If
        Seznam_DMS.Focus()
    End Sub

    Private Sub Tlacitko_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tlacitko_Update.Click
        Seznam_DMS.Focus()
        ' Safe only while a row is selected; the update button is enabled only after a scan
        ' selects one, and Seznam_DMS_MouseUp restores a lost selection.
        Dim LI As ListViewItem = Seznam_DMS.SelectedItems(0)
        ' An equal version string ends here without any traffic to the device.
        If LI.SubItems(3).Text = Verze Then
            MsgBox(str_FW_is_actual)
            Exit Sub
        End If

        Dim odpoved As Boolean
        Dim radek As String = ""
        Dim dmsHandle As Integer = Convert.ToInt32(LI.Text)

        odpoved = Evnoren_y_DMS(dmsHandle, radek)

        If odpoved Then
            ' Four hex characters at offset 16 of the reply are read as a number. For example
            ' "4962" gives &H4962, which is below &H4963, so the update is refused.
            If Convert.ToInt32(radek.Substring(16, 4), 16) < &H4963 Then
                MsgBox(str_Battery_Low)
                odpoved = False
            End If
        Else
            MsgBox(str_Error)
        End If

        ' AndAlso means the question is shown only after a successful reply with a high enough
        ' value.
        If odpoved AndAlso _
            MsgBox(str_Question_1 + LI.SubItems(2).Text + _
                   str_Question_2 + LI.SubItems(3).Text + _
                   str_Question_3, _
                   MsgBoxStyle.YesNo) = MsgBoxResult.Yes _
        Then
            'uvolni pohled
            UpdateStatus.Text = str_Updating
            UpdateMessage.Text = str_Warning
            UpdateMessage.ForeColor = Drawing.Color.DarkRed
            UpdateProgressBar.Value = 0
            UpdateProgressBar.Step = 1
            ' Matches the page indices reported by BW_DoWork, 0 to HEX_Konec.
            UpdateProgressBar.Maximum = HEX_Konec
            ControlPanel.Hide()
            Tlacitko_OK.Enabled = False
            ' Repaints the warning and the hidden panel before the blocking device calls below.
            System.Windows.Forms.Application.DoEvents()

            'vyčistit buffer
            Knihovna_USB.FT_Purge(dmsHandle, 3)
            'aktivace bootloaderu
            odpoved = (FT_SetTimeouts(dmsHandle, 5000, 500) = FT_OK)
            ' And does not short-circuit, so every later step is still attempted after a failure;
            ' odpoved is True only when every step returned True.
            odpoved = odpoved And Evnoren_ResetProgram_DMS(dmsHandle)
            odpoved = odpoved And ADUC_ID_reset(dmsHandle)
            odpoved = odpoved And ADUC_B(dmsHandle, &H80, 45)
            odpoved = odpoved And SetCommunication230400(dmsHandle)
            odpoved = odpoved And ADUC_C(dmsHandle)

            If odpoved Then
                ' Hands the parsed image and handle to BW_DoWork; UI state is restored later in
                ' BW_RunWorkerCompleted.
                BW.RunWorkerAsync(New ARGS(HEX, dmsHandle))
            Else
                ' The worker never starts on this path, so the finished state and the OK button
                ' are set here.
                UpdateMessage.Text = str_Result_Err
                UpdateStatus.Text = str_Finished
                System.Windows.Forms.Application.DoEvents()
                Tlacitko_OK.Enabled = True
            End If
        End If
    End Sub

    Private Sub Tlacitko_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tlacitko_OK.Click
        ' Shows the controls hidden during the update, then rescans so the list reflects the
        ' device's new version.
        ControlPanel.Show()
        Seznam_DMS.Focus()
        Tlacitko_Scan.PerformClick()
    End Sub

    Private Sub Okno_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only the exact Alt+F4 combination is marked handled; any other key or modifier mix
        ' passes through.
        If (e.KeyCode = Keys.F4) And (e.Modifiers = Keys.Alt) Then e.Handled = True
    End Sub

    Private Sub ColumnWidthChangingDisable(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles Seznam_DMS.ColumnWidthChanging
        ' Cancelling and restoring the old width keeps the columns at the sizes set by
        ' ResizeColumns.
        e.Cancel = True
        e.NewWidth = Seznam_DMS.Columns(e.ColumnIndex).Width
    End Sub

    Private Sub Seznam_DMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Seznam_DMS.SelectedIndexChanged
        If CType(sender, ListView).SelectedItems.Count > 0 Then
            ' Remembers the last real selection, because clicking empty list space clears
            ' SelectedItems.
            Posledni_Vyber = CType(sender, ListView).SelectedItems(0)
        End If
    End Sub

    Private Sub Seznam_DMS_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Seznam_DMS.MouseUp
        ' Restores the remembered row when a click left nothing selected. Posledni_Vyber must
        ' belong to the current list, which the selection made at the end of each scan ensures.
        If (Seznam_DMS.Items.Count > 0) AndAlso (Seznam_DMS.SelectedItems.Count <= 0) Then
            Seznam_DMS.Items.Item(Posledni_Vyber.Index).Selected = True
        End If
    End Sub

    Private Sub Help_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Help.MouseUp
        ' Moves focus back to the device list after any click in the help text.
        Seznam_DMS.Focus()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Each help page clears Help, writes its heading in bold underline and then the body, and
        ' hides Obsah; LinkLabelBack sets Obsah visible again.
        Help.Clear()
        AddFormatedText(str_Help_1 + ControlChars.NewLine, FontStyle.Bold Or FontStyle.Underline, System.Drawing.Color.Black)
        AddFormatedText(str_Help_1_1 + ControlChars.NewLine, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_1_2, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_1_i, FontStyle.Italic, System.Drawing.Color.Black)
        Obsah.Visible = False
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Help.Clear()
        AddFormatedText(str_Help_2 + ControlChars.NewLine, FontStyle.Bold Or FontStyle.Underline, System.Drawing.Color.Black)
        AddFormatedText(str_Help_2_1 + ControlChars.NewLine, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_2_2, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_2_i + ControlChars.NewLine, FontStyle.Italic, System.Drawing.Color.Black)
        AddFormatedText(str_Help_2_3, FontStyle.Regular, System.Drawing.Color.Black)
        Obsah.Visible = False
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Help.Clear()
        AddFormatedText(str_Help_3 + ControlChars.NewLine, FontStyle.Bold Or FontStyle.Underline, System.Drawing.Color.Black)
        AddFormatedText(str_Help_3_1 + ControlChars.NewLine, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_3_2 + ControlChars.NewLine, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_3_3, FontStyle.Regular, System.Drawing.Color.DarkRed)
        Obsah.Visible = False
    End Sub

    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Help.Clear()
        AddFormatedText(str_Help_4 + ControlChars.NewLine, FontStyle.Bold Or FontStyle.Underline, System.Drawing.Color.Black)
        AddFormatedText(str_Help_4_1 + ControlChars.NewLine, FontStyle.Regular, System.Drawing.Color.Black)
        AddFormatedText(str_Help_4_2, FontStyle.Regular, System.Drawing.Color.Black)
        Obsah.Visible = False
    End Sub

    Private Sub LinkLabelBack_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelBack.LinkClicked
        Obsah.Visible = True
    End Sub

    Private Sub Help_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles Help.LinkClicked
        ' Starts the link text as a process, which opens it with the system's default handler.
        System.Diagnostics.Process.Start(e.LinkText)
    End Sub

    Private Sub ResizeColumns()
        ' Splits the list width into three columns that add up exactly. Width 301 (remainder 1)
        ' gives 101, 100, 100; width 302 (remainder 2) gives 101, 100, 101.
        Select Case (Seznam_DMS.Width Mod 3)
            Case 0
                Sloupec_Typ.Width = Seznam_DMS.Width \ 3
                Sloupec_SN.Width = Seznam_DMS.Width \ 3
                Sloupec_FW.Width = Seznam_DMS.Width \ 3
            Case 1
                Sloupec_Typ.Width = (Seznam_DMS.Width - 1) \ 3 + 1
                Sloupec_SN.Width = (Seznam_DMS.Width - 1) \ 3
                Sloupec_FW.Width = (Seznam_DMS.Width - 1) \ 3
            Case 2
                Sloupec_Typ.Width = (Seznam_DMS.Width - 2) \ 3 + 1
                Sloupec_SN.Width = (Seznam_DMS.Width - 2) \ 3
                Sloupec_FW.Width = (Seznam_DMS.Width - 2) \ 3 + 1
        End Select
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' MyBase.Dispose runs in Finally, so the form is disposed even if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
