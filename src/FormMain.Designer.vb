<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MenuMain = New System.Windows.Forms.MenuStrip()
        Me.Tsbar1 = New System.Windows.Forms.ToolStrip()
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileOpenData = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileCsv = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFilePro = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileInst = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileMma = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuFileEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDispTbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDispOpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuDispInst = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDispEvt = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuDispRT = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomDot = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomMan = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuZoomDef = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbarZoomY1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomY2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomY3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomY4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbarZoomY5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEvtCmt = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEvtA = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEvtE = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEvtC = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCmtSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCmtDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSchPrev = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSchNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep9 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuUnitePrev = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuUniteNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSec = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSecSin1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSecSin2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSecSin3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSecLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuWinCascade = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuWinTile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsbZoomDot = New System.Windows.Forms.ToolStripButton()
        Me.TsbZoomAll = New System.Windows.Forms.ToolStripButton()
        Me.TsbZoomSel = New System.Windows.Forms.ToolStripButton()
        Me.TsbZoomMan = New System.Windows.Forms.ToolStripButton()
        Me.TstZoom = New System.Windows.Forms.ToolStripTextBox()
        Me.TscZoomY = New System.Windows.Forms.ToolStripComboBox()
        Me.TsbSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsbDispAlm = New System.Windows.Forms.ToolStripButton()
        Me.TsbDispEvt = New System.Windows.Forms.ToolStripButton()
        Me.TsbDispCmt = New System.Windows.Forms.ToolStripButton()
        Me.TsbDispHand = New System.Windows.Forms.ToolStripButton()
        Me.TsbSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsbSing1 = New System.Windows.Forms.ToolStripButton()
        Me.TsbSing2 = New System.Windows.Forms.ToolStripButton()
        Me.TsbSing3 = New System.Windows.Forms.ToolStripButton()
        Me.TsbSecLog = New System.Windows.Forms.ToolStripButton()
        Me.MenuMain.SuspendLayout()
        Me.Tsbar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuMain
        '
        Me.MenuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuDisp, Me.MenuZoom, Me.MenuEvtCmt, Me.MenuSec, Me.MenuLang, Me.MenuWin, Me.MenuHelp})
        Me.MenuMain.MdiWindowListItem = Me.MenuWin
        resources.ApplyResources(Me.MenuMain, "MenuMain")
        Me.MenuMain.Name = "MenuMain"
        '
        'Tsbar1
        '
        Me.Tsbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbZoomDot, Me.TsbZoomAll, Me.TsbZoomSel, Me.TsbZoomMan, Me.TstZoom, Me.TscZoomY, Me.TsbSep1, Me.TsbDispAlm, Me.TsbDispEvt, Me.TsbDispCmt, Me.TsbDispHand, Me.TsbSep2, Me.TsbSing1, Me.TsbSing2, Me.TsbSing3, Me.TsbSecLog})
        resources.ApplyResources(Me.Tsbar1, "Tsbar1")
        Me.Tsbar1.Name = "Tsbar1"
        '
        'MenuFileOpen
        '
        Me.MenuFileOpen.Name = "MenuFileOpen"
        resources.ApplyResources(Me.MenuFileOpen, "MenuFileOpen")
        '
        'MenuFileOpenData
        '
        Me.MenuFileOpenData.Name = "MenuFileOpenData"
        resources.ApplyResources(Me.MenuFileOpenData, "MenuFileOpenData")
        '
        'MenuSep1
        '
        Me.MenuSep1.Name = "MenuSep1"
        '
        'MenuFileSave
        '
        Me.MenuFileSave.Name = "MenuFileSave"
        resources.ApplyResources(Me.MenuFileSave, "MenuFileSave")
        '
        'MenuFileCsv
        '
        Me.MenuFileCsv.Name = "MenuFileCsv"
        resources.ApplyResources(Me.MenuFileCsv, "MenuFileCsv")
        '
        'MenuSep2
        '
        Me.MenuSep2.Name = "MenuSep2"
        '
        'MenuFilePrint
        '
        Me.MenuFilePrint.Name = "MenuFilePrint"
        resources.ApplyResources(Me.MenuFilePrint, "MenuFilePrint")
        '
        'MenuFilePro
        '
        Me.MenuFilePro.Name = "MenuFilePro"
        resources.ApplyResources(Me.MenuFilePro, "MenuFilePro")
        '
        'MenuFileInst
        '
        Me.MenuFileInst.Name = "MenuFileInst"
        resources.ApplyResources(Me.MenuFileInst, "MenuFileInst")
        '
        'MenuFileMma
        '
        Me.MenuFileMma.Name = "MenuFileMma"
        resources.ApplyResources(Me.MenuFileMma, "MenuFileMma")
        '
        'MenuSep3
        '
        Me.MenuSep3.Name = "MenuSep3"
        '
        'MenuFileEnd
        '
        Me.MenuFileEnd.Name = "MenuFileEnd"
        resources.ApplyResources(Me.MenuFileEnd, "MenuFileEnd")
        '
        'MenuFile
        '
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFileOpen, Me.MenuFileOpenData, Me.MenuSep1, Me.MenuFileSave, Me.MenuFileCsv, Me.MenuSep2, Me.MenuFilePrint, Me.MenuFilePro, Me.MenuFileInst, Me.MenuFileMma, Me.MenuSep3, Me.MenuFileEnd})
        Me.MenuFile.Name = "MenuFile"
        resources.ApplyResources(Me.MenuFile, "MenuFile")
        '
        'MenuDispTbar
        '
        Me.MenuDispTbar.Name = "MenuDispTbar"
        resources.ApplyResources(Me.MenuDispTbar, "MenuDispTbar")
        '
        'MenuDispOpt
        '
        Me.MenuDispOpt.Name = "MenuDispOpt"
        resources.ApplyResources(Me.MenuDispOpt, "MenuDispOpt")
        '
        'MenuSep4
        '
        Me.MenuSep4.Name = "MenuSep4"
        '
        'MenuDispInst
        '
        Me.MenuDispInst.Name = "MenuDispInst"
        resources.ApplyResources(Me.MenuDispInst, "MenuDispInst")
        '
        'MenuDispEvt
        '
        Me.MenuDispEvt.Name = "MenuDispEvt"
        resources.ApplyResources(Me.MenuDispEvt, "MenuDispEvt")
        '
        'MenuSep5
        '
        Me.MenuSep5.Name = "MenuSep5"
        '
        'MenuDispRT
        '
        Me.MenuDispRT.Name = "MenuDispRT"
        resources.ApplyResources(Me.MenuDispRT, "MenuDispRT")
        '
        'MenuDisp
        '
        Me.MenuDisp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDispTbar, Me.MenuDispOpt, Me.MenuSep4, Me.MenuDispInst, Me.MenuDispEvt, Me.MenuSep5, Me.MenuDispRT})
        Me.MenuDisp.Name = "MenuDisp"
        resources.ApplyResources(Me.MenuDisp, "MenuDisp")
        '
        'TbarZoomDot
        '
        Me.TbarZoomDot.Name = "TbarZoomDot"
        resources.ApplyResources(Me.TbarZoomDot, "TbarZoomDot")
        '
        'TbarZoomAll
        '
        Me.TbarZoomAll.Name = "TbarZoomAll"
        resources.ApplyResources(Me.TbarZoomAll, "TbarZoomAll")
        '
        'TbarZoomSel
        '
        Me.TbarZoomSel.Name = "TbarZoomSel"
        resources.ApplyResources(Me.TbarZoomSel, "TbarZoomSel")
        '
        'TbarZoomMan
        '
        Me.TbarZoomMan.Name = "TbarZoomMan"
        resources.ApplyResources(Me.TbarZoomMan, "TbarZoomMan")
        '
        'MenuZoomDef
        '
        Me.MenuZoomDef.Name = "MenuZoomDef"
        resources.ApplyResources(Me.MenuZoomDef, "MenuZoomDef")
        '
        'MenuSep6
        '
        Me.MenuSep6.Name = "MenuSep6"
        '
        'TbarZoomY1
        '
        Me.TbarZoomY1.Name = "TbarZoomY1"
        resources.ApplyResources(Me.TbarZoomY1, "TbarZoomY1")
        '
        'TbarZoomY2
        '
        Me.TbarZoomY2.Name = "TbarZoomY2"
        resources.ApplyResources(Me.TbarZoomY2, "TbarZoomY2")
        '
        'TbarZoomY3
        '
        Me.TbarZoomY3.Name = "TbarZoomY3"
        resources.ApplyResources(Me.TbarZoomY3, "TbarZoomY3")
        '
        'TbarZoomY4
        '
        Me.TbarZoomY4.Name = "TbarZoomY4"
        resources.ApplyResources(Me.TbarZoomY4, "TbarZoomY4")
        '
        'TbarZoomY5
        '
        Me.TbarZoomY5.Name = "TbarZoomY5"
        resources.ApplyResources(Me.TbarZoomY5, "TbarZoomY5")
        '
        'MenuZoom
        '
        Me.MenuZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbarZoomDot, Me.TbarZoomAll, Me.TbarZoomSel, Me.TbarZoomMan, Me.MenuZoomDef, Me.MenuSep6, Me.TbarZoomY1, Me.TbarZoomY2, Me.TbarZoomY3, Me.TbarZoomY4, Me.TbarZoomY5})
        Me.MenuZoom.Name = "MenuZoom"
        resources.ApplyResources(Me.MenuZoom, "MenuZoom")
        '
        'MenuEvtA
        '
        Me.MenuEvtA.Name = "MenuEvtA"
        resources.ApplyResources(Me.MenuEvtA, "MenuEvtA")
        '
        'MenuEvtE
        '
        Me.MenuEvtE.Name = "MenuEvtE"
        resources.ApplyResources(Me.MenuEvtE, "MenuEvtE")
        '
        'MenuEvtC
        '
        Me.MenuEvtC.Name = "MenuEvtC"
        resources.ApplyResources(Me.MenuEvtC, "MenuEvtC")
        '
        'MenuSep7
        '
        Me.MenuSep7.Name = "MenuSep7"
        '
        'MenuCmtSet
        '
        Me.MenuCmtSet.Name = "MenuCmtSet"
        resources.ApplyResources(Me.MenuCmtSet, "MenuCmtSet")
        '
        'MenuCmtDel
        '
        Me.MenuCmtDel.Name = "MenuCmtDel"
        resources.ApplyResources(Me.MenuCmtDel, "MenuCmtDel")
        '
        'MenuSep8
        '
        Me.MenuSep8.Name = "MenuSep8"
        '
        'MenuSchPrev
        '
        Me.MenuSchPrev.Name = "MenuSchPrev"
        resources.ApplyResources(Me.MenuSchPrev, "MenuSchPrev")
        '
        'MenuSchNext
        '
        Me.MenuSchNext.Name = "MenuSchNext"
        resources.ApplyResources(Me.MenuSchNext, "MenuSchNext")
        '
        'MenuSep9
        '
        Me.MenuSep9.Name = "MenuSep9"
        '
        'MenuUnitePrev
        '
        Me.MenuUnitePrev.Name = "MenuUnitePrev"
        resources.ApplyResources(Me.MenuUnitePrev, "MenuUnitePrev")
        '
        'MenuUniteNext
        '
        Me.MenuUniteNext.Name = "MenuUniteNext"
        resources.ApplyResources(Me.MenuUniteNext, "MenuUniteNext")
        '
        'MenuEvtCmt
        '
        Me.MenuEvtCmt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEvtA, Me.MenuEvtE, Me.MenuEvtC, Me.MenuSep7, Me.MenuCmtSet, Me.MenuCmtDel, Me.MenuSep8, Me.MenuSchPrev, Me.MenuSchNext, Me.MenuSep9, Me.MenuUnitePrev, Me.MenuUniteNext})
        Me.MenuEvtCmt.Name = "MenuEvtCmt"
        resources.ApplyResources(Me.MenuEvtCmt, "MenuEvtCmt")
        '
        'MenuSecSin1
        '
        Me.MenuSecSin1.Name = "MenuSecSin1"
        resources.ApplyResources(Me.MenuSecSin1, "MenuSecSin1")
        '
        'MenuSecSin2
        '
        Me.MenuSecSin2.Name = "MenuSecSin2"
        resources.ApplyResources(Me.MenuSecSin2, "MenuSecSin2")
        '
        'MenuSecSin3
        '
        Me.MenuSecSin3.Name = "MenuSecSin3"
        resources.ApplyResources(Me.MenuSecSin3, "MenuSecSin3")
        '
        'MenuSep10
        '
        Me.MenuSep10.Name = "MenuSep10"
        '
        'MenuSecLog
        '
        Me.MenuSecLog.Name = "MenuSecLog"
        resources.ApplyResources(Me.MenuSecLog, "MenuSecLog")
        '
        'MenuSec
        '
        Me.MenuSec.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSecSin1, Me.MenuSecSin2, Me.MenuSecSin3, Me.MenuSep10, Me.MenuSecLog})
        Me.MenuSec.Name = "MenuSec"
        resources.ApplyResources(Me.MenuSec, "MenuSec")
        '
        'MenuLang
        '
        Me.MenuLang.Name = "MenuLang"
        resources.ApplyResources(Me.MenuLang, "MenuLang")
        '
        'MenuWinCascade
        '
        Me.MenuWinCascade.Name = "MenuWinCascade"
        resources.ApplyResources(Me.MenuWinCascade, "MenuWinCascade")
        '
        'MenuWinTile
        '
        Me.MenuWinTile.Name = "MenuWinTile"
        resources.ApplyResources(Me.MenuWinTile, "MenuWinTile")
        '
        'MenuWin
        '
        Me.MenuWin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuWinCascade, Me.MenuWinTile})
        Me.MenuWin.Name = "MenuWin"
        resources.ApplyResources(Me.MenuWin, "MenuWin")
        '
        'MenuHelpAbout
        '
        Me.MenuHelpAbout.Name = "MenuHelpAbout"
        resources.ApplyResources(Me.MenuHelpAbout, "MenuHelpAbout")
        '
        'MenuHelp
        '
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuHelpAbout})
        Me.MenuHelp.Name = "MenuHelp"
        resources.ApplyResources(Me.MenuHelp, "MenuHelp")
        '
        'TsbZoomDot
        '
        Me.TsbZoomDot.CheckOnClick = False
        Me.TsbZoomDot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbZoomDot.Name = "TsbZoomDot"
        resources.ApplyResources(Me.TsbZoomDot, "TsbZoomDot")
        '
        'TsbZoomAll
        '
        Me.TsbZoomAll.CheckOnClick = False
        Me.TsbZoomAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbZoomAll.Name = "TsbZoomAll"
        resources.ApplyResources(Me.TsbZoomAll, "TsbZoomAll")
        '
        'TsbZoomSel
        '
        Me.TsbZoomSel.CheckOnClick = False
        Me.TsbZoomSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbZoomSel.Name = "TsbZoomSel"
        resources.ApplyResources(Me.TsbZoomSel, "TsbZoomSel")
        '
        'TsbZoomMan
        '
        Me.TsbZoomMan.CheckOnClick = False
        Me.TsbZoomMan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbZoomMan.Name = "TsbZoomMan"
        resources.ApplyResources(Me.TsbZoomMan, "TsbZoomMan")
        '
        'TstZoom
        '
        Me.TstZoom.Name = "TstZoom"
        resources.ApplyResources(Me.TstZoom, "TstZoom")
        '
        'TscZoomY
        '
        Me.TscZoomY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TscZoomY.Items.AddRange(New Object() {resources.GetString("TscZoomY.Items"), resources.GetString("TscZoomY.Items1"), resources.GetString("TscZoomY.Items2"), resources.GetString("TscZoomY.Items3"), resources.GetString("TscZoomY.Items4")})
        Me.TscZoomY.Name = "TscZoomY"
        resources.ApplyResources(Me.TscZoomY, "TscZoomY")
        '
        'TsbSep1
        '
        Me.TsbSep1.Name = "TsbSep1"
        '
        'TsbDispAlm
        '
        Me.TsbDispAlm.CheckOnClick = False
        Me.TsbDispAlm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbDispAlm.Name = "TsbDispAlm"
        resources.ApplyResources(Me.TsbDispAlm, "TsbDispAlm")
        '
        'TsbDispEvt
        '
        Me.TsbDispEvt.CheckOnClick = False
        Me.TsbDispEvt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbDispEvt.Name = "TsbDispEvt"
        resources.ApplyResources(Me.TsbDispEvt, "TsbDispEvt")
        '
        'TsbDispCmt
        '
        Me.TsbDispCmt.CheckOnClick = False
        Me.TsbDispCmt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbDispCmt.Name = "TsbDispCmt"
        resources.ApplyResources(Me.TsbDispCmt, "TsbDispCmt")
        '
        'TsbDispHand
        '
        Me.TsbDispHand.CheckOnClick = False
        Me.TsbDispHand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbDispHand.Name = "TsbDispHand"
        resources.ApplyResources(Me.TsbDispHand, "TsbDispHand")
        '
        'TsbSep2
        '
        Me.TsbSep2.Name = "TsbSep2"
        '
        'TsbSing1
        '
        Me.TsbSing1.CheckOnClick = False
        Me.TsbSing1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbSing1.Name = "TsbSing1"
        resources.ApplyResources(Me.TsbSing1, "TsbSing1")
        '
        'TsbSing2
        '
        Me.TsbSing2.CheckOnClick = False
        Me.TsbSing2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbSing2.Name = "TsbSing2"
        resources.ApplyResources(Me.TsbSing2, "TsbSing2")
        '
        'TsbSing3
        '
        Me.TsbSing3.CheckOnClick = False
        Me.TsbSing3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbSing3.Name = "TsbSing3"
        resources.ApplyResources(Me.TsbSing3, "TsbSing3")
        '
        'TsbSecLog
        '
        Me.TsbSecLog.CheckOnClick = False
        Me.TsbSecLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsbSecLog.Name = "TsbSecLog"
        resources.ApplyResources(Me.TsbSecLog, "TsbSecLog")
        '
        'FormMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Tsbar1)
        Me.Controls.Add(Me.MenuMain)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuMain
        Me.Name = "FormMain"
        Me.MenuMain.ResumeLayout(False)
        Me.MenuMain.PerformLayout()
        Me.Tsbar1.ResumeLayout(False)
        Me.Tsbar1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents MenuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents Tsbar1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileOpenData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileCsv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFilePro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileInst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileMma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFileEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDispTbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDispOpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDispInst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDispEvt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDispRT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomDot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomMan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZoomDef As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbarZoomY1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomY2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomY3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomY4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbarZoomY5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEvtCmt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEvtA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEvtE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEvtC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCmtSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCmtDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSchPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSchNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuUnitePrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuUniteNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSec As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSecSin1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSecSin2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSecSin3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSecLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWinCascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWinTile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsbZoomDot As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbZoomAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbZoomSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbZoomMan As System.Windows.Forms.ToolStripButton
    Friend WithEvents TstZoom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TscZoomY As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TsbSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TsbDispAlm As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbDispEvt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbDispCmt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbDispHand As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TsbSing1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbSing2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbSing3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbSecLog As System.Windows.Forms.ToolStripButton
End Class
