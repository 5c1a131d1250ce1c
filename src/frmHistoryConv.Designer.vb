<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHistoryConv
    Inherits DevComponents.DotNetBar.OfficeForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHistoryConv))
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.cmbSaup = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optWe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optIb = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.txtSChart = New System.Windows.Forms.TextBox()
        Me.txtEChart = New System.Windows.Forms.TextBox()
        Me.dtpSym = New System.Windows.Forms.DateTimePicker()
        Me.dtpEym = New System.Windows.Forms.DateTimePicker()
        Me.btnEnd = New DevComponents.DotNetBar.ButtonX()
        Me.btnConv = New DevComponents.DotNetBar.ButtonX()
        Me.Bar = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.lblIb = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.chkAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblinfo = New System.Windows.Forms.Label()
        Me.bgWorker = New System.ComponentModel.BackgroundWorker()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelX5
        '
        Me.LabelX5.BackColor = System.Drawing.Color.SteelBlue
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Font = New System.Drawing.Font("돋움", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LabelX5.ForeColor = System.Drawing.Color.White
        Me.LabelX5.Location = New System.Drawing.Point(24, 61)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(111, 25)
        Me.LabelX5.Symbol = ChrW(&HF0DA)
        Me.LabelX5.SymbolSize = 10.0!
        Me.LabelX5.TabIndex = 118
        Me.LabelX5.Text = "사업자코드"
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.SteelBlue
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Font = New System.Drawing.Font("돋움", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LabelX1.ForeColor = System.Drawing.Color.White
        Me.LabelX1.Location = New System.Drawing.Point(24, 99)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(111, 25)
        Me.LabelX1.Symbol = ChrW(&HF0DA)
        Me.LabelX1.SymbolSize = 10.0!
        Me.LabelX1.TabIndex = 119
        Me.LabelX1.Text = "입원/외래"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx1.Font = New System.Drawing.Font("굴림", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(335, 43)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 120
        Me.PanelEx1.Text = "과거내역 생성"
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.SteelBlue
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Font = New System.Drawing.Font("돋움", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LabelX2.ForeColor = System.Drawing.Color.White
        Me.LabelX2.Location = New System.Drawing.Point(24, 181)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(111, 25)
        Me.LabelX2.Symbol = ChrW(&HF0DA)
        Me.LabelX2.SymbolSize = 10.0!
        Me.LabelX2.TabIndex = 125
        Me.LabelX2.Text = "종료차트"
        '
        'LabelX3
        '
        Me.LabelX3.BackColor = System.Drawing.Color.SteelBlue
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Font = New System.Drawing.Font("돋움", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LabelX3.ForeColor = System.Drawing.Color.White
        Me.LabelX3.Location = New System.Drawing.Point(24, 143)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(111, 25)
        Me.LabelX3.Symbol = ChrW(&HF0DA)
        Me.LabelX3.SymbolSize = 10.0!
        Me.LabelX3.TabIndex = 124
        Me.LabelX3.Text = "시작차트"
        '
        'LabelX4
        '
        Me.LabelX4.BackColor = System.Drawing.Color.SteelBlue
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Font = New System.Drawing.Font("돋움", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LabelX4.ForeColor = System.Drawing.Color.White
        Me.LabelX4.Location = New System.Drawing.Point(24, 274)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(111, 25)
        Me.LabelX4.Symbol = ChrW(&HF0DA)
        Me.LabelX4.SymbolSize = 10.0!
        Me.LabelX4.TabIndex = 127
        Me.LabelX4.Text = "종료년월"
        '
        'LabelX6
        '
        Me.LabelX6.BackColor = System.Drawing.Color.SteelBlue
        '
        '
        '
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Font = New System.Drawing.Font("돋움", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LabelX6.ForeColor = System.Drawing.Color.White
        Me.LabelX6.Location = New System.Drawing.Point(24, 236)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(111, 25)
        Me.LabelX6.Symbol = ChrW(&HF0DA)
        Me.LabelX6.SymbolSize = 10.0!
        Me.LabelX6.TabIndex = 126
        Me.LabelX6.Text = "시작년월"
        '
        'cmbSaup
        '
        Me.cmbSaup.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.cmbSaup.FormattingEnabled = True
        Me.cmbSaup.Location = New System.Drawing.Point(145, 61)
        Me.cmbSaup.Name = "cmbSaup"
        Me.cmbSaup.Size = New System.Drawing.Size(122, 21)
        Me.cmbSaup.TabIndex = 128
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optWe)
        Me.Panel1.Controls.Add(Me.optIb)
        Me.Panel1.Location = New System.Drawing.Point(145, 97)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(125, 28)
        Me.Panel1.TabIndex = 129
        '
        'optWe
        '
        Me.optWe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optWe.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optWe.Checked = True
        Me.optWe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optWe.CheckValue = "Y"
        Me.optWe.Location = New System.Drawing.Point(71, 6)
        Me.optWe.Name = "optWe"
        Me.optWe.Size = New System.Drawing.Size(51, 15)
        Me.optWe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optWe.TabIndex = 1
        Me.optWe.Text = "외래"
        '
        'optIb
        '
        Me.optIb.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optIb.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optIb.Location = New System.Drawing.Point(11, 6)
        Me.optIb.Name = "optIb"
        Me.optIb.Size = New System.Drawing.Size(52, 15)
        Me.optIb.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optIb.TabIndex = 0
        Me.optIb.Text = "입원"
        '
        'txtSChart
        '
        Me.txtSChart.Enabled = False
        Me.txtSChart.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.txtSChart.Location = New System.Drawing.Point(145, 143)
        Me.txtSChart.Name = "txtSChart"
        Me.txtSChart.Size = New System.Drawing.Size(122, 23)
        Me.txtSChart.TabIndex = 130
        '
        'txtEChart
        '
        Me.txtEChart.Enabled = False
        Me.txtEChart.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.txtEChart.Location = New System.Drawing.Point(145, 181)
        Me.txtEChart.Name = "txtEChart"
        Me.txtEChart.Size = New System.Drawing.Size(122, 23)
        Me.txtEChart.TabIndex = 131
        '
        'dtpSym
        '
        Me.dtpSym.CustomFormat = "yyyy-MM"
        Me.dtpSym.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.dtpSym.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSym.Location = New System.Drawing.Point(145, 236)
        Me.dtpSym.Name = "dtpSym"
        Me.dtpSym.Size = New System.Drawing.Size(122, 23)
        Me.dtpSym.TabIndex = 132
        '
        'dtpEym
        '
        Me.dtpEym.CustomFormat = "yyyy-MM"
        Me.dtpEym.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.dtpEym.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEym.Location = New System.Drawing.Point(145, 274)
        Me.dtpEym.Name = "dtpEym"
        Me.dtpEym.Size = New System.Drawing.Size(122, 23)
        Me.dtpEym.TabIndex = 133
        '
        'btnEnd
        '
        Me.btnEnd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnEnd.BackColor = System.Drawing.Color.DimGray
        Me.btnEnd.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.btnEnd.Location = New System.Drawing.Point(167, 317)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(122, 57)
        Me.btnEnd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnEnd.TabIndex = 134
        Me.btnEnd.Text = "종   료"
        '
        'btnConv
        '
        Me.btnConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnConv.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnConv.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.btnConv.Location = New System.Drawing.Point(24, 317)
        Me.btnConv.Name = "btnConv"
        Me.btnConv.Size = New System.Drawing.Size(122, 57)
        Me.btnConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnConv.TabIndex = 135
        Me.btnConv.Text = "시   작"
        '
        'Bar
        '
        '
        '
        '
        Me.Bar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Bar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Bar.Location = New System.Drawing.Point(0, 479)
        Me.Bar.Name = "Bar"
        Me.Bar.Size = New System.Drawing.Size(335, 21)
        Me.Bar.TabIndex = 136
        Me.Bar.TextVisible = True
        '
        'lblIb
        '
        Me.lblIb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIb.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblIb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblIb.Location = New System.Drawing.Point(0, 0)
        Me.lblIb.Name = "lblIb"
        Me.lblIb.Size = New System.Drawing.Size(99, 32)
        Me.lblIb.TabIndex = 138
        Me.lblIb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblStatus.Location = New System.Drawing.Point(99, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(236, 32)
        Me.lblStatus.TabIndex = 139
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkAll
        '
        '
        '
        '
        Me.chkAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAll.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkAll.Location = New System.Drawing.Point(273, 144)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(50, 21)
        Me.chkAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkAll.TabIndex = 140
        Me.chkAll.Text = "전체"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblStatus)
        Me.Panel2.Controls.Add(Me.lblIb)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 387)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(335, 32)
        Me.Panel2.TabIndex = 141
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblinfo)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 419)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(335, 60)
        Me.Panel3.TabIndex = 142
        '
        'lblinfo
        '
        Me.lblinfo.BackColor = System.Drawing.Color.White
        Me.lblinfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblinfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblinfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblinfo.Location = New System.Drawing.Point(0, 0)
        Me.lblinfo.Name = "lblinfo"
        Me.lblinfo.Size = New System.Drawing.Size(335, 60)
        Me.lblinfo.TabIndex = 140
        Me.lblinfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmHistoryConv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(335, 500)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.Bar)
        Me.Controls.Add(Me.btnConv)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.dtpEym)
        Me.Controls.Add(Me.dtpSym)
        Me.Controls.Add(Me.txtEChart)
        Me.Controls.Add(Me.txtSChart)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmbSaup)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX6)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.LabelX5)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHistoryConv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "과거내역 생성"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmbSaup As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optWe As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optIb As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtSChart As System.Windows.Forms.TextBox
    Friend WithEvents txtEChart As System.Windows.Forms.TextBox
    Friend WithEvents dtpSym As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEym As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnEnd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnConv As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Bar As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents lblIb As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkAll As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents lblinfo As Label
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
End Class
