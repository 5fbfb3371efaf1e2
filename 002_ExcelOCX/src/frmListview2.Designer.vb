Partial Class frmListview2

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
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button16 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar()
		Me.ListView1 = New System.Windows.Forms.ListView()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Button16 = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'StatusBar1
		'
		Me.StatusBar1.Location = New System.Drawing.Point(0, 231)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Size = New System.Drawing.Size(390, 22)
		Me.StatusBar1.TabIndex = 0
		'
		'ListView1
		'
		Me.ListView1.Location = New System.Drawing.Point(16, 16)
		Me.ListView1.Name = "ListView1"
		Me.ListView1.Size = New System.Drawing.Size(360, 152)
		Me.ListView1.TabIndex = 1
		Me.ListView1.View = System.Windows.Forms.View.Details
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(160, 192)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(128, 23)
		Me.Button1.TabIndex = 27
		Me.Button1.Text = "TwoDArrayToListView"
		'
		'Button16
		'
		Me.Button16.Location = New System.Drawing.Point(16, 192)
		Me.Button16.Name = "Button16"
		Me.Button16.Size = New System.Drawing.Size(128, 23)
		Me.Button16.TabIndex = 26
		Me.Button16.Text = "ExcelToListView"
		'
		'frmListview2
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(390, 253)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.Button16, Me.ListView1, Me.StatusBar1})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.MaximizeBox = False
		Me.Name = "frmListview2"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Excel to ListView Demo"
		Me.ResumeLayout(False)

	End Sub
End Class
