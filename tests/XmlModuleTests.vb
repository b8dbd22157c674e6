Imports Ex.SecViewer
Imports System.IO

''' <summary>
''' Messages, tables and settings as XmlModule reads and writes them.
''' </summary>
Public Class XmlModuleTests
    Implements IDisposable

    Private ReadOnly orgSetting As String = PublicDefine.FXML_SETING
    ''' <summary>
    ''' GetTempFileName makes an empty file; the constructor overwrites it with the real settings,
    ''' so every write in these tests goes to the copy.
    ''' </summary>
    Private ReadOnly tmpSetting As String = Path.GetTempFileName()

    Public Sub New()
        File.Copy(orgSetting, tmpSetting, True)
        PublicDefine.FXML_SETING = tmpSetting
    End Sub

    ''' <summary>
    ''' The language test switches to ja-JP, so Dispose loads the en-US tables and culture again for
    ''' later tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        PublicDefine.FXML_SETING = orgSetting
        File.Delete(tmpSetting)
        XmlModule.ReadXmlTables("en-US")
        PublicDefine.gCulture = "en-US"
    End Sub

    <Fact>
    Public Sub MessagesAndTablesComeFromTheLanguageFile()
        Assert.Contains("ドングル", XmlModule.GetXmlMsg("ja-JP", "msg", 30))
        ' An unknown message number and an unknown culture both give an empty string.
        Assert.Equal("", XmlModule.GetXmlMsg("en-US", "msg", 9999))
        Assert.Equal("", XmlModule.GetXmlMsg("xx-XX", "msg", 30))
        ' Callers split these on commas.
        Assert.True(XmlModule.GetXmlMsg("en-US", "zoom", 0).Split(","c).Length > 1)
        XmlModule.ReadXmlTables("en-US")
        Assert.Equal(5, PublicDefine.ChErrTable.Length)
        Assert.Equal("HH:mm:ss", PublicDefine.FMT_TIME)
        Assert.NotEqual(PublicDefine.ColorTbl(0).bgcl, PublicDefine.ColorTbl(1).bgcl)
        Assert.False(String.IsNullOrEmpty(PublicDefine.ColorTbl(0).cname))
    End Sub

    <Fact>
    Public Sub RecorderSettingsAreReadBackAsWritten()
        Dim doc As New Xml.XmlDocument
        doc.Load(tmpSetting)
        ' The vm node with no='3' is what ReadXmlSetup(3) reads; cyc comes back as the number 5,
        ' and ip comes back in ftpurl.
        doc.SelectSingleNode("/data/vm[@no='3']/host").InnerText = "127.0.0.9"
        doc.SelectSingleNode("/data/vm[@no='3']/cyc").InnerText = "5"
        doc.SelectSingleNode("/data/vm[@no='3']/ip").InnerText = "ftp://x"
        doc.Save(tmpSetting)
        Dim s As DispFmtDef.stSetup = XmlModule.ReadXmlSetup(3)
        Assert.Equal("127.0.0.9", s.host)
        Assert.Equal(5, s.cyc)
        Assert.Equal("ftp://x", s.ftpurl)
        ' A value written with SetXmlSetting is read back from the file by GetXmlSetting.
        XmlModule.SetXmlSetting("/data/fmt", "2")
        Assert.Equal("2", XmlModule.GetXmlSetting("/data/fmt"))
    End Sub

    <Fact>
    Public Sub ChosenLanguageIsSavedAndUsedForMessages()
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
        Try
            main.Show()
            ' Language menu items are matched by the culture name in their Tag.
            Dim ja As ToolStripMenuItem = main.MenuLang.DropDownItems.Cast(Of ToolStripMenuItem).First(Function(i) CStr(i.Tag) = "ja-JP")
            ja.PerformClick()
            Assert.Equal("ja-JP", PublicDefine.gCulture)
            Assert.Equal("ja-JP", XmlModule.GetXmlSetting("/data/lang"))
            Assert.True(ja.Checked)
            Using h = ModalHelper.Answer(DialogResult.OK)
                main.MenuHelpAbout.PerformClick()
                Assert.Contains(PublicDefine.GeneralTbl(3), h.Messages.Single())
            End Using
            ' A restart reads the saved choice.
            PublicDefine.gCulture = "en-US"
            ' A new FormMain reads /data/lang while it is constructed, so the en-US set just
            ' before is replaced with the saved ja-JP, and the ja-JP tables are loaded again.
            Using restarted As New FormMain
                Assert.Equal("ja-JP", PublicDefine.gCulture)
                Assert.Equal(XmlModule.GetXmlMsg("ja-JP", "GeneralTbl", 3), PublicDefine.GeneralTbl(3))
            End Using
        Finally
            main.Close()
        End Try
    End Sub
End Class
