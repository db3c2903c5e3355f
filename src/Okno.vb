<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Okno
    Inherits System.Windows.Forms.Form

#Region "Proměnné"

    ''' <summary>
    ''' Private compile-time constant, so it is visible only inside Okno and its other partial parts
    ''' and is fixed for each build.
    ''' </summary>
    Private Const _Verze As String = "1.15"

    ''' <summary>
    ''' These three fields are Public, so code outside the form can read and replace them; HEX stays
    ''' Nothing until an array is assigned, and HEX_Konec starts at 0.
    ''' </summary>
    Public HEX_Soubor As String
    Public HEX() As Byte
    Public HEX_Konec As Integer
    ''' <summary>
    ''' Dim at class level makes each of these string fields Private to Okno; all start as Nothing,
    ''' so any reader must run after they are assigned.
    ''' </summary>
    Dim str_Refresh As String
    Dim str_Refreshing As String
    Dim str_Update As String
    Dim str_Updating As String
    Dim str_Finished As String
    Dim str_Warning As String
    Dim str_Typ As String
    Dim str_SN As String
    Dim str_FW As String
    Dim str_OK As String
    Dim str_FW_is_actual As String
    Dim str_Result_Ok As String
    Dim str_Result_Err As String
    Dim str_Question_1 As String
    Dim str_Question_2 As String
    Dim str_Question_3 As String
    Dim str_Battery_Low As String
    Dim str_Error As String
    Dim str_Missing_Library As String
    Dim str_Help_Obsah As String
    Dim str_Help_Back As String
    Dim str_Lock_Warning As String
    Dim str_Help_1 As String
    Dim str_Help_1_1 As String
    Dim str_Help_1_2 As String
    Dim str_Help_1_i As String
    Dim str_Help_2 As String
    Dim str_Help_2_1 As String
    Dim str_Help_2_2 As String
    Dim str_Help_2_i As String
    Dim str_Help_2_3 As String
    Dim str_Help_3 As String
    Dim str_Help_3_1 As String
    Dim str_Help_3_2 As String
    Dim str_Help_3_3 As String
    Dim str_Help_4 As String
    Dim str_Help_4_1 As String
    Dim str_Help_4_2 As String
    Dim _str_Titulek As String
    Dim _str_Driver_Radek_1 As String
    Dim _str_Driver_Radek_2 As String
    Dim _str_Driver_Radek_3 As String
    ''' <summary>
    ''' Starts as Nothing, so code using it must allow for that until an item has been stored.
    ''' </summary>
    Dim Posledni_Vyber As ListViewItem
    ''' <summary>
    ''' Defaults to False until code sets it.
    ''' </summary>
    Dim Library_OK As Boolean
    ''' <summary>
    ''' As a field initializer this runs once per Okno, after the base Form constructor and before
    ''' the remaining constructor body, and hands the form itself to Driver_message.
    ''' </summary>
    Dim DriverMsgBox As New Driver_message(Me)

#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls through Handles clauses, and assigning a
    ''' new object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents ControlPanel As System.Windows.Forms.Panel
    Friend WithEvents Tlacitko_Update As System.Windows.Forms.Button
    Friend WithEvents Tlacitko_Scan As System.Windows.Forms.Button
    Friend WithEvents Seznam_DMS As System.Windows.Forms.ListView
    Friend WithEvents Sloupec_Typ As System.Windows.Forms.ColumnHeader
    Friend WithEvents Sloupec_SN As System.Windows.Forms.ColumnHeader
    Friend WithEvents Sloupec_FW As System.Windows.Forms.ColumnHeader
    Friend WithEvents Sloupec_Handle As System.Windows.Forms.ColumnHeader
    Friend WithEvents UpdatePanel As System.Windows.Forms.Panel
    Friend WithEvents Tlacitko_OK As System.Windows.Forms.Button
    Friend WithEvents UpdateProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents UpdateStatus As System.Windows.Forms.Label
    Friend WithEvents UpdateMessage As System.Windows.Forms.Label
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents Help As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' BackgroundWorker raises progress and completion events on the thread that started it when
    ''' that thread has a UI context, so handlers can update these controls.
    ''' </summary>
    Friend WithEvents BW As System.ComponentModel.BackgroundWorker
    Friend WithEvents Obsah As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label_Obsah As System.Windows.Forms.Label
    Friend WithEvents PanelHelp As System.Windows.Forms.Panel
    Friend WithEvents LinkLabelBack As System.Windows.Forms.LinkLabel
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer

End Class
