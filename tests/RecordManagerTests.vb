Imports System.IO
Imports System.Reflection
Imports Ex.SecViewer

''' <summary>
''' The record manager (DlgSecurityList, File > Open record) on a record store taken in from
''' media (SecureRecordData): recorders, row colours, filters, columns, batch notes, export and
''' import, and opening a secure record behind the dongle check.
''' Media: EXSEC_R1 with 001 (running, unsigned), 002 (signer 1 reviewed) and 003 (started a day
''' later and stopped); EXSEC_R2 with 001.
''' </summary>
Public Class RecordManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Kept so Dispose can point the program back at its own setting file, because the constructor
    ''' redirects FXML_SETING to a copy inside tmp.
    ''' </summary>
    Private ReadOnly orgSetting As String = PublicDefine.FXML_SETING
    ''' <summary>
    ''' The constructor changes the current directory to tmp so the relative fda_dir resolves there;
    ''' Dispose restores this value.
    ''' </summary>
    Private ReadOnly orgDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' A fresh GUID-named folder per test class instance, so tests never share media, store or
    ''' setting files.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "recmgr" & Guid.NewGuid().ToString("N"))
    Private ReadOnly media As String = Path.Combine(tmp, "media")
    Private ReadOnly fda As String = Path.Combine(tmp, "fda")
    ''' <summary>
    ''' Set by OpenList and closed by Dispose; a test that closes it itself sets it back to Nothing
    ''' so it is not closed twice.
    ''' </summary>
    Private dlg As DlgSecurityList

    Public Sub New()
        ' Culture is set before the tables are read, so every GetXmlMsg("en-US", ...) the tests
        ' compare against is the text the program shows.
        PublicDefine.gCulture = "en-US"
        XmlModule.ReadXmlTables("en-US")
        Directory.CreateDirectory(fda)
        Dim doc As New Xml.XmlDocument
        ' The original setting is only read; the copy saved into tmp is the one the dialog
        ' rewrites (fda_opt in ColumnChoiceIsShownAndSaved), so the real file is never changed.
        doc.Load(orgSetting)
        ' Relative, as the shipped setting ("Secdat").
        Environment.CurrentDirectory = tmp
        ' With tmp as the current directory, the store lands in tmp\fda and the paths in the grid
        ' stay relative, e.g. fda\EXSEC_R2\001\M001.secm.
        doc.SelectSingleNode("/data/fda_dir").InnerText = "fda"
        PublicDefine.FXML_SETING = Path.Combine(tmp, "setting.xml")
        doc.Save(PublicDefine.FXML_SETING)

        ' WriteMedia returns ...\EXSEC_R1\001\M001.secm; two GetDirectoryName calls climb past 001
        ' to the EXSEC_R1 folder.
        Dim r1 As String = Path.GetDirectoryName(Path.GetDirectoryName(SecureRecordData.WriteMedia(media, "001")))
        ' R2 is not written by WriteMedia, which always uses recorder R1, so its 001 is a
        ' byte-for-byte copy of R1's 001.
        Dim r2 As String = Path.Combine(Path.Combine(media, "EXSEC_R2"), "001")
        Directory.CreateDirectory(r2)
        For Each f As String In Directory.GetFiles(Path.Combine(r1, "001"))
            File.Copy(f, Path.Combine(r2, Path.GetFileName(f)))
        Next
        Patch(SecureRecordData.WriteMedia(media, "002"), 304, 1)                ' signer 1: Reviewed
        ' Per Tim's layout (year - 2000, month, day, hour, minute, second) the patches below give
        ' 003 an update and stop of 2024/3/5 23:30:00 and a start of 2024/3/5 00:30:00, a day
        ' after RunTime (2024/3/4 05:06:07) of 001 and 002.
        Dim s3 As String = SecureRecordData.WriteMedia(media, "003")
        Patch(s3, 60, 24, 3, 5, 23, 30, 0)                                     ' update
        Patch(s3, 130, 24, 3, 5, 0, 30, 0)                                     ' start
        Patch(s3, 136, 24, 3, 5, 23, 30, 0)                                    ' stop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closed before the directory is deleted, so the dialog holds nothing open under tmp.
        If dlg IsNot Nothing Then dlg.Close()
        PublicDefine.FXML_SETING = orgSetting
        ' Must come before the delete: Windows cannot remove a folder that is still the process's
        ' current directory.
        Environment.CurrentDirectory = orgDir
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>Writes v into a .secm at offset and renews its CRC as the recorder writes it.</summary>
    Private Shared Sub Patch(ByVal secm As String, ByVal offset As Integer, ByVal ParamArray v() As Byte)
        ' Every write goes through here so the .secm keeps a CRC built the way WriteMedia builds
        ' it; a bare byte change would leave the stored CRC stale.
        Dim m() As Byte = File.ReadAllBytes(secm)
        v.CopyTo(m, offset)
        ' The CRC covers every byte but the last two, so the trailer itself is excluded.
        Dim c() As Byte = CrcModule.COnvUInt16ToByte(CrcModule.CalcCrcValue(m, 0, m.Length - 2))
        ' Same byte order as WriteMedia: c(0) goes to the last byte and c(1) to the one before it.
        m(m.Length - 1) = c(0)
        m(m.Length - 2) = c(1)
        File.WriteAllBytes(secm, m)
    End Sub

    ''' <summary>Opens the record manager, takes the media in (as RecFileRead_Button past the dongle
    ''' check) and chooses recorder R1.</summary>
    Private Sub OpenList()
        dlg = New DlgSecurityList
        ' Any message box would be answered Cancel, and the assertion below requires that none
        ' appeared while the media was taken in.
        Using h = ModalHelper.Answer(DialogResult.Cancel)
            dlg.Show()
            TakeIn(media)
            Assert.Empty(h.Messages)
        End Using
        ' Choosing the first recorder (R1) is what fills the grid; until then no record rows are
        ' shown.
        dlg.ComboRecoder.SelectedIndex = 0
    End Sub

    Private Sub TakeIn(ByVal folder As String)
        ' Calls the dialog's private ExSecRenewal through reflection, which skips the button and
        ' the dongle check in front of it.
        GetType(DlgSecurityList).GetMethod("ExSecRenewal", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, New Object() {folder, False})
    End Sub

    ''' <summary>Sequence folder names of the rows shown, top down.</summary>
    Private Function Shown() As String()
        ' Column 16 holds the stored .secm path; its parent folder is the sequence, e.g.
        ' fda\EXSEC_R1\003\M003.secm gives "003".
        Return dlg.dgvSecList.Rows.Cast(Of DataGridViewRow).Select(Function(r) Path.GetFileName(Path.GetDirectoryName(CStr(r.Cells(16).Value)))).ToArray()
    End Function

    Private Function RowOf(ByVal seq As String) As DataGridViewRow
        ' If seq is not shown, IndexOf gives -1 and Rows(-1) throws, so a missing row fails the
        ' test at once.
        Return dlg.dgvSecList.Rows(Array.IndexOf(Shown(), seq))
    End Function

    <Fact>
    Public Sub RecorderIsChosenAndItsRecordsShownInColour()
        OpenList()
        ' Each item is the recorder name, a comma, two spaces and its note; both notes are still
        ' empty here.
        Assert.Equal({"R1,  ", "R2,  "}, dlg.ComboRecoder.Items.Cast(Of String).ToArray())
        ' Newest start first; light green running, yellow signed, white stopped.
        Assert.Equal({"003", "002", "001"}, Shown())
        Assert.Equal(Color.LawnGreen, RowOf("001").DefaultCellStyle.BackColor)
        Assert.Equal(Color.Yellow, RowOf("002").DefaultCellStyle.BackColor)
        Assert.Equal("Reviewed", RowOf("002").Cells(7).Value)
        Assert.Equal(Color.White, RowOf("003").DefaultCellStyle.BackColor)
        ' Switching recorder refills the grid with that recorder's records alone.
        dlg.ComboRecoder.SelectedIndex = 1
        Assert.Equal({"001"}, Shown())
        ' Relative because the setting's fda_dir is "fda" and the current directory is tmp.
        Assert.Equal(Path.Combine(Path.Combine(Path.Combine("fda", "EXSEC_R2"), "001"), "M001.secm"), dlg.dgvSecList(16, 0).Value)
    End Sub

    <Fact>
    Public Sub RecordersAreRegisteredAndTheirNamesEdited()
        OpenList()
        ' A recorder's own folder holds no recorder folders: nothing is found.
        Using h = ModalHelper.Answer(DialogResult.OK)
            ' Pointing at EXSEC_R1 itself makes the dialog look for EXSEC_* folders inside it, and
            ' there are none.
            TakeIn(Path.Combine(media, "EXSEC_R1"))
            Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 41)}, h.Messages.ToArray())
        End Using
        ' Taking media in registered both recorders with their folders in the store.
        Assert.Equal({"""R1"","""",""" & Path.Combine("fda", "EXSEC_R1") & """", """R2"","""",""" & Path.Combine("fda", "EXSEC_R2") & """"},
                     File.ReadAllLines(Path.Combine(fda, "RecList.mng")))
        ' The handler edits column 1 of row 1, R2's note, commits the edit and confirms with OK.
        Using h = ModalHelper.Handle(Of DlgRecoderResistor)(Sub(d)
                                                                 Dim g As DataGridView = d.dgvRecList
                                                                 g.CurrentCell = g(1, 1)
                                                                 g.BeginEdit(True)
                                                                 g.EditingControl.Text = "Line B"
                                                                 g.EndEdit()
                                                                 d.OK_Button.PerformClick()
                                                             End Sub)
            dlg.RecoderSetting_Button.PerformClick()
            Assert.Empty(h.Messages)
        End Using
        Assert.Equal({"R1,  ", "R2,  Line B"}, dlg.ComboRecoder.Items.Cast(Of String).ToArray())
        ' The edited note is written back to RecList.mng, not only to the combo box.
        Assert.Contains("""R2"",""Line B""", File.ReadAllText(Path.Combine(fda, "RecList.mng")))
    End Sub

    <Fact>
    Public Sub BatchNotesAreRegisteredAndFiltersChooseRows()
        OpenList()
        Dim g As DataGridView = dlg.dgvSecList
        dlg.BatchInfEdt_Button.PerformClick()
        ' 001 gets "lot A-7" and 002 "Lot A", so a case-sensitive search can tell them apart; 003
        ' keeps an empty note.
        For Each n In {New With {.seq = "001", .txt = "lot A-7"}, New With {.seq = "002", .txt = "Lot A"}}
            g.CurrentCell = RowOf(n.seq).Cells(4)
            g.BeginEdit(True)
            g.EditingControl.Text = n.txt
            g.EndEdit()
        Next
        Using h = ModalHelper.Answer(DialogResult.OK)
            dlg.BatchInfReg_Button.PerformClick()
            Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 21)}, h.Messages.ToArray())
        End Using
        ' Notes are stored in the recorder's own SecList.mng under the store, not in the media.
        Dim mng As String = File.ReadAllText(Path.Combine(Path.Combine(fda, "EXSEC_R1"), "SecList.mng"))
        Assert.Contains("""lot A-7""", mng)
        Assert.Contains("""Lot A""", mng)
        Assert.True(g.Columns(4).ReadOnly)

        ' Words: all must occur, case-sensitive.
        dlg.TextBatchInf.Text = "lot  A"
        ' "lot  A" gives the words lot and A; 001's "lot A-7" holds both, 002's "Lot A" lacks
        ' lowercase lot, and 003's empty note holds neither, so only 001 remains.
        dlg.FilterAccept_Button.PerformClick()
        Assert.Equal({"001"}, Shown())
        ' Period: 2024/3/5 alone holds 003 (00:30 to 23:30).
        dlg.FilterClear_Button.PerformClick()
        ' Start and end on the same day select that one day; 001 and 002 both start on 2024/3/4.
        dlg.dtpPriodStart.Value = New Date(2024, 3, 5)
        dlg.dtpPriodEnd.Value = New Date(2024, 3, 5)
        dlg.FilterAccept_Button.PerformClick()
        Assert.Equal({"003"}, Shown())
        ' Signature state: signer 1 pending.
        dlg.FilterClear_Button.PerformClick()
        ' Index 2 keeps records where signer 1 has not signed, which drops 002, the only one with
        ' signer 1 Reviewed.
        dlg.ComboSingSts.SelectedIndex = 2
        dlg.FilterAccept_Button.PerformClick()
        Assert.Equal({"003", "001"}, Shown())
        ' After clearing, accepting with no conditions brings every record back in its original
        ' order.
        dlg.FilterClear_Button.PerformClick()
        dlg.FilterAccept_Button.PerformClick()
        Assert.Equal({"003", "002", "001"}, Shown())
    End Sub

    <Fact>
    Public Sub ColumnChoiceIsShownAndSaved()
        OpenList()
        Using h = ModalHelper.Handle(Of DlgSecItemSel)(Sub(d)
                                                           ' Item 3 maps to grid column 4 (batch note): column
                                                           ' 4 hides and column 5 stays visible.
                                                           d.CheckItemVisible3.Checked = False
                                                           d.OK_Button.PerformClick()
                                                       End Sub)
            dlg.DisplayItemSelect_Button.PerformClick()
            Assert.Empty(h.Messages)
        End Using
        Assert.False(dlg.dgvSecList.Columns(4).Visible)
        Assert.True(dlg.dgvSecList.Columns(5).Visible)
        Dim doc As New Xml.XmlDocument
        doc.Load(PublicDefine.FXML_SETING)
        ' The third of the fourteen flags becomes 0, matching the unchecked item, and is saved
        ' into the setting copy.
        Assert.Equal("1,1,0,1,1,1,1,1,1,1,1,1,1,1", doc.SelectSingleNode("/data/fda_opt").InnerText)
    End Sub

    ''' <summary>Answers the folder dialog (under Mono a CommonDialog+DialogForm whose owner is the
    ''' FolderBrowserDialog) with folder and OK, and every message box with OK.</summary>
    Private Shared Function ChooseFolder(ByVal folder As String, ByVal msgs As List(Of String)) As ModalHelper
        ' Every form shown while the helper is active reaches this handler, so both the folder
        ' dialog and any later message boxes are answered.
        Return ModalHelper.Handle(Of Form)(Sub(f)
                                               If TypeOf f Is DlgMsgBox Then
                                                   ' The message text is recorded before closing, so
                                                   ' the test can compare exactly which messages
                                                   ' appeared.
                                                   msgs.Add(CType(f, DlgMsgBox).LblMsg.Text)
                                                   f.DialogResult = DialogResult.OK
                                               ElseIf f.GetType().Name = "DialogForm" Then
                                                   ' The folder browser cannot be reached from the
                                                   ' form's public members, so its private owner field
                                                   ' is read through reflection.
                                                   Dim fb As FolderBrowserDialog = CType(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog)
                                                   ' Set before the form closes with OK, so the caller
                                                   ' reads this folder as the chosen one.
                                                   fb.SelectedPath = folder
                                                   f.DialogResult = DialogResult.OK
                                               End If
                                           End Sub)
    End Function

    <Fact>
    Public Sub StoreIsExportedAndImportedWithBatchNotes()
        OpenList()
        Dim out As String = Path.Combine(tmp, "out")
        Directory.CreateDirectory(out)
        Dim msgs As New List(Of String)
        ' Export asks for a target folder and then shows its completion message, both answered
        ' here.
        Using h = ChooseFolder(out, msgs)
            dlg.Export_Button.PerformClick()
        End Using
        Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 28)}, msgs.ToArray())
        ' Every store file must exist under out with identical bytes; f.Replace(fda, out) maps
        ' each path into the export folder.
        For Each f As String In Directory.GetFiles(fda, "*", SearchOption.AllDirectories)
            Assert.Equal(File.ReadAllBytes(f), File.ReadAllBytes(f.Replace(fda, out)))
        Next

        ' The exported store comes back with other batch notes and recorder names.
        Dim mng As String = Path.Combine(Path.Combine(out, "EXSEC_R1"), "SecList.mng")
        ' Each R1 record's line holds "SN-SEC-01",0, followed by its note; Replace changes every
        ' such line, so all three records get "lot 9".
        File.WriteAllText(mng, File.ReadAllText(mng).Replace("""SN-SEC-01"",0,""""", """SN-SEC-01"",0,""lot 9"""))
        Dim rec As String = Path.Combine(out, "RecList.mng")
        ' R2's empty note becomes "Line B" in the exported list only, so the combo can show
        ' whether import read it.
        File.WriteAllText(rec, File.ReadAllText(rec).Replace("""R2"",""""", """R2"",""Line B"""))
        msgs.Clear()
        Using h = ChooseFolder(out, msgs)
            dlg.Import_Button.PerformClick()
        End Using
        Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 26)}, msgs.ToArray())
        Assert.Equal({"R1,  ", "R2,  Line B"}, dlg.ComboRecoder.Items.Cast(Of String).ToArray())
        dlg.ComboRecoder.SelectedIndex = 0
        Assert.Equal({"lot 9", "lot 9", "lot 9"}, dlg.dgvSecList.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(4).Value)).ToArray())
    End Sub

    <Fact>
    Public Sub SecureRecordOpensAfterDongleCrcAndLoginChecks()
        ' 001 gets trend records (RecordData's chain T0001 -> T0002) so that it can be shown.
        Dim secm As String = Path.Combine(Path.Combine(Path.Combine(media, "EXSEC_R1"), "001"), "M001.secm")
        ' WriteMain writes T0001.dmt and T0002.dmt (and their companions) into 001's folder beside
        ' the .secm.
        RecordData.WriteMain(Path.GetDirectoryName(secm))
        For i As Integer = 0 To 1
            ' i = 0 and 1 give "T0001" and "T0002", the two files of the chain.
            Dim t As String = "T000" & (i + 1)
            Dim b() As Byte = File.ReadAllBytes(Path.Combine(Path.GetDirectoryName(secm), t & ".dmt"))
            ' The CRC covers the whole trend file, as WriteMedia computes dmtcrc for the records
            ' case.
            Dim c As UShort = CrcModule.CalcCrcValue(b, 0, b.Length)
            ' Each name is padded with zeros to fill a 32-byte field; the second lies 32 bytes
            ' after the first.
            Patch(secm, 142 + 32 * i, Text.Encoding.ASCII.GetBytes(t.PadRight(32, ChrW(0))))
            ' WriteMedia byte-swaps the four-byte slots at 580 + 4 * i, so the CRC goes in
            ' big-endian: two zero bytes, then the high byte and the low byte of c.
            Patch(secm, 580 + 4 * i, 0, 0, CByte(c >> 8), CByte(c And &HFF))
        Next
        OpenList()
        Dim row As DataGridViewRow = RowOf("001")
        ' Making a cell of 001's row current is what selects the record for the display button.
        dlg.dgvSecList.CurrentCell = row.Cells(2)

        ' The dongle's stand-in refuses: its message, and the dialog stays open with nothing chosen.
        Using h = ModalHelper.Answer(DialogResult.OK)
            ' The dongle check refuses here, so the handler stops before any CRC check or login.
            dlg.SecmDisplay_Button.PerformClick()
            Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 30)}, h.Messages.ToArray())
        End Using
        ' Both stay unset: the dialog neither closes nor hands back a file after the refusal.
        Assert.Equal(DialogResult.None, dlg.DialogResult)
        Assert.Null(dlg.FilePath)

        ' Past the check, the handler's steps: CRC status, the record's CRC, user.dat's CRC, login.
        Dim stored As String = CStr(row.Cells(16).Value)
        Dim usr As String = Path.Combine(Path.GetDirectoryName(stored), "user.dat")
        ' Column 1 holds the record's CRC status; 0 is what the handler needs before it goes on.
        Assert.Equal(0, CInt(row.Cells(1).Value))
        Assert.Equal(0, CrcModule.CheckCRC(stored, dlg))
        Assert.Equal(0, CrcModule.CheckUserFileCRC(usr, dlg))
        Dim refused As Boolean
        ' The login dialog reads users from the record's own user.dat and gets the dialog's
        ' fdaUser.
        Using login As New DlgLogin With {.fpath = usr, .fdaUser = dlg.fdaUser}
            ' The wrong password first: refused is true only if the dialog stayed visible with no
            ' result; the right password then closes it with OK.
            Using h = ModalHelper.Handle(Of DlgLogin)(Sub(l)
                                                          l.UsernameComboBox.Text = SecureRecordData.User
                                                          l.PasswordTextBox.Text = "wrong"
                                                          l.OK.PerformClick()
                                                          refused = l.Visible AndAlso l.DialogResult = DialogResult.None
                                                          l.PasswordTextBox.Text = SecureRecordData.Pass
                                                          l.OK.PerformClick()
                                                      End Sub)
                Assert.Equal(DialogResult.OK, login.ShowDialog(dlg))
                ' Only one message box appears across both attempts.
                Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 33)}, h.Messages.ToArray())
            End Using
        End Using
        Assert.True(refused)
        dlg.Close()
        ' Set to Nothing so Dispose does not close the dialog a second time.
        dlg = Nothing

        ' FormMain opens what the dialog hands back after the login (the handler's last lines).
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
        Try
            main.Show()
            ' Stands in for the list dialog that the menu shows: it fills in what a passed check
            ' and login would hand back and closes with OK.
            Using h = ModalHelper.Handle(Of DlgSecurityList)(Sub(d)
                                                                 d.ComboRecoder.SelectedIndex = 0
                                                                 d.FilePath = stored
                                                                 d.BatchName = CStr(row.Cells(4).Value)
                                                                 d.mcninf = CStr(row.Cells(2).Value)
                                                                 d.mcnmemo = ""
                                                                 d.DialogResult = DialogResult.OK
                                                             End Sub)
                main.MenuFileOpen.PerformClick()
                ' Lets the record window open and become the active MDI child before it is
                ' inspected.
                Application.DoEvents()
                Assert.Empty(h.Messages)
            End Using
            Dim frm As FormRecord = Assert.IsType(Of FormRecord)(main.ActiveMdiChild)
            Assert.True(frm.SecMode)
            Assert.Equal(stored, frm.FilePath)
            Assert.Equal(SecureRecordData.SerialNo, frm.mcninf)
            ' The signatures page is present only for a record opened in secure mode.
            Assert.Contains(frm.TPageSing, frm.TabEvt.TabPages.Cast(Of TabPage))
            Assert.True(main.MenuSec.Enabled)
        Finally
            ' Closed even when an assertion fails, so the default instance does not carry over to
            ' other tests.
            main.Close()
        End Try
    End Sub
End Class
