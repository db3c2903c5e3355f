Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test sets up as the program would find it: a simulated USB devices file, the FTD2XX
''' stand-in where Okno looks for the library, and an English culture; and the answering of the
''' modal boxes that Okno shows.
''' </summary>
Friend Module Prostredi

    ''' <summary>
    ''' Writes the devices file into a new current folder and points DMS_DEVICES at it. The
    ''' stand-in is copied there as "\FTD2XX.DLL", the name that Zkontroluj_Knihovnu looks for
    ''' under Mono, unless knihovna is False.
    ''' </summary>
    Function Priprav(ByVal zarizeni As String, Optional ByVal knihovna As Boolean = True) As String
        Dim slozka As String = IO.Path.Combine(IO.Path.GetTempPath(), "dms-" + Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(slozka)
        IO.File.WriteAllText(IO.Path.Combine(slozka, "devices.txt"), zarizeni)
        Environment.SetEnvironmentVariable("DMS_DEVICES", IO.Path.Combine(slozka, "devices.txt"))
        Environment.CurrentDirectory = slozka
        If knihovna Then IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FTD2XX.DLL"), "\FTD2XX.DLL")
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Return slozka
    End Function

    ''' <summary>
    ''' Runs akce and presses the button `tlacitko` of each modal box that it shows; returns those
    ''' boxes.
    ''' </summary>
    Function Odpovidej(ByVal akce As Action, ByVal tlacitko As String) As List(Of Form)
        Dim dialogy As New List(Of Form)
        Dim casovac As New Timer With {.Interval = 50}
        AddHandler casovac.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If dialog.Modal AndAlso dialog.Visible AndAlso dialog.DialogResult = DialogResult.None Then
                        dialogy.Add(dialog)
                        Stiskni(dialog, tlacitko)
                    End If
                Next
            End Sub
        casovac.Start()
        Try
            akce()
        Finally
            casovac.Stop()
        End Try
        Return dialogy
    End Function

    Private Sub Stiskni(ByVal ovladac As Control, ByVal tlacitko As String)
        For Each prvek As Control In ovladac.Controls
            If TypeOf prvek Is Button AndAlso prvek.Text.Replace("&", "") = tlacitko Then CType(prvek, Button).PerformClick()
            Stiskni(prvek, tlacitko)
        Next
    End Sub

    ''' <summary>
    ''' The message of a box shown by MsgBox, which Mono's message box keeps in a field of its own.
    ''' </summary>
    Function Zprava(ByVal dialog As Form) As String
        Return CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
    End Function

    ''' <summary>
    ''' Lets the form's events run until podminka holds, at most 30 seconds.
    ''' </summary>
    Sub Cekej(ByVal podminka As Func(Of Boolean))
        Dim konec As Date = Date.Now.AddSeconds(30)
        Do Until podminka() OrElse Date.Now > konec
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

End Module
