' A print preview dialog around the preview control ppc: it draws a zoom icon, fills a zoom-level
' list and moves the shown page, then closes with a DialogResult that tells the caller what to do
' next. Print returns Yes, first clearing previewMode when FormMain owns the dialog. Accepting the
' print options dialog or the margin setup returns OK, and the margin path first stores its page
' settings in PublicDefine.wkPageSet. PrintType must be set before the form loads: any nonzero
' value disables the options button, and 1 stops page changes from altering the document's print
' range.
Imports System.Windows.Forms

Public Class DlgPreview

    Public PrintType As Integer = 0

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(PublicDefine.gCulture)

        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub DlgPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' 画像(Bmp)読み込み
        Dim ImgPrintZoom As New System.Drawing.Bitmap(My.Resources.ResImage.ImgPrintZoom)

        With PicZoom
            ' The icon is drawn at the top-left of a blank bitmap the size of the picture box,
            ' with magenta keyed out so its background shows through.
            .Image = New System.Drawing.Bitmap(.Width, .Height)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(.Image)

            ImgPrintZoom.MakeTransparent(Color.Magenta) 'マゼンダを透過に
            g.DrawImage(ImgPrintZoom, 0, 0)
            g.Dispose()
            ImgPrintZoom.Dispose()
        End With

        ' The comma-separated list's order must match the index cases in
        ' ComboZoom_SelectedIndexChanged, where 0 means auto-fit; selecting index 0 below raises
        ' that handler.
        Dim arrZoom() As String = GetXmlMsg(PublicDefine.gCulture, "zoom", 0).Split(CChar(","))

        With ComboZoom
            .Items.Clear()
            .Items.AddRange(arrZoom)
            .SelectedIndex = 0
        End With

        If PrintType <> 0 Then
            '印刷オプションボタン使用不可
            BtnOption.Enabled = False
        End If

    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        ' Compares Owner with the FormMain default instance, so previewMode is cleared only when
        ' that instance owns this dialog.
        If Me.Owner Is FormMain Then
            CType(Owner, FormMain).previewMode = False
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub BtnOption_Click(sender As Object, e As EventArgs) Handles BtnOption.Click

        Dim DlgOpt As New DlgPrintOpt With {
            .PrintType = Me.PrintType
        }

        ' Cancelling the options dialog leaves the preview open.
        If DlgOpt.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

        DlgOpt.Dispose()

    End Sub

    Private Sub BtnMargin_Click(sender As Object, e As EventArgs) Handles BtnMargin.Click
        ' 「余白と用紙サイズの設定」ダイアログ

        With New PageSetupDialog
            .Document = ppc.Document
            .PageSettings = CType(ppc.Document.DefaultPageSettings, System.Drawing.Printing.PageSettings)
            .PrinterSettings = New System.Drawing.Printing.PrinterSettings
            ' Margins are in hundredths of an inch; only margins can be edited, because paper,
            ' orientation and printer are all disabled.
            .MinMargins = New System.Drawing.Printing.Margins(10, 10, 10, 10)
            .AllowPaper = False
            .AllowOrientation = False
            .AllowMargins = True
            .AllowPrinter = False
            .ShowHelp = False
            .ShowNetwork = True
            .EnableMetric = True

            Try
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    PublicDefine.wkPageSet = .PageSettings
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If

            Catch ex As Exception
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")

            Finally
                ' Runs whether the dialog was accepted, cancelled or threw.
                .Dispose()
            End Try

        End With

    End Sub

    ''=========================================================
    ''
    ''メソッド      :UpDwnPage_ValueChanged
    ''
    ''機能　        :プレビュー　ページ変更
    ''
    ''引数          :なし            
    ''
    ''返値          :なし
    ''
    ''=========================================================
    Private Sub UpDwnPage_ValueChanged(sender As Object, e As EventArgs) Handles UpDwnPage.ValueChanged
        ' StartPage is zero-based and the spinner is one-based, so a value of 3 shows page index
        ' 2.
        ppc.StartPage = CInt(UpDwnPage.Value - 1)

        If PrintType <> 1 Then

            If Not ppc.Document Is Nothing Then

                ' FromPage follows the shown page on both settings objects, and InvalidatePreview
                ' then regenerates the preview with that range.
                ppc.Document.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages
                ppc.Document.PrinterSettings.FromPage = CInt(UpDwnPage.Value)

                ppc.Document.DefaultPageSettings.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages
                ppc.Document.DefaultPageSettings.PrinterSettings.FromPage = CInt(UpDwnPage.Value)

                ppc.InvalidatePreview()
            End If

        End If

    End Sub

    Private Sub ComboZoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboZoom.SelectedIndexChanged

        With ppc
            ' Index 0, or -1 when nothing is selected, turns on auto-fit. Index 4 gives 1.25,
            ' which is 125%, and an index above 7 keeps the previous Zoom with AutoZoom off.
            If ComboZoom.SelectedIndex < 1 Then
                .AutoZoom = True

            Else
                .AutoZoom = False
                Select Case ComboZoom.SelectedIndex
                    Case 1
                        .Zoom = 0.5
                    Case 2
                        .Zoom = 0.75
                    Case 3
                        .Zoom = 1
                    Case 4
                        .Zoom = 1.25
                    Case 5
                        .Zoom = 1.5
                    Case 6
                        .Zoom = 2
                    Case 7
                        .Zoom = 3
                End Select
            End If

        End With

    End Sub


End Class
