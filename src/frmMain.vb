' Declares the designer-side half of the main form. It holds the control fields for a date-range
' header, a docking tab set of report, chart and settings pages with their print buttons and
' FlexGrid grids, and a mail-list editor, plus a few private fields for the form's working state.
' The constructor builds the controls through InitializeComponent, and Dispose releases the
' designer's component container before the base form tears down its own handles.
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control is declared Friend WithEvents, so event handlers elsewhere in the class can
    ''' attach with Handles clauses. Assigning a new control to one of these fields moves those
    ''' handlers to the new instance and detaches them from the old one.
    ''' </summary>
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblProgID As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtDateE As System.Windows.Forms.TextBox
    Friend WithEvents txtDateB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tabPage As C1.Win.C1Command.C1DockingTab
    Friend WithEvents pagReport As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdPrint_A As C1.Win.C1Input.C1Button
    Friend WithEvents pagMenuItem As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkNoCalcByZero As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optAmt As System.Windows.Forms.RadioButton
    Friend WithEvents optQty As System.Windows.Forms.RadioButton
    Friend WithEvents pagMenuType As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents pagVIP As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdPrint_B As C1.Win.C1Input.C1Button
    Friend WithEvents pagTblType As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents pagKPType As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdPrint_C As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPrint_1B As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPrint_1A As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPrint_2A As C1.Win.C1Input.C1Button
    Friend WithEvents fgType As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents fgKPType As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdPrint_3A As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPrint_D As C1.Win.C1Input.C1Button
    Friend WithEvents pagMenuAna As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdPrint_6A As System.Windows.Forms.Button
    Friend WithEvents fgMATmp As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents pagSetting As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdDelEMail As System.Windows.Forms.Button
    Friend WithEvents cmdAddEmail As System.Windows.Forms.Button
    Friend WithEvents fgMailList As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdPrint_6G As System.Windows.Forms.Button
    Friend WithEvents cmdPrint_E As C1.Win.C1Input.C1Button
    Friend WithEvents txtSPRate As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDefCostRate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdPrint_F As C1.Win.C1Input.C1Button
    Friend WithEvents cmdUpdateProg As System.Windows.Forms.Button
    Friend WithEvents cmdChangeDB As System.Windows.Forms.Button
    Friend WithEvents fgStore As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdPrint1_C As C1.Win.C1Input.C1Button
    Friend WithEvents pagChart As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdChartBI As C1.Win.C1Input.C1Button
    Friend WithEvents cmdChartItem As C1.Win.C1Input.C1Button
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents pnlPrint_6G As System.Windows.Forms.Panel

    ''' <summary>
    ''' The version text is held as a fixed string assigned when the form is constructed. It is a
    ''' plain field, not a designer control, so the form designer does not manage or reset it.
    ''' </summary>
    Private msVersionID As String = "R.200131G"

    Private mfgStore As FitsGrid
    Private mFocusOpt As RadioButton
    ''' <summary>
    ''' Two date fields are declared on one line. They sit alongside the txtDateB and txtDateE text
    ''' boxes, which are plain TextBox controls, so these fields hold Date values separately from
    ''' the text the user types.
    ''' </summary>
    Private mdDateB As Date, mdDateE As Date
    Private msMailTo As String
    Private miWeekDay As Integer                                    '平日
    Private msWeekDayName As String

    ''' <summary>
    ''' InitializeComponent must run first, because every control field above stays Nothing until it
    ''' creates and assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures MyBase.Dispose still runs even if disposing the container
        ' throws, so the form's window handle and base resources are always released.
        Try
            ' The components field is only touched when disposing is True, which is the explicit
            ' Dispose path rather than finalization, where managed objects may already be gone. It
            ' is Nothing when the designer added no component that needs a container, which is why
            ' it is checked.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
