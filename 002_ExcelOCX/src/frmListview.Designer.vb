Partial Class frmListview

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
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
	Friend WithEvents Button16 As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ListView1 = New System.Windows.Forms.ListView()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar()
		Me.Button16 = New System.Windows.Forms.Button()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'ListView1
		'
		Me.ListView1.Location = New System.Drawing.Point(16, 16)
		Me.ListView1.Name = "ListView1"
		Me.ListView1.Size = New System.Drawing.Size(360, 152)
		Me.ListView1.TabIndex = 0
		Me.ListView1.View = System.Windows.Forms.View.Details
		'
		'StatusBar1
		'
		Me.StatusBar1.Location = New System.Drawing.Point(0, 223)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Size = New System.Drawing.Size(392, 22)
		Me.StatusBar1.TabIndex = 1
		'
		'Button16
		'
		Me.Button16.Location = New System.Drawing.Point(16, 184)
		Me.Button16.Name = "Button16"
		Me.Button16.Size = New System.Drawing.Size(128, 23)
		Me.Button16.TabIndex = 24
		Me.Button16.Text = "ListViewToExcel"
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(160, 184)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(128, 23)
		Me.Button1.TabIndex = 25
		Me.Button1.Text = "ListViewToArray"
		'
		'frmListview
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(392, 245)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.Button16, Me.StatusBar1, Me.ListView1})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.MaximizeBox = False
		Me.Name = "frmListview"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "ListView to Excel Demo"
		Me.ResumeLayout(False)

	End Sub
End Class
