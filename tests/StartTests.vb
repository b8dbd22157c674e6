Imports Ex.SecViewer


''' <summary>
''' The start: FormMain as My.Application makes it, with the globals every other form needs.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub FormMainSetsUpGlobalsAndMenus()
        ' Creating the default instance sets up the globals, so they are checked before Show is
        ' called.
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
        Try
            Assert.False(String.IsNullOrEmpty(PublicDefine.gCulture))
            Assert.Equal(5, PublicDefine.ChErrTable.Length)
            Assert.False(String.IsNullOrEmpty(PublicDefine.FMT_TIME))
            Assert.NotEmpty(PublicDefine.FMT_DATE)
            Assert.NotNull(TrendModule.gLockObj(7))
            Assert.Equal(48, TrendModule.gTrendSet(0).Ch.Length)
            ' Recorder 0 starts at the loopback host.
            Assert.Equal("127.0.0.1", PublicDefine.gSetup(0).host)
            main.Show()
            Assert.True(main.IsMdiContainer)
            Assert.True(main.MenuLang.DropDownItems.Count >= 2)
            Dim visible As Boolean = main.Tsbar1.Visible
            ' The toggle has to flip the toolbar's visibility whichever state it started in.
            main.MenuDispTbar.PerformClick()
            Assert.NotEqual(visible, main.Tsbar1.Visible)
        Finally
            main.Close()
        End Try
    End Sub
End Class
