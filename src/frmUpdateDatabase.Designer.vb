Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmUpdateDatabase
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateDatabase))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnShow = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lstDatabaseStart = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.RichTextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 20000
        '
        'btnShow
        '
        Me.btnShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow.Location = New System.Drawing.Point(297, 526)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(180, 31)
        Me.btnShow.TabIndex = 7
        Me.btnShow.Text = "&Show logfile"
        Me.btnShow.UseVisualStyleBackColor = True
        Me.btnShow.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.White
        Me.ProgressBar1.Location = New System.Drawing.Point(11, 499)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(466, 21)
        Me.ProgressBar1.TabIndex = 8
        '
        'lstDatabaseStart
        '
        Me.lstDatabaseStart.BackColor = System.Drawing.Color.White
        Me.lstDatabaseStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstDatabaseStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDatabaseStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDatabaseStart.HorizontalScrollbar = True
        Me.lstDatabaseStart.Location = New System.Drawing.Point(10, 35)
        Me.lstDatabaseStart.Name = "lstDatabaseStart"
        Me.lstDatabaseStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDatabaseStart.Size = New System.Drawing.Size(467, 457)
        Me.lstDatabaseStart.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(384, 23)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Databases to reformat:"
        '
        'txtResult
        '
        Me.txtResult.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtResult.Location = New System.Drawing.Point(10, 35)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(467, 457)
        Me.txtResult.TabIndex = 12
        Me.txtResult.Text = ""
        Me.txtResult.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(8, 530)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(283, 23)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Reformat is finnished !"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.Visible = False
        '
        'frmUpdateDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(487, 564)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstDatabaseStart)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnShow)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateDatabase"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Directory Database Compress / Back-up"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents btnShow As System.Windows.Forms.Button
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents lstDatabaseStart As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtResult As System.Windows.Forms.RichTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
#End Region
End Class
