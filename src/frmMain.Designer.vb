Partial Public Class frmMain

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblProgID = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optQty = New System.Windows.Forms.RadioButton()
        Me.optAmt = New System.Windows.Forms.RadioButton()
        Me.chkNoCalcByZero = New System.Windows.Forms.CheckBox()
        Me.cmdRight = New System.Windows.Forms.Button()
        Me.cmdLeft = New System.Windows.Forms.Button()
        Me.txtDateE = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDateB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tabPage = New C1.Win.C1Command.C1DockingTab()
        Me.pagReport = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdPrint_A = New C1.Win.C1Input.C1Button()
        Me.cmdPrint_B = New C1.Win.C1Input.C1Button()
        Me.cmdPrint_C = New C1.Win.C1Input.C1Button()
        Me.cmdPrint_D = New C1.Win.C1Input.C1Button()
        Me.cmdPrint_E = New C1.Win.C1Input.C1Button()
        Me.cmdPrint_F = New C1.Win.C1Input.C1Button()
        Me.pagMenuItem = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdPrint_1A = New C1.Win.C1Input.C1Button()
        Me.cmdPrint_1B = New C1.Win.C1Input.C1Button()
        Me.cmdPrint1_C = New C1.Win.C1Input.C1Button()
        Me.pagMenuType = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgType = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdPrint_2A = New C1.Win.C1Input.C1Button()
        Me.pagKPType = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgKPType = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdPrint_3A = New C1.Win.C1Input.C1Button()
        Me.pagVIP = New C1.Win.C1Command.C1DockingTabPage()
        Me.pagTblType = New C1.Win.C1Command.C1DockingTabPage()
        Me.pagMenuAna = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdPrint_6A = New System.Windows.Forms.Button()
        Me.fgMATmp = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.pnlPrint_6G = New System.Windows.Forms.Panel()
        Me.cmdPrint_6G = New System.Windows.Forms.Button()
        Me.txtDefCostRate = New System.Windows.Forms.TextBox()
        Me.txtSPRate = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pagChart = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdChartBI = New C1.Win.C1Input.C1Button()
        Me.cmdChartItem = New C1.Win.C1Input.C1Button()
        Me.pagSetting = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgMailList = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdAddEmail = New System.Windows.Forms.Button()
        Me.cmdDelEMail = New System.Windows.Forms.Button()
        Me.cmdUpdateProg = New System.Windows.Forms.Button()
        Me.fgStore = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdChangeDB = New System.Windows.Forms.Button()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tabPage.SuspendLayout()
        Me.pagReport.SuspendLayout()
        Me.pagMenuItem.SuspendLayout()
        Me.pagMenuType.SuspendLayout()
        CType(Me.fgType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagKPType.SuspendLayout()
        CType(Me.fgKPType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagMenuAna.SuspendLayout()
        CType(Me.fgMATmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPrint_6G.SuspendLayout()
        Me.pagChart.SuspendLayout()
        Me.pagSetting.SuspendLayout()
        CType(Me.fgMailList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgStore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.ResizeFonts = False
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.lblProgID)
        Me.pnlTop.Controls.Add(Me.lblDate)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1000, 40)
        Me.pnlTop.TabIndex = 0
        '
        'lblProgID
        '
        Me.lblProgID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgID.Location = New System.Drawing.Point(830, 9)
        Me.lblProgID.Name = "lblProgID"
        Me.lblProgID.Size = New System.Drawing.Size(160, 22)
        Me.lblProgID.TabIndex = 2
        Me.lblProgID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDate
        '
        Me.lblDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDate.Location = New System.Drawing.Point(640, 9)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(180, 22)
        Me.lblDate.TabIndex = 1
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTitle
        '
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(10, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(300, 35)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "BI報表"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.lblMsg)
        Me.pnlBottom.Controls.Add(Me.cmdExit)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 659)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1000, 41)
        Me.pnlBottom.TabIndex = 3
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMsg.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(4, 3)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(866, 35)
        Me.lblMsg.TabIndex = 1
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(880, 5)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(108, 30)
        Me.cmdExit.TabIndex = 0
        Me.cmdExit.Text = "結束"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.chkNoCalcByZero)
        Me.Panel1.Controls.Add(Me.cmdRight)
        Me.Panel1.Controls.Add(Me.cmdLeft)
        Me.Panel1.Controls.Add(Me.txtDateE)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtDateB)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1000, 56)
        Me.Panel1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optQty)
        Me.GroupBox1.Controls.Add(Me.optAmt)
        Me.GroupBox1.Location = New System.Drawing.Point(680, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 50)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.Text = "統計"
        '
        'optQty
        '
        Me.optQty.Location = New System.Drawing.Point(105, 20)
        Me.optQty.Name = "optQty"
        Me.optQty.Size = New System.Drawing.Size(75, 20)
        Me.optQty.TabIndex = 1
        Me.optQty.Text = "數量"
        Me.optQty.UseVisualStyleBackColor = True
        '
        'optAmt
        '
        Me.optAmt.Checked = True
        Me.optAmt.Location = New System.Drawing.Point(20, 20)
        Me.optAmt.Name = "optAmt"
        Me.optAmt.Size = New System.Drawing.Size(75, 20)
        Me.optAmt.TabIndex = 0
        Me.optAmt.TabStop = True
        Me.optAmt.Text = "金額"
        Me.optAmt.UseVisualStyleBackColor = True
        '
        'chkNoCalcByZero
        '
        Me.chkNoCalcByZero.Location = New System.Drawing.Point(545, 18)
        Me.chkNoCalcByZero.Name = "chkNoCalcByZero"
        Me.chkNoCalcByZero.Size = New System.Drawing.Size(120, 20)
        Me.chkNoCalcByZero.TabIndex = 6
        Me.chkNoCalcByZero.Text = "不計算零價"
        Me.chkNoCalcByZero.UseVisualStyleBackColor = True
        '
        'cmdRight
        '
        Me.cmdRight.Location = New System.Drawing.Point(495, 14)
        Me.cmdRight.Name = "cmdRight"
        Me.cmdRight.Size = New System.Drawing.Size(36, 28)
        Me.cmdRight.TabIndex = 5
        Me.cmdRight.Text = ">"
        Me.cmdRight.UseVisualStyleBackColor = True
        '
        'cmdLeft
        '
        Me.cmdLeft.Location = New System.Drawing.Point(455, 14)
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.Size = New System.Drawing.Size(36, 28)
        Me.cmdLeft.TabIndex = 4
        Me.cmdLeft.Text = "<"
        Me.cmdLeft.UseVisualStyleBackColor = True
        '
        'txtDateE
        '
        Me.txtDateE.Location = New System.Drawing.Point(330, 15)
        Me.txtDateE.Name = "txtDateE"
        Me.txtDateE.Size = New System.Drawing.Size(110, 27)
        Me.txtDateE.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(245, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "查詢迄日"
        '
        'txtDateB
        '
        Me.txtDateB.Location = New System.Drawing.Point(95, 15)
        Me.txtDateB.Name = "txtDateB"
        Me.txtDateB.Size = New System.Drawing.Size(110, 27)
        Me.txtDateB.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "查詢起日"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tabPage)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 96)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1000, 563)
        Me.Panel2.TabIndex = 2
        '
        'tabPage
        '
        Me.tabPage.Controls.Add(Me.pagReport)
        Me.tabPage.Controls.Add(Me.pagMenuItem)
        Me.tabPage.Controls.Add(Me.pagMenuType)
        Me.tabPage.Controls.Add(Me.pagKPType)
        Me.tabPage.Controls.Add(Me.pagVIP)
        Me.tabPage.Controls.Add(Me.pagTblType)
        Me.tabPage.Controls.Add(Me.pagMenuAna)
        Me.tabPage.Controls.Add(Me.pagChart)
        Me.tabPage.Controls.Add(Me.pagSetting)
        Me.tabPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPage.Location = New System.Drawing.Point(0, 0)
        Me.tabPage.Name = "tabPage"
        Me.tabPage.Size = New System.Drawing.Size(1000, 563)
        Me.tabPage.TabIndex = 0
        '
        'pagReport
        '
        Me.pagReport.Controls.Add(Me.cmdPrint_F)
        Me.pagReport.Controls.Add(Me.cmdPrint_E)
        Me.pagReport.Controls.Add(Me.cmdPrint_D)
        Me.pagReport.Controls.Add(Me.cmdPrint_C)
        Me.pagReport.Controls.Add(Me.cmdPrint_B)
        Me.pagReport.Controls.Add(Me.cmdPrint_A)
        Me.pagReport.Location = New System.Drawing.Point(4, 26)
        Me.pagReport.Name = "pagReport"
        Me.pagReport.Size = New System.Drawing.Size(992, 533)
        Me.pagReport.TabIndex = 0
        Me.pagReport.Text = "報表"
        '
        'cmdPrint_A
        '
        Me.cmdPrint_A.Location = New System.Drawing.Point(20, 20)
        Me.cmdPrint_A.Name = "cmdPrint_A"
        Me.cmdPrint_A.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_A.TabIndex = 0
        Me.cmdPrint_A.Text = "營業日報表"
        '
        'cmdPrint_B
        '
        Me.cmdPrint_B.Location = New System.Drawing.Point(260, 20)
        Me.cmdPrint_B.Name = "cmdPrint_B"
        Me.cmdPrint_B.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_B.TabIndex = 1
        Me.cmdPrint_B.Text = "品項銷售日報表"
        '
        'cmdPrint_C
        '
        Me.cmdPrint_C.Location = New System.Drawing.Point(500, 20)
        Me.cmdPrint_C.Name = "cmdPrint_C"
        Me.cmdPrint_C.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_C.TabIndex = 2
        Me.cmdPrint_C.Text = "時段銷售日報表"
        '
        'cmdPrint_D
        '
        Me.cmdPrint_D.Location = New System.Drawing.Point(20, 100)
        Me.cmdPrint_D.Name = "cmdPrint_D"
        Me.cmdPrint_D.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_D.TabIndex = 3
        Me.cmdPrint_D.Text = "品項銷售月報表"
        '
        'cmdPrint_E
        '
        Me.cmdPrint_E.Location = New System.Drawing.Point(260, 100)
        Me.cmdPrint_E.Name = "cmdPrint_E"
        Me.cmdPrint_E.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_E.TabIndex = 4
        Me.cmdPrint_E.Text = "桌數營業月報表"
        '
        'cmdPrint_F
        '
        Me.cmdPrint_F.Location = New System.Drawing.Point(500, 100)
        Me.cmdPrint_F.Name = "cmdPrint_F"
        Me.cmdPrint_F.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_F.TabIndex = 5
        Me.cmdPrint_F.Text = "營業額月報表"
        '
        'pagMenuItem
        '
        Me.pagMenuItem.Controls.Add(Me.cmdPrint1_C)
        Me.pagMenuItem.Controls.Add(Me.cmdPrint_1B)
        Me.pagMenuItem.Controls.Add(Me.cmdPrint_1A)
        Me.pagMenuItem.Location = New System.Drawing.Point(4, 26)
        Me.pagMenuItem.Name = "pagMenuItem"
        Me.pagMenuItem.Size = New System.Drawing.Size(992, 533)
        Me.pagMenuItem.TabIndex = 1
        Me.pagMenuItem.Text = "單品"
        '
        'cmdPrint_1A
        '
        Me.cmdPrint_1A.Location = New System.Drawing.Point(20, 20)
        Me.cmdPrint_1A.Name = "cmdPrint_1A"
        Me.cmdPrint_1A.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_1A.TabIndex = 0
        Me.cmdPrint_1A.Text = "各品項銷售日報表"
        '
        'cmdPrint_1B
        '
        Me.cmdPrint_1B.Location = New System.Drawing.Point(260, 20)
        Me.cmdPrint_1B.Name = "cmdPrint_1B"
        Me.cmdPrint_1B.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_1B.TabIndex = 1
        Me.cmdPrint_1B.Text = "單品時段銷售表"
        '
        'cmdPrint1_C
        '
        Me.cmdPrint1_C.Location = New System.Drawing.Point(500, 20)
        Me.cmdPrint1_C.Name = "cmdPrint1_C"
        Me.cmdPrint1_C.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint1_C.TabIndex = 2
        Me.cmdPrint1_C.Text = "菜單毛利分析表"
        '
        'pagMenuType
        '
        Me.pagMenuType.Controls.Add(Me.cmdPrint_2A)
        Me.pagMenuType.Controls.Add(Me.fgType)
        Me.pagMenuType.Location = New System.Drawing.Point(4, 26)
        Me.pagMenuType.Name = "pagMenuType"
        Me.pagMenuType.Size = New System.Drawing.Size(992, 533)
        Me.pagMenuType.TabIndex = 2
        Me.pagMenuType.Text = "類別"
        '
        'fgType
        '
        Me.fgType.Location = New System.Drawing.Point(20, 20)
        Me.fgType.Name = "fgType"
        Me.fgType.Size = New System.Drawing.Size(400, 490)
        Me.fgType.TabIndex = 0
        '
        'cmdPrint_2A
        '
        Me.cmdPrint_2A.Location = New System.Drawing.Point(440, 20)
        Me.cmdPrint_2A.Name = "cmdPrint_2A"
        Me.cmdPrint_2A.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_2A.TabIndex = 1
        Me.cmdPrint_2A.Text = "類別銷售日報表"
        '
        'pagKPType
        '
        Me.pagKPType.Controls.Add(Me.cmdPrint_3A)
        Me.pagKPType.Controls.Add(Me.fgKPType)
        Me.pagKPType.Location = New System.Drawing.Point(4, 26)
        Me.pagKPType.Name = "pagKPType"
        Me.pagKPType.Size = New System.Drawing.Size(992, 533)
        Me.pagKPType.TabIndex = 3
        Me.pagKPType.Text = "部門"
        '
        'fgKPType
        '
        Me.fgKPType.Location = New System.Drawing.Point(20, 20)
        Me.fgKPType.Name = "fgKPType"
        Me.fgKPType.Size = New System.Drawing.Size(400, 490)
        Me.fgKPType.TabIndex = 0
        '
        'cmdPrint_3A
        '
        Me.cmdPrint_3A.Location = New System.Drawing.Point(440, 20)
        Me.cmdPrint_3A.Name = "cmdPrint_3A"
        Me.cmdPrint_3A.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_3A.TabIndex = 1
        Me.cmdPrint_3A.Text = "部門銷售日報表"
        '
        'pagVIP
        '
        Me.pagVIP.Location = New System.Drawing.Point(4, 26)
        Me.pagVIP.Name = "pagVIP"
        Me.pagVIP.Size = New System.Drawing.Size(992, 533)
        Me.pagVIP.TabIndex = 4
        Me.pagVIP.Text = "VIP"
        '
        'pagTblType
        '
        Me.pagTblType.Location = New System.Drawing.Point(4, 26)
        Me.pagTblType.Name = "pagTblType"
        Me.pagTblType.Size = New System.Drawing.Size(992, 533)
        Me.pagTblType.TabIndex = 5
        Me.pagTblType.Text = "桌型"
        '
        'pagMenuAna
        '
        Me.pagMenuAna.Controls.Add(Me.pnlPrint_6G)
        Me.pagMenuAna.Controls.Add(Me.fgMATmp)
        Me.pagMenuAna.Controls.Add(Me.cmdPrint_6A)
        Me.pagMenuAna.Location = New System.Drawing.Point(4, 26)
        Me.pagMenuAna.Name = "pagMenuAna"
        Me.pagMenuAna.Size = New System.Drawing.Size(992, 533)
        Me.pagMenuAna.TabIndex = 6
        Me.pagMenuAna.Text = "菜單分析"
        '
        'cmdPrint_6A
        '
        Me.cmdPrint_6A.Location = New System.Drawing.Point(20, 20)
        Me.cmdPrint_6A.Name = "cmdPrint_6A"
        Me.cmdPrint_6A.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_6A.TabIndex = 0
        Me.cmdPrint_6A.Text = "菜單ABC分析"
        Me.cmdPrint_6A.UseVisualStyleBackColor = True
        '
        'fgMATmp
        '
        Me.fgMATmp.Location = New System.Drawing.Point(20, 110)
        Me.fgMATmp.Name = "fgMATmp"
        Me.fgMATmp.Size = New System.Drawing.Size(950, 400)
        Me.fgMATmp.TabIndex = 1
        '
        'pnlPrint_6G
        '
        Me.pnlPrint_6G.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPrint_6G.Controls.Add(Me.Label6)
        Me.pnlPrint_6G.Controls.Add(Me.Label5)
        Me.pnlPrint_6G.Controls.Add(Me.Label4)
        Me.pnlPrint_6G.Controls.Add(Me.Label3)
        Me.pnlPrint_6G.Controls.Add(Me.txtSPRate)
        Me.pnlPrint_6G.Controls.Add(Me.txtDefCostRate)
        Me.pnlPrint_6G.Controls.Add(Me.cmdPrint_6G)
        Me.pnlPrint_6G.Location = New System.Drawing.Point(260, 10)
        Me.pnlPrint_6G.Name = "pnlPrint_6G"
        Me.pnlPrint_6G.Size = New System.Drawing.Size(520, 80)
        Me.pnlPrint_6G.TabIndex = 2
        '
        'cmdPrint_6G
        '
        Me.cmdPrint_6G.Location = New System.Drawing.Point(10, 9)
        Me.cmdPrint_6G.Name = "cmdPrint_6G"
        Me.cmdPrint_6G.Size = New System.Drawing.Size(220, 60)
        Me.cmdPrint_6G.TabIndex = 0
        Me.cmdPrint_6G.Text = "菜單分析(Excel)"
        Me.cmdPrint_6G.UseVisualStyleBackColor = True
        '
        'txtDefCostRate
        '
        Me.txtDefCostRate.Location = New System.Drawing.Point(400, 8)
        Me.txtDefCostRate.Name = "txtDefCostRate"
        Me.txtDefCostRate.Size = New System.Drawing.Size(70, 27)
        Me.txtDefCostRate.TabIndex = 1
        '
        'txtSPRate
        '
        Me.txtSPRate.Location = New System.Drawing.Point(400, 42)
        Me.txtSPRate.Name = "txtSPRate"
        Me.txtSPRate.Size = New System.Drawing.Size(70, 27)
        Me.txtSPRate.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(245, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "預設成本率(%)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(245, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "銷售比調整率(%)"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(475, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 20)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "%"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(475, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "%"
        '
        'pagChart
        '
        Me.pagChart.Controls.Add(Me.cmdChartItem)
        Me.pagChart.Controls.Add(Me.cmdChartBI)
        Me.pagChart.Location = New System.Drawing.Point(4, 26)
        Me.pagChart.Name = "pagChart"
        Me.pagChart.Size = New System.Drawing.Size(992, 533)
        Me.pagChart.TabIndex = 7
        Me.pagChart.Text = "圖表"
        '
        'cmdChartBI
        '
        Me.cmdChartBI.Location = New System.Drawing.Point(20, 20)
        Me.cmdChartBI.Name = "cmdChartBI"
        Me.cmdChartBI.Size = New System.Drawing.Size(220, 60)
        Me.cmdChartBI.TabIndex = 0
        Me.cmdChartBI.Text = "營業走勢圖"
        '
        'cmdChartItem
        '
        Me.cmdChartItem.Location = New System.Drawing.Point(260, 20)
        Me.cmdChartItem.Name = "cmdChartItem"
        Me.cmdChartItem.Size = New System.Drawing.Size(220, 60)
        Me.cmdChartItem.TabIndex = 1
        Me.cmdChartItem.Text = "銷售TOP5佔比圖"
        '
        'pagSetting
        '
        Me.pagSetting.Controls.Add(Me.cmdChangeDB)
        Me.pagSetting.Controls.Add(Me.fgStore)
        Me.pagSetting.Controls.Add(Me.cmdUpdateProg)
        Me.pagSetting.Controls.Add(Me.cmdDelEMail)
        Me.pagSetting.Controls.Add(Me.cmdAddEmail)
        Me.pagSetting.Controls.Add(Me.fgMailList)
        Me.pagSetting.Location = New System.Drawing.Point(4, 26)
        Me.pagSetting.Name = "pagSetting"
        Me.pagSetting.Size = New System.Drawing.Size(992, 533)
        Me.pagSetting.TabIndex = 8
        Me.pagSetting.Text = "設定"
        '
        'fgMailList
        '
        Me.fgMailList.Location = New System.Drawing.Point(20, 20)
        Me.fgMailList.Name = "fgMailList"
        Me.fgMailList.Size = New System.Drawing.Size(400, 300)
        Me.fgMailList.Rows = 1
        Me.fgMailList.Cols = 1
        Me.fgMailList.FixedRows = 1
        Me.fgMailList.FixedCols = 0
        Me.fgMailList.TabIndex = 0
        '
        'cmdAddEmail
        '
        Me.cmdAddEmail.Location = New System.Drawing.Point(430, 20)
        Me.cmdAddEmail.Name = "cmdAddEmail"
        Me.cmdAddEmail.Size = New System.Drawing.Size(108, 30)
        Me.cmdAddEmail.TabIndex = 1
        Me.cmdAddEmail.Text = "新增"
        Me.cmdAddEmail.UseVisualStyleBackColor = True
        '
        'cmdDelEMail
        '
        Me.cmdDelEMail.Location = New System.Drawing.Point(430, 60)
        Me.cmdDelEMail.Name = "cmdDelEMail"
        Me.cmdDelEMail.Size = New System.Drawing.Size(108, 30)
        Me.cmdDelEMail.TabIndex = 2
        Me.cmdDelEMail.Text = "刪除"
        Me.cmdDelEMail.UseVisualStyleBackColor = True
        '
        'cmdUpdateProg
        '
        Me.cmdUpdateProg.Location = New System.Drawing.Point(20, 340)
        Me.cmdUpdateProg.Name = "cmdUpdateProg"
        Me.cmdUpdateProg.Size = New System.Drawing.Size(150, 40)
        Me.cmdUpdateProg.TabIndex = 3
        Me.cmdUpdateProg.Text = "程式更新"
        Me.cmdUpdateProg.UseVisualStyleBackColor = True
        '
        'fgStore
        '
        Me.fgStore.Location = New System.Drawing.Point(560, 20)
        Me.fgStore.Name = "fgStore"
        Me.fgStore.Size = New System.Drawing.Size(300, 300)
        Me.fgStore.Rows = 1
        Me.fgStore.Cols = 1
        Me.fgStore.FixedRows = 1
        Me.fgStore.FixedCols = 0
        Me.fgStore.TabIndex = 4
        '
        'cmdChangeDB
        '
        Me.cmdChangeDB.Location = New System.Drawing.Point(870, 20)
        Me.cmdChangeDB.Name = "cmdChangeDB"
        Me.cmdChangeDB.Size = New System.Drawing.Size(108, 30)
        Me.cmdChangeDB.TabIndex = 5
        Me.cmdChangeDB.Text = "切換分店"
        Me.cmdChangeDB.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.C1SizerLight1.SetAutoResize(Me, True)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BIStore"
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.tabPage.ResumeLayout(False)
        Me.pagReport.ResumeLayout(False)
        Me.pagMenuItem.ResumeLayout(False)
        Me.pagMenuType.ResumeLayout(False)
        CType(Me.fgType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagKPType.ResumeLayout(False)
        CType(Me.fgKPType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagMenuAna.ResumeLayout(False)
        CType(Me.fgMATmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPrint_6G.ResumeLayout(False)
        Me.pnlPrint_6G.PerformLayout()
        Me.pagChart.ResumeLayout(False)
        Me.pagSetting.ResumeLayout(False)
        CType(Me.fgMailList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgStore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
