<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tssOnLine = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssEdit = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnRxTable = New System.Windows.Forms.Button
        Me.btnTxTable = New System.Windows.Forms.Button
        Me.nudTableNr = New System.Windows.Forms.NumericUpDown
        Me.lblTableNr = New System.Windows.Forms.Label
        Me.cbGrid = New System.Windows.Forms.CheckBox
        Me.btnPlus = New System.Windows.Forms.Button
        Me.btnMinus = New System.Windows.Forms.Button
        Me.btnFunction = New System.Windows.Forms.Button
        Me.cmbWave = New System.Windows.Forms.ComboBox
        Me.nudPeriod = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnClear = New System.Windows.Forms.Button
        Me.nudParametro_1 = New System.Windows.Forms.NumericUpDown
        Me.lblParametro_1 = New System.Windows.Forms.Label
        Me.panelWaveForm = New System.Windows.Forms.Panel
        Me.PanelData1 = New AudioGenerator.panelData
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.nudParametro_2 = New System.Windows.Forms.NumericUpDown
        Me.lblParametro_2 = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUserGuide = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.btnDisconnect = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.StatusStrip1.SuspendLayout()
        CType(Me.nudTableNr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudParametro_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelWaveForm.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudParametro_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssOnLine, Me.tssEdit})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 538)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(676, 26)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssOnLine
        '
        Me.tssOnLine.AutoSize = False
        Me.tssOnLine.Name = "tssOnLine"
        Me.tssOnLine.Size = New System.Drawing.Size(59, 21)
        Me.tssOnLine.Text = "tssOnLine"
        '
        'tssEdit
        '
        Me.tssEdit.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tssEdit.Name = "tssEdit"
        Me.tssEdit.Size = New System.Drawing.Size(0, 21)
        '
        'btnRxTable
        '
        Me.btnRxTable.Location = New System.Drawing.Point(6, 53)
        Me.btnRxTable.Name = "btnRxTable"
        Me.btnRxTable.Size = New System.Drawing.Size(105, 27)
        Me.btnRxTable.TabIndex = 5
        Me.btnRxTable.Text = "Read"
        Me.btnRxTable.UseVisualStyleBackColor = True
        '
        'btnTxTable
        '
        Me.btnTxTable.Location = New System.Drawing.Point(6, 20)
        Me.btnTxTable.Name = "btnTxTable"
        Me.btnTxTable.Size = New System.Drawing.Size(105, 27)
        Me.btnTxTable.TabIndex = 6
        Me.btnTxTable.Text = "Update"
        Me.btnTxTable.UseVisualStyleBackColor = True
        '
        'nudTableNr
        '
        Me.nudTableNr.Location = New System.Drawing.Point(80, 90)
        Me.nudTableNr.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudTableNr.Name = "nudTableNr"
        Me.nudTableNr.Size = New System.Drawing.Size(31, 21)
        Me.nudTableNr.TabIndex = 11
        Me.nudTableNr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTableNr
        '
        Me.lblTableNr.AutoSize = True
        Me.lblTableNr.Location = New System.Drawing.Point(12, 92)
        Me.lblTableNr.Name = "lblTableNr"
        Me.lblTableNr.Size = New System.Drawing.Size(47, 13)
        Me.lblTableNr.TabIndex = 12
        Me.lblTableNr.Text = "Table Nr"
        '
        'cbGrid
        '
        Me.cbGrid.AutoSize = True
        Me.cbGrid.Location = New System.Drawing.Point(6, 61)
        Me.cbGrid.Name = "cbGrid"
        Me.cbGrid.Size = New System.Drawing.Size(64, 17)
        Me.cbGrid.TabIndex = 14
        Me.cbGrid.Text = "Full Grid"
        Me.cbGrid.UseVisualStyleBackColor = True
        '
        'btnPlus
        '
        Me.btnPlus.Location = New System.Drawing.Point(6, 20)
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.Size = New System.Drawing.Size(51, 27)
        Me.btnPlus.TabIndex = 16
        Me.btnPlus.Text = "+"
        Me.btnPlus.UseVisualStyleBackColor = True
        '
        'btnMinus
        '
        Me.btnMinus.Location = New System.Drawing.Point(59, 20)
        Me.btnMinus.Name = "btnMinus"
        Me.btnMinus.Size = New System.Drawing.Size(51, 27)
        Me.btnMinus.TabIndex = 17
        Me.btnMinus.Text = "-"
        Me.btnMinus.UseVisualStyleBackColor = True
        '
        'btnFunction
        '
        Me.btnFunction.Location = New System.Drawing.Point(6, 53)
        Me.btnFunction.Name = "btnFunction"
        Me.btnFunction.Size = New System.Drawing.Size(105, 27)
        Me.btnFunction.TabIndex = 21
        Me.btnFunction.Text = "Generate "
        Me.btnFunction.UseVisualStyleBackColor = True
        '
        'cmbWave
        '
        Me.cmbWave.FormattingEnabled = True
        Me.cmbWave.Location = New System.Drawing.Point(6, 90)
        Me.cmbWave.Name = "cmbWave"
        Me.cmbWave.Size = New System.Drawing.Size(105, 21)
        Me.cmbWave.TabIndex = 2
        '
        'nudPeriod
        '
        Me.nudPeriod.Location = New System.Drawing.Point(80, 117)
        Me.nudPeriod.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPeriod.Name = "nudPeriod"
        Me.nudPeriod.Size = New System.Drawing.Size(31, 21)
        Me.nudPeriod.TabIndex = 2
        Me.nudPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudPeriod.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 119)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Nr Periods"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(6, 20)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(105, 27)
        Me.btnClear.TabIndex = 23
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'nudParametro_1
        '
        Me.nudParametro_1.Location = New System.Drawing.Point(63, 144)
        Me.nudParametro_1.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.nudParametro_1.Name = "nudParametro_1"
        Me.nudParametro_1.Size = New System.Drawing.Size(48, 21)
        Me.nudParametro_1.TabIndex = 24
        Me.nudParametro_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblParametro_1
        '
        Me.lblParametro_1.AutoSize = True
        Me.lblParametro_1.Location = New System.Drawing.Point(12, 146)
        Me.lblParametro_1.Name = "lblParametro_1"
        Me.lblParametro_1.Size = New System.Drawing.Size(32, 13)
        Me.lblParametro_1.TabIndex = 2
        Me.lblParametro_1.Text = "par 1"
        '
        'panelWaveForm
        '
        Me.panelWaveForm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelWaveForm.AutoScroll = True
        Me.panelWaveForm.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.panelWaveForm.Controls.Add(Me.PanelData1)
        Me.panelWaveForm.Location = New System.Drawing.Point(152, 12)
        Me.panelWaveForm.Name = "panelWaveForm"
        Me.panelWaveForm.Size = New System.Drawing.Size(512, 512)
        Me.panelWaveForm.TabIndex = 25
        '
        'PanelData1
        '
        Me.PanelData1.BackColor = System.Drawing.SystemColors.Control
        Me.PanelData1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelData1.Location = New System.Drawing.Point(0, 0)
        Me.PanelData1.Name = "PanelData1"
        Me.PanelData1.Size = New System.Drawing.Size(512, 512)
        Me.PanelData1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.nudParametro_2)
        Me.GroupBox1.Controls.Add(Me.lblParametro_2)
        Me.GroupBox1.Controls.Add(Me.nudParametro_1)
        Me.GroupBox1.Controls.Add(Me.lblParametro_1)
        Me.GroupBox1.Controls.Add(Me.nudPeriod)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnClear)
        Me.GroupBox1.Controls.Add(Me.cmbWave)
        Me.GroupBox1.Controls.Add(Me.btnFunction)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 312)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(119, 213)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Waveform"
        '
        'nudParametro_2
        '
        Me.nudParametro_2.Location = New System.Drawing.Point(63, 171)
        Me.nudParametro_2.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.nudParametro_2.Name = "nudParametro_2"
        Me.nudParametro_2.Size = New System.Drawing.Size(48, 21)
        Me.nudParametro_2.TabIndex = 26
        Me.nudParametro_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblParametro_2
        '
        Me.lblParametro_2.AutoSize = True
        Me.lblParametro_2.Location = New System.Drawing.Point(12, 173)
        Me.lblParametro_2.Name = "lblParametro_2"
        Me.lblParametro_2.Size = New System.Drawing.Size(32, 13)
        Me.lblParametro_2.TabIndex = 25
        Me.lblParametro_2.Text = "par 2"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(676, 24)
        Me.MenuStrip1.TabIndex = 27
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExport, Me.mnuImport, Me.ToolStripSeparator1, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(110, 22)
        Me.mnuExport.Text = "Export"
        '
        'mnuImport
        '
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(110, 22)
        Me.mnuImport.Text = "Import"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(107, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(110, 22)
        Me.mnuExit.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserGuide, Me.ToolStripSeparator2, Me.mnuAbout})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'mnuUserGuide
        '
        Me.mnuUserGuide.Name = "mnuUserGuide"
        Me.mnuUserGuide.Size = New System.Drawing.Size(131, 22)
        Me.mnuUserGuide.Text = "User Guide"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(128, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(131, 22)
        Me.mnuAbout.Text = "About"
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDisconnect.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisconnect.Location = New System.Drawing.Point(71, 541)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(74, 21)
        Me.btnDisconnect.TabIndex = 28
        Me.btnDisconnect.Text = "Disconnect"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnTxTable)
        Me.GroupBox2.Controls.Add(Me.btnRxTable)
        Me.GroupBox2.Controls.Add(Me.lblTableNr)
        Me.GroupBox2.Controls.Add(Me.nudTableNr)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(119, 125)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Generator Table"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnPlus)
        Me.GroupBox3.Controls.Add(Me.btnMinus)
        Me.GroupBox3.Controls.Add(Me.cbGrid)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 158)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(119, 148)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Design"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(676, 564)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnDisconnect)
        Me.Controls.Add(Me.panelWaveForm)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(644, 602)
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Audio Generator"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.nudTableNr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudParametro_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelWaveForm.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudParametro_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssOnLine As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssEdit As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnRxTable As System.Windows.Forms.Button
    Friend WithEvents btnTxTable As System.Windows.Forms.Button
    Friend WithEvents nudTableNr As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTableNr As System.Windows.Forms.Label
    Friend WithEvents cbGrid As System.Windows.Forms.CheckBox
    Friend WithEvents btnPlus As System.Windows.Forms.Button
    Friend WithEvents btnMinus As System.Windows.Forms.Button
    Friend WithEvents btnFunction As System.Windows.Forms.Button
    Friend WithEvents cmbWave As System.Windows.Forms.ComboBox
    Friend WithEvents nudPeriod As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents nudParametro_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblParametro_1 As System.Windows.Forms.Label
    Friend WithEvents panelWaveForm As System.Windows.Forms.Panel
    Friend WithEvents PanelData1 As AudioGenerator.panelData
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents nudParametro_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblParametro_2 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem

End Class
