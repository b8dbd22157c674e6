Imports System.IO
Imports System.Reflection
Imports Ex.SecViewer

''' <summary>
''' The record manager (DlgSecurityList) behind the licence dongle check: a recorder's media
''' folder taken in by ExSecRenewal (what RecFileRead_Button runs once CheckDongle passes), the
''' CRC checks and their marks.
''' </summary>
Public Class SecurityListTests
    Implements IDisposable

    Private ReadOnly orgSetting As String = PublicDefine.FXML_SETING
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "seclist" & Guid.NewGuid().ToString("N"))
    Private ReadOnly media As String = Path.Combine(tmp, "media")
    Private ReadOnly fda As String = Path.Combine(tmp, "fda")

    Public Sub New()
        PublicDefine.gCulture = "en-US"
        XmlModule.ReadXmlTables("en-US")
        Directory.CreateDirectory(fda)
        ' A settings copy whose record store is fda.
        Dim doc As New Xml.XmlDocument
        doc.Load(orgSetting)
        doc.SelectSingleNode("/data/fda_dir").InnerText = fda
        PublicDefine.FXML_SETING = Path.Combine(tmp, "setting.xml")
        doc.Save(PublicDefine.FXML_SETING)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PublicDefine.FXML_SETING = orgSetting
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>Opens the record manager, takes media in and shows recorder 0's list.</summary>
    Private Function ReadMedia() As DlgSecurityList
        Dim dlg As New DlgSecurityList
        ' No message may come up on the way.
        Using h = ModalHelper.Answer(DialogResult.Cancel)
            dlg.Show()
            GetType(DlgSecurityList).GetMethod("ExSecRenewal", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, New Object() {media, False})
            dlg.ComboRecoder.SelectedIndex = 0
            Assert.Empty(h.Messages)
        End Using
        Return dlg
    End Function

    Private Function Row(ByVal dlg As DlgSecurityList, ByVal secm As String) As DataGridViewRow
        Return dlg.dgvSecList.Rows.Cast(Of DataGridViewRow).Single(Function(r) Path.GetFileName(CStr(r.Cells(16).Value)) = Path.GetFileName(secm))
    End Function

    <Fact>
    Public Sub DongleCheckRefusesWithoutDongle()
        Using h = ModalHelper.Answer(DialogResult.OK)
            Assert.Equal(-1, PublicModule.CheckDongle(Nothing))
            Assert.Equal({XmlModule.GetXmlMsg("en-US", "msg", 30)}, h.Messages.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub MediaFolderIsListedWithSerialAndTimes()
        Dim secm As String = SecureRecordData.WriteMedia(media, "001")
        Dim dlg As DlgSecurityList = ReadMedia()
        Try
            Dim r As DataGridViewRow = Row(dlg, secm)
            Assert.Equal(0, CInt(r.Cells(1).Value))
            Assert.Equal(SecureRecordData.SerialNo, r.Cells(2).Value)
            Assert.Equal(SecureRecordData.RunTime, r.Cells(5).Value)
            Assert.Equal(SecureRecordData.UpdTime, r.Cells(6).Value)
            ' No stop time and no signature: light green in any culture.
            Assert.Equal(Color.LawnGreen, r.DefaultCellStyle.BackColor)
            ' The record and its user list now lie in the record store and pass their checks.
            Dim stored As String = CStr(r.Cells(16).Value)
            Assert.Equal(0, CrcModule.CheckCRC(stored, dlg))
            Assert.Equal(0, CrcModule.CheckUserFileCRC(Path.Combine(Path.GetDirectoryName(stored), "user.dat"), dlg))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DamagedRecordOrUserListIsMarkedAndRefused()
        Dim badSecm As String = SecureRecordData.WriteMedia(media, "001")
        SecureRecordData.Damage(badSecm, 100)
        Dim badUser As String = SecureRecordData.WriteMedia(media, "002")
        Dim userDat As String = Path.Combine(Path.GetDirectoryName(badUser), "user.dat")
        SecureRecordData.Damage(userDat, 10)
        Dim dlg As DlgSecurityList = ReadMedia()
        Try
            Dim r1 As DataGridViewRow = Row(dlg, badSecm)
            Assert.Equal(1, CInt(r1.Cells(1).Value))
            Assert.Equal(Color.Gray, r1.DefaultCellStyle.BackColor)
            Assert.Equal(-1, CrcModule.CheckCRC(CStr(r1.Cells(16).Value), dlg))
            Dim r2 As DataGridViewRow = Row(dlg, badUser)
            Assert.Equal(2, CInt(r2.Cells(1).Value))
            Assert.Equal(-1, CrcModule.CheckUserFileCRC(userDat, dlg))
        Finally
            dlg.Close()
        End Try
    End Sub
End Class
