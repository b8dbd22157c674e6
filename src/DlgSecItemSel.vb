' Shows one checkbox per item, set from the shared SecVis flags, and saves the user's choices to
' the settings XML file. Load fills the checkbox array that the OK handler reads, so it must run
' first. On OK the flags are written back to SecVis, then stored as a comma-separated list in the
' fda_opt node.
Imports System.Xml
Imports System.Windows.Forms

Public Class DlgSecItemSel
    Private chkItemVisible() As CheckBox
    Public Sub New()
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub

    Private Sub DlgSecItemSel_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Each box's position in this array is the SecVis index it reads and writes.
        chkItemVisible = GetControlArrayByName(Me, "CheckItemVisible")
        For i = 0 To chkItemVisible.Length - 1
            If SecVis(i) = "0" Then
                chkItemVisible(i).Checked = False
            Else
                chkItemVisible(i).Checked = True
            End If
        Next
    End Sub
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Dim DocXML As New XmlDocument
        Dim cNode As XmlNode
        For i = 0 To chkItemVisible.Length - 1
            If chkItemVisible(i).Checked = False Then
                SecVis(i) = "0"
            Else
                SecVis(i) = "1"
            End If
        Next
        Try
            Dim sDomainAndUser As String = Environment.UserDomainName + "\" + Environment.UserName
            ' The current user is given full control of the settings file before it is loaded and
            ' saved.
            AddFileSecurity(FXML_SETING, sDomainAndUser, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)

            DocXML.Load(FXML_SETING)
            cNode = DocXML.SelectSingleNode("/data/fda_opt")

            ' With boxes checked, unchecked, checked the text becomes "1,0,1".
            cNode.InnerText = ""
            For j = 0 To chkItemVisible.Length - 1
                cNode.InnerText += SecVis(j)
                If j < chkItemVisible.Length - 1 Then
                    cNode.InnerText += ","
                End If
            Next
            DocXML.Save(FXML_SETING)
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")
            ' Leaving here keeps the dialog open, though SecVis already holds the new flags.
            Exit Sub
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
