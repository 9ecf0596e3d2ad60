Namespace ActiveXtender11
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVectors
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            Static Form_Terminate_Renamed_Called As Boolean
            If Not Form_Terminate_Renamed_Called Then
                Form_Terminate_Renamed()
                Form_Terminate_Renamed_Called = True
            End If
            If Not components Is Nothing Then
                components.Dispose()
            End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtTrace As System.Windows.Forms.TextBox
	Public WithEvents cboEntries As System.Windows.Forms.ComboBox
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents lblType As System.Windows.Forms.Label
	Public WithEvents lblAdjustFactor As System.Windows.Forms.Label
	Public WithEvents fgValues As System.Windows.Forms.DataGridView
	Public WithEvents cmdAppend As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
    Public WithEvents cmdResetArray As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVectors))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtTrace = New System.Windows.Forms.TextBox()
		Me.cboEntries = New System.Windows.Forms.ComboBox()
		Me.cmdExit = New System.Windows.Forms.Button()
		Me.SSTab1 = New System.Windows.Forms.TabControl()
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.lblType = New System.Windows.Forms.Label()
		Me.lblAdjustFactor = New System.Windows.Forms.Label()
		Me.fgValues = New System.Windows.Forms.DataGridView()
		Me.cmdAppend = New System.Windows.Forms.Button()
		Me.cmdRemove = New System.Windows.Forms.Button()
		Me.cmdResetArray = New System.Windows.Forms.Button()
		Me.Item = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.LowerBound = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.UpperBound = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Validation = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		CType(Me.fgValues, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txtTrace
		'
		Me.txtTrace.AcceptsReturn = True
		Me.txtTrace.BackColor = System.Drawing.SystemColors.Window
		Me.txtTrace.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTrace.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtTrace.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTrace.Location = New System.Drawing.Point(8, 384)
		Me.txtTrace.MaxLength = 0
		Me.txtTrace.Name = "txtTrace"
		Me.txtTrace.ReadOnly = True
		Me.txtTrace.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTrace.Size = New System.Drawing.Size(417, 20)
		Me.txtTrace.TabIndex = 7
		Me.txtTrace.TabStop = False
		Me.txtTrace.Text = "Text1"
		Me.txtTrace.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'cboEntries
		'
		Me.cboEntries.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cboEntries.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboEntries.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboEntries.ForeColor = System.Drawing.Color.Blue
		Me.cboEntries.Location = New System.Drawing.Point(376, 3)
		Me.cboEntries.Name = "cboEntries"
		Me.cboEntries.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboEntries.Size = New System.Drawing.Size(197, 22)
		Me.cboEntries.TabIndex = 6
		'
		'cmdExit
		'
		Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExit.Location = New System.Drawing.Point(464, 384)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExit.Size = New System.Drawing.Size(99, 21)
		Me.cmdExit.TabIndex = 5
		Me.cmdExit.Text = "&Exit"
		Me.cmdExit.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(_SSTab1_TabPage0)
		Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(577, 25)
		Me.SSTab1.Location = New System.Drawing.Point(0, 0)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(577, 375)
		Me.SSTab1.TabIndex = 2
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.lblType)
		Me._SSTab1_TabPage0.Controls.Add(Me.lblAdjustFactor)
		Me._SSTab1_TabPage0.Controls.Add(Me.fgValues)
		Me._SSTab1_TabPage0.Controls.Add(Me.cmdAppend)
		Me._SSTab1_TabPage0.Controls.Add(Me.cmdRemove)
		Me._SSTab1_TabPage0.Controls.Add(Me.cmdResetArray)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(569, 342)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Values"
		'
		'lblType
		'
		Me.lblType.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblType.Location = New System.Drawing.Point(16, 308)
		Me.lblType.Name = "lblType"
		Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblType.Size = New System.Drawing.Size(169, 21)
		Me.lblType.TabIndex = 8
		'
		'lblAdjustFactor
		'
		Me.lblAdjustFactor.BackColor = System.Drawing.SystemColors.Control
		Me.lblAdjustFactor.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAdjustFactor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAdjustFactor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAdjustFactor.Location = New System.Drawing.Point(24, 288)
		Me.lblAdjustFactor.Name = "lblAdjustFactor"
		Me.lblAdjustFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAdjustFactor.Size = New System.Drawing.Size(473, 17)
		Me.lblAdjustFactor.TabIndex = 9
		Me.lblAdjustFactor.Visible = False
		'
		'fgValues
		'
		Me.fgValues.AllowUserToAddRows = False
		Me.fgValues.AllowUserToDeleteRows = False
		Me.fgValues.AllowUserToResizeRows = False
		Me.fgValues.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.fgValues.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
		Me.fgValues.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Item, Me.LowerBound, Me.UpperBound, Me.Value, Me.Validation})
		Me.fgValues.Location = New System.Drawing.Point(16, 8)
		Me.fgValues.MultiSelect = False
		Me.fgValues.Name = "fgValues"
		Me.fgValues.RowHeadersVisible = False
		Me.fgValues.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.fgValues.Size = New System.Drawing.Size(545, 276)
		Me.fgValues.TabIndex = 1
		'
		'cmdAppend
		'
		Me.cmdAppend.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAppend.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAppend.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAppend.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAppend.Location = New System.Drawing.Point(216, 308)
		Me.cmdAppend.Name = "cmdAppend"
		Me.cmdAppend.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAppend.Size = New System.Drawing.Size(97, 25)
		Me.cmdAppend.TabIndex = 3
		Me.cmdAppend.Text = "&Append element"
		Me.cmdAppend.UseVisualStyleBackColor = False
		'
		'cmdRemove
		'
		Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemove.Location = New System.Drawing.Point(320, 308)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.Size = New System.Drawing.Size(97, 25)
		Me.cmdRemove.TabIndex = 4
		Me.cmdRemove.Text = "&Remove last"
		Me.cmdRemove.UseVisualStyleBackColor = False
		'
		'cmdResetArray
		'
		Me.cmdResetArray.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResetArray.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdResetArray.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResetArray.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdResetArray.Location = New System.Drawing.Point(464, 308)
		Me.cmdResetArray.Name = "cmdResetArray"
		Me.cmdResetArray.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdResetArray.Size = New System.Drawing.Size(97, 25)
		Me.cmdResetArray.TabIndex = 10
		Me.cmdResetArray.Text = "Reset Array"
		Me.cmdResetArray.UseVisualStyleBackColor = False
		'
		'Item
		'
		Me.Item.Frozen = True
		Me.Item.HeaderText = "Item"
		Me.Item.Name = "Item"
		Me.Item.ReadOnly = True
		'
		'LowerBound
		'
		Me.LowerBound.Frozen = True
		Me.LowerBound.HeaderText = "Lower bound"
		Me.LowerBound.Name = "LowerBound"
		Me.LowerBound.ReadOnly = True
		Me.LowerBound.Width = 90
		'
		'UpperBound
		'
		Me.UpperBound.Frozen = True
		Me.UpperBound.HeaderText = "Upper bound"
		Me.UpperBound.Name = "UpperBound"
		Me.UpperBound.ReadOnly = True
		Me.UpperBound.Width = 90
		'
		'Value
		'
		Me.Value.HeaderText = "Value"
		Me.Value.Name = "Value"
		'
		'Validation
		'
		Me.Validation.HeaderText = "Validation"
		Me.Validation.Name = "Validation"
		Me.Validation.Width = 150
		'
		'frmVectors
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(577, 415)
		Me.Controls.Add(Me.txtTrace)
		Me.Controls.Add(Me.cboEntries)
		Me.Controls.Add(Me.cmdExit)
		Me.Controls.Add(Me.SSTab1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmVectors"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Array values"
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		CType(Me.fgValues, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Item As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents LowerBound As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents UpperBound As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Validation As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region 
End Class
End Namespace
