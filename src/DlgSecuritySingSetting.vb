' Lets the user pick a sign status and type a short message. The caller sets user and opt before
' showing it, then reads sts and msg after an OK result. Status names come from SignStsTable
' without entry 0, so sts matches the table index of the chosen name.
Imports System.Threading

Public Class DlgSecuritySingSetting
    Public user As String
    Public opt As String
    Public msg As String
    Public sts As Integer

    Public Sub New()
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()

    End Sub
    Private Sub DlgSecuritySingSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sname() As String = Nothing

        ' Entry 0 is skipped, so combo index n holds table entry n+1.
        For i As Integer = 1 To (SignStsTable.Length - 1)
            ReDim Preserve sname(i - 1)
            sname(i - 1) = SignStsTable(i)
        Next

        LabelUser.Text = user & Space(1) & opt
        ComboSingSts.Items.AddRange(sname)

        ComboSingSts.SelectedIndex = -1


    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' With no status chosen, OK does nothing and the dialog stays open.
        If ComboSingSts.SelectedIndex <> -1 Then
            ' Adding 1 maps the combo index back to the SignStsTable index; for example, the first
            ' item gives sts 1.
            sts = ComboSingSts.SelectedIndex + 1
            msg = TextMsg.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub TextMsg_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextMsg.KeyPress
        ' jlen is the LenB size of the typed character, which is added to the size of the current
        ' text.
        Dim jlen As Integer = LenB(e.KeyChar)
        Dim msg As String = TextMsg.Text
        ' A key is refused when the text would pass 52 by LenB; backspace always passes.
        If (LenB(msg) + jlen > 52) And e.KeyChar <> Chr(8) Then
            e.Handled = True
        End If

    End Sub

End Class
