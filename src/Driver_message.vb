''' <summary>
''' The warning that a connected device has no FTDI driver: the title and three lines of the Okno
''' that shows it, and an OK button that closes it.
''' </summary>
Public Class Driver_message
    Inherits System.Windows.Forms.Form

    Private ReadOnly _Okno As Okno

    Friend WithEvents Radky As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Radek_1 As System.Windows.Forms.Label
    Friend WithEvents Radek_2 As System.Windows.Forms.Label
    Friend WithEvents Radek_3 As System.Windows.Forms.Label
    Friend WithEvents Tlacitko_OK As System.Windows.Forms.Button

    Public Sub New(ByVal okno As Okno)
        _Okno = okno
        Radky = New System.Windows.Forms.FlowLayoutPanel()
        Radek_1 = New System.Windows.Forms.Label()
        Radek_2 = New System.Windows.Forms.Label()
        Radek_3 = New System.Windows.Forms.Label()
        Tlacitko_OK = New System.Windows.Forms.Button()

        Radky.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Radky.AutoSize = True
        Radky.Padding = New System.Windows.Forms.Padding(10)
        For Each radek As System.Windows.Forms.Label In New System.Windows.Forms.Label() {Radek_1, Radek_2, Radek_3}
            radek.AutoSize = True
            radek.MaximumSize = New System.Drawing.Size(400, 0)
            radek.Margin = New System.Windows.Forms.Padding(0, 0, 0, 10)
            Radky.Controls.Add(radek)
        Next
        Tlacitko_OK.Text = "OK"
        Tlacitko_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Tlacitko_OK.Anchor = System.Windows.Forms.AnchorStyles.None
        Radky.Controls.Add(Tlacitko_OK)

        Me.Controls.Add(Radky)
        Me.AcceptButton = Tlacitko_OK
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' The texts are read when the dialog is shown, since Okno sets them in its own Load.
    ''' </summary>
    Private Sub Driver_message_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = _Okno.str_Titulek
        Radek_1.Text = _Okno.str_Driver_Radek_1
        Radek_2.Text = _Okno.str_Driver_Radek_2
        Radek_3.Text = _Okno.str_Driver_Radek_3
    End Sub

End Class
