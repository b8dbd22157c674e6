Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Ex.SecViewer

''' <summary>
''' Signing a secure record and its security log, through FormMain's menu and toolbar. The record
''' (SecureRecordData with records) is taken into the record store by the record manager's
''' ExSecRenewal and opened as FormMain opens it after the manager's OK (which sits behind the
''' dongle check).
''' </summary>
Public Class SigningTests
    Implements IDisposable

    ''' <summary>
    ''' Kept so Dispose can point FXML_SETING back at the real settings file; the constructor
    ''' redirects it to a copy under tmp.
    ''' </summary>
    Private ReadOnly orgSetting As String = PublicDefine.FXML_SETING
    Private ReadOnly orgCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' PATH is saved because the security log test puts its own bin folder in front of it; Dispose
    ''' sets it back.
    ''' </summary>
    Private ReadOnly orgPath As String = Environment.GetEnvironmentVariable("PATH")
    ''' <summary>
    ''' A new folder name per test instance, so each test gets its own media and record store;
    ''' Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "sign" & Guid.NewGuid().ToString("N"))
    Private ReadOnly media As String = Path.Combine(tmp, "media")
    Private ReadOnly fda As String = Path.Combine(tmp, "fda")
    ''' <summary>
    ''' The application's default FormMain instance, shared by every test in the run, so Dispose
    ''' closes it to leave no record window open for the next test.
    ''' </summary>
    Private ReadOnly main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
    ''' <summary>
    ''' The reason holds a comma and double quotes, so the CSV check sees it quoted: the whole field
    ''' wrapped in quotes and each inner quote doubled.
    ''' </summary>
    Private Const Reason As String = "QA ok, ""lot 12"""

    ''' <summary>
    ''' Order matters: the en-US tables load first, the settings copy is saved and made current, and
    ''' only then is the media written for the record manager to take in.
    ''' </summary>
    Public Sub New()
        ' en-US prints a record without stop time as "12:00:00 AM", not "0:00:00".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        PublicDefine.gCulture = "en-US"
        XmlModule.ReadXmlTables("en-US")
        Directory.CreateDirectory(fda)
        Dim doc As New Xml.XmlDocument
        doc.Load(orgSetting)
        ' Points the record store at this test's fda folder, so ExSecRenewal fills fda and not the
        ' store named in the real settings.
        doc.SelectSingleNode("/data/fda_dir").InnerText = fda
        PublicDefine.FXML_SETING = Path.Combine(tmp, "setting.xml")
        doc.Save(PublicDefine.FXML_SETING)
        SecureRecordData.WriteMedia(media, "001", True)
    End Sub

    ''' <summary>
    ''' FormMain is closed while the settings path still names the copy; the culture, PATH and
    ''' settings path are then restored before tmp is removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        main.Close()
        Thread.CurrentThread.CurrentCulture = orgCulture
        Environment.SetEnvironmentVariable("PATH", orgPath)
        PublicDefine.FXML_SETING = orgSetting
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>The record manager with media taken in (once) and recorder 0's list shown.</summary>
    Private Function Manager() As DlgSecurityList
        Dim dlg As New DlgSecurityList
        Using h = ModalHelper.Answer(DialogResult.Cancel)
            dlg.Show()
            ' Media is taken in only when the recorder's folder is not yet in the store, so a
            ' later call in the same test shows the store as it stands, with any signature made
            ' since.
            If Not Directory.Exists(Path.Combine(fda, "EXSEC_" & SecureRecordData.Recorder)) Then
                GetType(DlgSecurityList).GetMethod("ExSecRenewal", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, New Object() {media, False})
            End If
            ' Choosing recorder 0 fills the grid; the Cancel answer would let a message pass
            ' unnoticed, so the empty message list is checked as well.
            dlg.ComboRecoder.SelectedIndex = 0
            Assert.Empty(h.Messages)
        End Using
        Return dlg
    End Function

    ''' <summary>
    ''' Opens the listed record through FormMain's File > Open; the manager answers as its open
    ''' button does after the dongle check and the login.
    ''' </summary>
    Private Function OpenSecure() As FormRecord
        main.Show()
        ' Runs the manager once before File > Open, so the store already holds the record when
        ' FormMain's own manager opens.
        Manager().Close()
        ' The intercepted manager is filled as its open button fills it: cell 16 gives the record
        ' path, cell 4 the batch name and cell 2 the serial. Setting DialogResult to OK then ends
        ' the modal call.
        Using ModalHelper.Handle(Of DlgSecurityList)(Sub(d)
                                                         d.ComboRecoder.SelectedIndex = 0
                                                         Dim r As DataGridViewRow = d.dgvSecList.Rows(0)
                                                         d.FilePath = CStr(r.Cells(16).Value)
                                                         d.BatchName = CStr(r.Cells(4).Value)
                                                         d.mcninf = CStr(r.Cells(2).Value)
                                                         d.mcnmemo = ""
                                                         d.DialogResult = DialogResult.OK
                                                     End Sub)
            main.MenuFileOpen.PerformClick()
        End Using
        ' Lets the record window FormMain opens be set up before ActiveMdiChild is read.
        Application.DoEvents()
        Return CType(main.ActiveMdiChild, FormRecord)
    End Function

    ''' <summary>Signs slot 1 from the toolbar, logging in as user; returns the messages shown.</summary>
    Private Function Sign(ByVal user As String, ByVal pass As String) As List(Of String)
        Dim msgs As New List(Of String)
        ' A single handler answers every form that comes up during signing: message boxes are
        ' noted and confirmed, the login gets the given user, and the sign settings get status 0
        ' and Reason.
        Using ModalHelper.Handle(Of Form)(Sub(f)
                                              If TypeOf f Is DlgMsgBox Then
                                                  msgs.Add(CType(f, DlgMsgBox).LblMsg.Text)
                                                  f.DialogResult = DialogResult.OK
                                              ElseIf TypeOf f Is DlgLogin Then
                                                  Dim d As DlgLogin = CType(f, DlgLogin)
                                                  d.UsernameComboBox.SelectedItem = user
                                                  d.PasswordTextBox.Text = pass
                                                  d.OK.PerformClick()
                                                  ' If OK leaves the login dialog still visible, the
                                                  ' credentials were refused; Cancel closes it so the
                                                  ' modal call returns.
                                                  If d.Visible Then d.Cancel.PerformClick()   ' refused
                                              ElseIf TypeOf f Is DlgSecuritySingSetting Then
                                                  Dim d As DlgSecuritySingSetting = CType(f, DlgSecuritySingSetting)
                                                  d.ComboSingSts.SelectedIndex = 0
                                                  d.TextMsg.Text = Reason
                                                  d.OK_Button.PerformClick()
                                              End If
                                          End Sub)
            main.TsbSing1.PerformClick()
        End Using
        Return msgs
    End Function

    <Fact>
    Public Sub SignSlot1ShowsSignedStateAndSurvivesReopen()
        Dim frm As FormRecord = OpenSecure()
        Dim secm As String = frm.FilePath
        Assert.True(main.TsbSing1.Enabled)
        ' The record has no stop time, so the second confirmation comes too.
        Assert.Equal({GetXmlMsg("en-US", "msg", 29), GetXmlMsg("en-US", "msg", 45)}, Sign(SecureRecordData.User, SecureRecordData.Pass).ToArray())
        ' The signed file still passes its CRC check.
        Assert.Equal(0, CrcModule.CheckCRC(secm, frm))
        Assert.False(main.TsbSing1.Enabled)
        Assert.False(main.MenuSecSin1.Enabled)
        ' The menu text starts with the print label, slot number 1 and the chosen status, each
        ' followed by a space.
        Assert.StartsWith(SignPrintTable(1) & "1 " & SignStsTable(1) & " ", main.MenuSecSin1.Text)
        Assert.True(main.TsbSing2.Enabled)
        Assert.Equal(SecureRecordData.User, frm.DgvSing.Rows(0).Cells(2).Value)
        frm.Close()

        ' Reopening from the store shows that the signature was written to the file and is not
        ' just held by the open window.
        frm = OpenSecure()
        Assert.False(main.TsbSing1.Enabled)
        With frm.DgvSing.Rows(0)
            Assert.Equal(SignStsTable(1), .Cells(1).Value)
            Assert.Equal(SecureRecordData.User, .Cells(2).Value)
            Assert.NotEqual("", CStr(.Cells(4).Value))
            Assert.Equal(Reason, .Cells(5).Value)
        End With
        ' The signature CSV quotes the user and the reason.
        Dim csv As String = Path.Combine(tmp, "sig.csv")
        ' The signature rows are read from sig_dms.csv beside the given sig.csv, in code page 932.
        frm.ConvDataToCSV(csv, 1, 0, frm.GetStEdTime(0), frm.GetStEdTime(1))
        Assert.Contains(File.ReadAllLines(Path.Combine(tmp, "sig_dms.csv"), Text.Encoding.GetEncoding(932)),
                        Function(l) l.Contains(",""" & SecureRecordData.User & """,") AndAlso l.EndsWith(",""QA ok, """"lot 12"""""","))
        frm.Close()
        ' The record manager's list (SecList.mng) names the signer.
        Dim dlg As DlgSecurityList = Manager()
        Assert.Equal(SignStsTable(1), dlg.dgvSecList.Rows(0).Cells(7).Value)
        Assert.Equal(SecureRecordData.User, CStr(dlg.dgvSecList.Rows(0).Cells(8).Value).Trim())
        dlg.Close()
    End Sub

    <Fact>
    Public Sub UserWithoutSigningPermissionIsRefused()
        Dim frm As FormRecord = OpenSecure()
        ' The record's bytes are kept so the test can show that a refused signing leaves the file
        ' unchanged.
        Dim before() As Byte = File.ReadAllBytes(frm.FilePath)
        Assert.Equal({GetXmlMsg("en-US", "msg", 35)}, Sign(SecureRecordData.Guest, SecureRecordData.GuestPass).ToArray())
        Assert.Equal(before, File.ReadAllBytes(frm.FilePath))
        ' After a refusal slot 1 stays open for signing.
        Assert.True(main.TsbSing1.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub SecurityLogListsNewestFirstOpensParameterFileAndPreviews()
        Dim dir As String = Path.Combine(media, "EXSEC_" & SecureRecordData.Recorder, "001")
        ' The log goes into the media before OpenSecure, which takes the media in on its first
        ' call, so the log reaches the store with the record.
        SecureRecordData.WriteSecLog(Path.Combine(dir, "security_log.dat"), "LOGIN", "PARAMETER CHANGE", "LOGOUT")
        Dim frm As FormRecord = OpenSecure()
        ' Entry [001] (RunTime + 1 day) has its parameter file beside the record store.
        Dim prm As String = Path.Combine(fda, "EXSEC_" & SecureRecordData.Recorder, "prm")
        Directory.CreateDirectory(prm)
        ' The parameter file name is "001_" plus the date of RunTime plus one day as yyMMdd, plus
        ' ".dps", placed in the prm folder beside the recorder's store.
        Dim dps As String = Path.Combine(prm, "001_" & SecureRecordData.RunTime.AddDays(1).ToString("yyMMdd") & ".dps")
        File.WriteAllText(dps, "")
        ' The system's opener: a stand-in xdg-open that notes what it was given.
        Dim bin As String = Path.Combine(tmp, "bin")
        Directory.CreateDirectory(bin)
        Dim opened As String = Path.Combine(tmp, "opened")
        ' The script writes its first argument into the opened file, so the test can see which
        ' path the log dialog handed to xdg-open.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opened & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        ' bin goes first on PATH, so this xdg-open is found before any other.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & orgPath)

        Dim rows()() As String = Nothing
        Dim enabled() As Boolean = Nothing
        Dim pages As String = Nothing
        Dim err As Exception = Nothing
        ' A failure inside the handler is kept in err and thrown again after the click returns.
        ' The Finally always closes the log dialog, so the modal call cannot hang.
        Using ModalHelper.Handle(Of DlgSecurityLog)(Sub(d)
                                                        Try
                                                            Dim g As DataGridView = d.PnlList.Controls.OfType(Of DataGridView)().Single()
                                                            rows = g.Rows.Cast(Of DataGridViewRow).Select(Function(r) {CStr(r.Cells(1).Value), CStr(r.Cells(2).Value)}).ToArray()
                                                            enabled = g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.Cells(3), DataGridViewDisableButtonCell).Enabled).ToArray()
                                                            ' Row 1 is entry [001], because the list runs newest
                                                            ' first, and column 3 holds its open button, the
                                                            ' only one enabled.
                                                            d.dgvLogList_CellClick(g, New DataGridViewCellEventArgs(3, 1))
                                                            d.Preview_Button.PerformClick()
                                                            Dim prev As DlgPreview = Application.OpenForms.OfType(Of DlgPreview)().Single()
                                                            pages = prev.LblPageMax.Text
                                                            prev.Close()
                                                        Catch ex As Exception
                                                            err = ex
                                                        Finally
                                                            d.SecLogClose_Button.PerformClick()
                                                        End Try
                                                    End Sub)
            main.TsbSecLog.PerformClick()
        End Using
        If err IsNot Nothing Then Throw err
        frm.Close()
        Assert.Equal({"[002] LOGOUT", "[001] PARAMETER CHANGE", "[000] LOGIN"}, rows.Select(Function(r) r(1)).ToArray())
        Assert.All(rows, Sub(r) Assert.Equal(SecureRecordData.User, r(0)))
        Assert.Equal({False, True, False}, enabled)
        ' The opener runs as its own process, so the test waits up to 50 × 100 ms = 5 s for the
        ' opened file to get content.
        For i As Integer = 1 To 50
            If File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" Then Exit For
            Thread.Sleep(100)
        Next
        ' Both sides are made full paths, and Trim drops the newline echo adds.
        Assert.Equal(Path.GetFullPath(dps), Path.GetFullPath(File.ReadAllText(opened).Trim()))
        Assert.Equal("/ 1", pages)

        ' A log that cannot be read leaves the list empty: no entry is made up from blank data.
        frm = OpenSecure()
        ' Removes the log beside the record in the store, so the dialog cannot read it.
        File.Delete(Path.Combine(Path.GetDirectoryName(frm.FilePath), "security_log.dat"))
        ' -1 marks that the grid was never read, which is different from an empty grid.
        Dim count As Integer = -1
        Using ModalHelper.Handle(Of DlgSecurityLog)(Sub(d)
                                                        Dim read As Action = Sub()
                                                                                 count = d.PnlList.Controls.OfType(Of DataGridView)().Single().Rows.Count
                                                                                 d.SecLogClose_Button.PerformClick()
                                                                             End Sub
                                                        ' The message on the missing file comes while the dialog loads, before its list is made.
                                                        If d.PnlList.Controls.Count = 0 Then AddHandler d.Shown, Sub() read() Else read()
                                                    End Sub)
            main.TsbSecLog.PerformClick()
        End Using
        Assert.Equal(0, count)
    End Sub
End Class
