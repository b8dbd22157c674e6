' Part of a Windows Forms form class. The form's designer components are released when it is
' disposed, and the base form's own cleanup runs afterwards. This part also holds the form's
' grid-column fields and its shared private and public state, including print and dialog objects.
Imports System.Runtime.InteropServices
Imports ExControl.ExFuncModule
Imports Ex.SecViewer.FileFmtDef
Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.FileFmtDefV21
Imports ExControl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if components.Dispose throws, so
        ' the form's own resources are not left behind by a failing component.
        Try
            ' Components are released only on explicit disposal (disposing True). When disposing
            ' is False, as from a finalizer, other managed objects must not be touched. The
            ' Nothing check covers a form that never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs in both disposing modes and always comes last, so the base Form can
            ' release its controls and window handle after the contained components have gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class handle these columns' events through Handles clauses.
    ''' Reassigning a field moves those handlers to the new column object.
    ''' </summary>
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn

    Private flg As Integer
    Private DateFmt As Integer
    Private StIdx As Integer
    Private EdIdx As Integer
    Private bakStIdx As Integer
    Private bakEdIdx As Integer
    Private TouchX1 As Integer
    Private TouchX2 As Integer
    Private startX As Integer
    Private startY As Integer
    Private icoInf() As stIconInf
    Private curArrow As String
    Private curMove As String
    Private GrpCnt As Integer
    Private CurGrp As Integer
    Private CommonScale As Boolean
    Private fDir As String
    Private UseCh As Integer
    Private MouseFlg As Boolean
    Private OPT_BG_CL As Color
    Private OPT_GRID_CL As Color
    ''' <summary>
    ''' These dialog and printing objects are held across calls as form-level state. They are not in
    ''' the components container, so the Dispose above does not release them.
    ''' </summary>
    Private dlgRead As DlgReading
    Private PrintDoc As System.Drawing.Printing.PrintDocument
    Private imgPrint As Bitmap
    Private PrintPageMax As Integer
    Private CurrentPage As Integer

    Private bakCHIdx As Integer
    Private bakColIdx As Integer
    Private bakColMinMax As Boolean
    Private bakLineIdx As Integer
    Private dlgInst As DlgInstValue
    Private dlgReport As DlgReportPrint

    Private bakRptLineTim As Date
    Private bakRptRecIdx As Integer
    Private SecLogStIdx As Integer
    Private SecLogEdIdx As Integer
    Private BtnSclCH() As Button
    Private RadioGrp() As RadioButton
    Private PnlGrh As Panel

    ''' <summary>
    ''' Private constants are fixed at compile time and shared by every instance, so a change here
    ''' applies wherever they are used in the class.
    ''' </summary>
    Private Const CH_HI As Integer = 27
    Private Const CH_WID As Integer = 60
    Private Const GRH_MRG As Integer = 10
    Private Const INST_MAX As Integer = 1000
    Private Const RPT_COL_VER As Integer = 16
    Private Const RPT_COL_SID As Integer = 32

    '外部から参照するもの
    Public FilePath As String
    ''' <summary>
    ''' Public fields like these have no property logic, so any caller can set any value, with no
    ''' validation or change notification.
    ''' </summary>
    Public BatchName As String
    Public LayoutNo As Integer
    Public zoomX As Integer
    Public zoomY As Single
    Public ZoomSel As Integer
    Public zoomRate As Single
    Public dspAlm As Boolean
    Public dspEvt As Boolean
    Public dspCmt As Boolean
    Public InstVisible As Boolean
    Public EvtVisible As Boolean
    Public flgTouch As Boolean
    Public RecCnt As Integer
    Public orgend As String
    Public fdaUser As Integer
    Public pagePrint As Integer
    Public columnNum As Integer
    Public PrintRenge As Integer
    Public PrintstTim As Date
    Public PrintedTim As Date
    Public InstPrinter As String
    Public ReportType As Integer
    Public ReportFormat As Integer
    Public ReportRenge As Integer
    Public ReportstTim As Date
    Public ReportedTim As Date
    Public ReportPrinter As String
    Public MaxMinAvestTim As Date
    Public MaxMinAveedTim As Date
    Public mcninf As String
    Public mcnmemo As String
    Private fMainMng As stMainMng
    Private fMainTrd As stMainTrd
    Private fMainEvt As stMainEvt
    Private fMainCmt As stMainCmt
    Private fEvtRec() As stEvtRec
    Private fSecMMng As stMainMngFDA
    Private fSubMng As stSubMng
    Private fSubTrd As stSubTrd
    Private fSecSMng As stSubMngFDA
    Private fDispRec() As stDispRec
    Private fDispCmt() As stDispCmt
    Private fLink As stLinkData
    Private secLog As stSecLog
    '最大最小平均の表示・改頁指定
    Dim staticASFactor As SizeF
    Public MMAStTim As Date
    Public MMAEdTim As Date
    Public MMAcnt As Integer


End Class
