' Lists one entry per gSetup element, showing its tab name from GetTabName and its host, so the
' list index equals the gSetup index. After an OK result the caller reads vno for the chosen
' setup; Cancel leaves vno unchanged.
Imports System.Threading

Public Class DlgSelect
    Public vno As Integer

    Public Sub New()
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' ダイアログがロードされる時
    ''' </summary>
    Private Sub DlgSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim lst As New System.Collections.ArrayList
        Dim tname As String

        '//タブ、ビュワーの表示
        For i = 0 To gSetup.Length - 1
            tname = GetTabName(i)
            lst.Add(String.Format("{0} - {1}", tname, gSetup(i).host))
        Next
        With ListSel
            .Items.Clear()
            ' Passing the first item's type makes ToArray build a String array, and reading lst(0)
            ' needs gSetup to have at least one element.
            .Items.AddRange(lst.ToArray(lst(0).GetType()))
            ' The first setup is preselected, so OK returns index 0 unless the user picks another.
            .SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    ''' [OK]ボタンが押された時
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        vno = ListSel.SelectedIndex
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' [キャンセル]ボタンが押された時
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


End Class
