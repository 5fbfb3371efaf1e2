Partial Class frmDataGrid

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar()
		Me.DataGrid1 = New System.Windows.Forms.DataGrid()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Button2 = New System.Windows.Forms.Button()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'StatusBar1
		'
		Me.StatusBar1.Location = New System.Drawing.Point(0, 295)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Size = New System.Drawing.Size(390, 22)
		Me.StatusBar1.TabIndex = 0
		'
		'DataGrid1
		'
		Me.DataGrid1.DataMember = ""
		Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.DataGrid1.Location = New System.Drawing.Point(16, 24)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.Size = New System.Drawing.Size(360, 216)
		Me.DataGrid1.TabIndex = 1
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(16, 256)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(104, 23)
		Me.Button1.TabIndex = 2
		Me.Button1.Text = "DataGridToExcel"
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(136, 256)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(104, 23)
		Me.Button2.TabIndex = 4
		Me.Button2.Text = "DataGridToArray"
		'
		'frmDataGrid
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(390, 317)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button2, Me.Button1, Me.DataGrid1, Me.StatusBar1})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.MaximizeBox = False
		Me.Name = "frmDataGrid"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "DataGrid to Excel Demo"
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
End Class
