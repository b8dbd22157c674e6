Imports System.IO
Imports System.Xml
Imports Ex.SecViewer

''' <summary>
''' View > Options (DlgOption) as FormMain opens it: the choices are saved to the settings file and
''' shown by the open record and by one opened afterwards.
''' </summary>
Public Class OptionTests
    Implements IDisposable

    ''' <summary>
    ''' Each test object gets its own temporary folder, named with a GUID in "N" form, so runs do
    ''' not share a settings copy and Dispose can delete the folder with everything in it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "option_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
    ''' <summary>
    ''' This is read when the object is built, before New points FXML_SETING at the copy, so Dispose
    ''' can put the original path back.
    ''' </summary>
    Private ReadOnly oldSetting As String = PublicDefine.FXML_SETING

    Public Sub New()
        Directory.CreateDirectory(dir)
        PublicDefine.FXML_SETING = Path.Combine(dir, "setting.xml")
        ' The dialog starts from the real settings, but saving writes only into the temporary
        ' copy.
        File.Copy(oldSetting, PublicDefine.FXML_SETING)
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is closed before the path is restored and the folder is deleted.
        main.Close()
        PublicDefine.FXML_SETING = oldSetting
        Directory.Delete(dir, True)
    End Sub

    Private Function Open(ByVal name As String) As FormRecord
        ' The helper answers OK to any message box shown while the record opens. DoEvents runs
        ' pending work before the helper's timer stops. The new record is then the active MDI
        ' child.
        Using ModalHelper.Answer(DialogResult.OK)
            main.OpenFileMdiChild(RecordData.WriteMain(Path.Combine(dir, name)))
            Application.DoEvents()
        End Using
        Return CType(main.ActiveMdiChild, FormRecord)
    End Function

    Private Shared Function AllOf(ByVal c As Control) As IEnumerable(Of Control)
        ' Each child comes first, followed by its own descendants. The control c itself is not
        ' included.
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(AllOf(k)))
    End Function

    ''' <summary>The colour painted at the middle of c.</summary>
    Private Shared Function Centre(ByVal c As Control) As Integer
        Using bmp As New Bitmap(c.Width, c.Height)
            c.DrawToBitmap(bmp, New Rectangle(0, 0, c.Width, c.Height))
            ' For a 30 x 20 control, the pixel read is (15, 10).
            Return bmp.GetPixel(c.Width \ 2, c.Height \ 2).ToArgb()
        End Using
    End Function

    ''' <summary>Mono shows a ColorDialog as a form of its own: click its red swatch, then OK.</summary>
    Private Shared Sub PickRed(ByVal f As Form)
        If f.GetType().Name <> "DialogForm" Then Return
        ' The swatch is taken to be a control with no children, narrower than 40 pixels, whose
        ' centre renders pure red.
        Dim red As Control = AllOf(f).FirstOrDefault(Function(c) c.Controls.Count = 0 AndAlso c.Width < 40 AndAlso Centre(c) = Color.Red.ToArgb())
        If red Is Nothing Then
            f.DialogResult = DialogResult.Cancel   ' no swatch: let the asserts fail rather than hang
            Return
        End If
        ' OnClick is protected, so a click on a control that is not a Button is raised through
        ' reflection.
        red.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(red, {EventArgs.Empty})
        AllOf(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    <Fact>
    Public Sub OptionsSaveColourAndDateFormatAndRedrawRecords()
        Dim frm As FormRecord = Open("a")
        ' The first alarm row is shown in the default date format before the options change.
        Assert.Equal("2024/01/02 03:04:03", Trim(CStr(frm.DgvAlm.Item(0, 0).FormattedValue)))
        Using h = ModalHelper.Handle(Of DlgOption)(
            Sub(dlg)
                ' A new helper has an empty seen list, so it also offers DlgOption and the main
                ' windows to PickRed, which ignores them by type name.
                Using ModalHelper.Handle(Of Form)(AddressOf PickRed)
                    dlg.BtnBG.PerformClick()
                End Using
                dlg.RadioDate4.PerformClick()
                dlg.OK_Button.PerformClick()
            End Sub)
            main.MenuDispOpt.PerformClick()
            Assert.Empty(h.Messages)
        End Using
        Dim doc As New XmlDocument
        doc.Load(PublicDefine.FXML_SETING)
        Assert.Equal(Color.Red.ToArgb(), ColorTranslator.FromHtml(doc.SelectSingleNode("/data/bgcolor").InnerText).ToArgb())
        Assert.Equal("3", doc.SelectSingleNode("/data/fmt").InnerText)
        ' Both records are checked: the one open when the options changed and the one opened
        ' after.
        For Each f As FormRecord In {frm, Open("b")}
            Assert.Equal(Color.Red.ToArgb(), f.PicGraph.BackColor.ToArgb())
            Assert.Equal("Jan 02 2024 03:04:03", Trim(CStr(f.DgvAlm.Item(0, 0).FormattedValue)))
        Next
    End Sub
End Class
