<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnFix = New System.Windows.Forms.Button()
        Me.lstInput = New System.Windows.Forms.ListBox()
        Me.lblSuffix = New System.Windows.Forms.Label()
        Me.txtSuffix = New System.Windows.Forms.TextBox()
        Me.chkPayroll = New System.Windows.Forms.CheckBox()
        Me.lstFixed = New System.Windows.Forms.ListBox()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.grpMode = New System.Windows.Forms.GroupBox()
        Me.rbtnTimer = New System.Windows.Forms.RadioButton()
        Me.rbtnLists = New System.Windows.Forms.RadioButton()
        Me.grpMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(71, 64)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(92, 28)
        Me.btnSelect.TabIndex = 0
        Me.btnSelect.Text = "Select Files"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.AddExtension = False
        Me.OpenFileDialog1.DefaultExt = "IIF"
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnFix
        '
        Me.btnFix.Location = New System.Drawing.Point(71, 98)
        Me.btnFix.Name = "btnFix"
        Me.btnFix.Size = New System.Drawing.Size(92, 28)
        Me.btnFix.TabIndex = 0
        Me.btnFix.Text = "Fix Files"
        Me.btnFix.UseVisualStyleBackColor = True
        '
        'lstInput
        '
        Me.lstInput.FormattingEnabled = True
        Me.lstInput.Location = New System.Drawing.Point(45, 138)
        Me.lstInput.Name = "lstInput"
        Me.lstInput.Size = New System.Drawing.Size(138, 147)
        Me.lstInput.TabIndex = 1
        '
        'lblSuffix
        '
        Me.lblSuffix.AutoSize = True
        Me.lblSuffix.Location = New System.Drawing.Point(214, 72)
        Me.lblSuffix.Name = "lblSuffix"
        Me.lblSuffix.Size = New System.Drawing.Size(33, 13)
        Me.lblSuffix.TabIndex = 2
        Me.lblSuffix.Text = "Suffix"
        '
        'txtSuffix
        '
        Me.txtSuffix.Location = New System.Drawing.Point(253, 69)
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Size = New System.Drawing.Size(100, 20)
        Me.txtSuffix.TabIndex = 3
        Me.txtSuffix.Text = "Fixed"
        '
        'chkPayroll
        '
        Me.chkPayroll.AutoSize = True
        Me.chkPayroll.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPayroll.Location = New System.Drawing.Point(217, 105)
        Me.chkPayroll.Name = "chkPayroll"
        Me.chkPayroll.Size = New System.Drawing.Size(80, 17)
        Me.chkPayroll.TabIndex = 4
        Me.chkPayroll.Text = "Payroll Item"
        Me.chkPayroll.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.chkPayroll.UseVisualStyleBackColor = True
        '
        'lstFixed
        '
        Me.lstFixed.FormattingEnabled = True
        Me.lstFixed.Location = New System.Drawing.Point(215, 138)
        Me.lstFixed.Name = "lstFixed"
        Me.lstFixed.Size = New System.Drawing.Size(138, 147)
        Me.lstFixed.TabIndex = 1
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Location = New System.Drawing.Point(137, 313)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(110, 13)
        Me.lblCompany.TabIndex = 5
        Me.lblCompany.Text = "Sample Software LLC"
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Location = New System.Drawing.Point(142, 337)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(95, 13)
        Me.lblURL.TabIndex = 5
        Me.lblURL.Text = "www.software.example"
        '
        'grpMode
        '
        Me.grpMode.Controls.Add(Me.rbtnLists)
        Me.grpMode.Controls.Add(Me.rbtnTimer)
        Me.grpMode.Location = New System.Drawing.Point(45, 11)
        Me.grpMode.Name = "grpMode"
        Me.grpMode.Size = New System.Drawing.Size(307, 43)
        Me.grpMode.TabIndex = 0
        Me.grpMode.TabStop = False
        Me.grpMode.Text = "Type of File"
        '
        'rbtnTimer
        '
        Me.rbtnTimer.AutoSize = True
        Me.rbtnTimer.Location = New System.Drawing.Point(66, 19)
        Me.rbtnTimer.Name = "rbtnTimer"
        Me.rbtnTimer.Size = New System.Drawing.Size(75, 17)
        Me.rbtnTimer.TabIndex = 0
        Me.rbtnTimer.TabStop = True
        Me.rbtnTimer.Text = "Timer Files"
        Me.rbtnTimer.UseVisualStyleBackColor = True
        '
        'rbtnLists
        '
        Me.rbtnLists.AutoSize = True
        Me.rbtnLists.Location = New System.Drawing.Point(172, 19)
        Me.rbtnLists.Name = "rbtnLists"
        Me.rbtnLists.Size = New System.Drawing.Size(83, 17)
        Me.rbtnLists.TabIndex = 0
        Me.rbtnLists.TabStop = True
        Me.rbtnLists.Text = "QB List Files"
        Me.rbtnLists.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 360)
        Me.Controls.Add(Me.grpMode)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.chkPayroll)
        Me.Controls.Add(Me.txtSuffix)
        Me.Controls.Add(Me.lblSuffix)
        Me.Controls.Add(Me.lstFixed)
        Me.Controls.Add(Me.lstInput)
        Me.Controls.Add(Me.btnFix)
        Me.Controls.Add(Me.btnSelect)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "QBTimerFixer"
        Me.grpMode.ResumeLayout(False)
        Me.grpMode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelect As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents btnFix As Button
    Friend WithEvents lstInput As ListBox
    Friend WithEvents lblSuffix As Label
    Friend WithEvents txtSuffix As TextBox
    Friend WithEvents chkPayroll As CheckBox
    Friend WithEvents lstFixed As ListBox
    Friend WithEvents lblCompany As Label
    Friend WithEvents lblURL As Label
    Friend WithEvents grpMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnLists As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnTimer As System.Windows.Forms.RadioButton
End Class
