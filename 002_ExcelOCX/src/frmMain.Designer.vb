Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpVBtoXL As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents grpXLtoVB As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents grpMisc As System.Windows.Forms.GroupBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpVBtoXL = New System.Windows.Forms.GroupBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.grpXLtoVB = New System.Windows.Forms.GroupBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.grpMisc = New System.Windows.Forms.GroupBox()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.grpVBtoXL.SuspendLayout()
        Me.grpXLtoVB.SuspendLayout()
        Me.grpMisc.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpVBtoXL
        '
        Me.grpVBtoXL.Controls.Add(Me.Button8)
        Me.grpVBtoXL.Controls.Add(Me.Button6)
        Me.grpVBtoXL.Controls.Add(Me.Button5)
        Me.grpVBtoXL.Controls.Add(Me.Button3)
        Me.grpVBtoXL.Controls.Add(Me.Button2)
        Me.grpVBtoXL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpVBtoXL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpVBtoXL.Location = New System.Drawing.Point(16, 16)
        Me.grpVBtoXL.Name = "grpVBtoXL"
        Me.grpVBtoXL.Size = New System.Drawing.Size(352, 128)
        Me.grpVBtoXL.TabIndex = 0
        Me.grpVBtoXL.TabStop = False
        Me.grpVBtoXL.Text = "Move VB data to Excel"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(144, 56)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(104, 24)
        Me.Button8.TabIndex = 4
        Me.Button8.Text = "Database Data"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(24, 88)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "TreeView Control"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(144, 24)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 24)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "DataGrid Control"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(24, 56)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "ListView Control"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(24, 24)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "Common Controls"
        '
        'grpXLtoVB
        '
        Me.grpXLtoVB.Controls.Add(Me.Button9)
        Me.grpXLtoVB.Controls.Add(Me.Button7)
        Me.grpXLtoVB.Controls.Add(Me.Button4)
        Me.grpXLtoVB.Controls.Add(Me.Button1)
        Me.grpXLtoVB.Controls.Add(Me.Button11)
        Me.grpXLtoVB.Location = New System.Drawing.Point(16, 160)
        Me.grpXLtoVB.Name = "grpXLtoVB"
        Me.grpXLtoVB.Size = New System.Drawing.Size(352, 128)
        Me.grpXLtoVB.TabIndex = 1
        Me.grpXLtoVB.TabStop = False
        Me.grpXLtoVB.Text = "Move Excel data to VB"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(152, 56)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(104, 24)
        Me.Button9.TabIndex = 4
        Me.Button9.Text = "Database Data"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(24, 88)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(112, 24)
        Me.Button7.TabIndex = 2
        Me.Button7.Text = "TreeView Control"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(24, 56)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 24)
        Me.Button4.TabIndex = 1
        Me.Button4.Text = "ListView Control"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(24, 24)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Common Controls"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(152, 24)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(104, 24)
        Me.Button11.TabIndex = 3
        Me.Button11.Text = "DataGrid Control"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(160, 104)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(144, 24)
        Me.Button10.TabIndex = 0
        Me.Button10.Text = "InsertRecordInExcelTable"
        '
        'grpMisc
        '
        Me.grpMisc.Controls.Add(Me.Button23)
        Me.grpMisc.Controls.Add(Me.Button22)
        Me.grpMisc.Controls.Add(Me.Button21)
        Me.grpMisc.Controls.Add(Me.Button20)
        Me.grpMisc.Controls.Add(Me.Button18)
        Me.grpMisc.Controls.Add(Me.Button17)
        Me.grpMisc.Controls.Add(Me.Button16)
        Me.grpMisc.Controls.Add(Me.Button15)
        Me.grpMisc.Controls.Add(Me.Button14)
        Me.grpMisc.Controls.Add(Me.Button13)
        Me.grpMisc.Controls.Add(Me.Button12)
        Me.grpMisc.Location = New System.Drawing.Point(16, 304)
        Me.grpMisc.Name = "grpMisc"
        Me.grpMisc.Size = New System.Drawing.Size(352, 224)
        Me.grpMisc.TabIndex = 5
        Me.grpMisc.TabStop = False
        Me.grpMisc.Text = "Miscellaneous Demonstrations"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(24, 88)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(304, 24)
        Me.Button22.TabIndex = 2
        Me.Button22.Text = "Create a report with highlighted min and max values"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(24, 56)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(152, 24)
        Me.Button21.TabIndex = 1
        Me.Button21.Text = "Create a report (example 2)"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(128, 24)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(200, 24)
        Me.Button20.TabIndex = 6
        Me.Button20.Text = "Create a report with groups, subtotals"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(24, 184)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(200, 24)
        Me.Button18.TabIndex = 5
        Me.Button18.Text = "Create tables in MS Word document"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(144, 152)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(192, 24)
        Me.Button17.TabIndex = 9
        Me.Button17.Text = "Create a pivot table from database"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(24, 152)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(112, 24)
        Me.Button16.TabIndex = 4
        Me.Button16.Text = "Create a pivot table"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(176, 56)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(152, 24)
        Me.Button15.TabIndex = 7
        Me.Button15.Text = "Create an interactive report"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(24, 120)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(112, 24)
        Me.Button14.TabIndex = 3
        Me.Button14.Text = "Worksheet Iteration"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(24, 24)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(96, 24)
        Me.Button13.TabIndex = 0
        Me.Button13.Text = "Misc. Functions"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(176, 120)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(104, 24)
        Me.Button12.TabIndex = 8
        Me.Button12.Text = "Create Workbook"
        '
        'Button19
        '
        Me.Button19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button19.ForeColor = System.Drawing.Color.DarkRed
        Me.Button19.Location = New System.Drawing.Point(16, 534)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(352, 65)
        Me.Button19.TabIndex = 1
        Me.Button19.Text = "Visit Fabrikam Software to download other great software including Excel API .NET, a" & _
        " .NET component for reading/writing Excel files without Excel"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(233, 185)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(102, 22)
        Me.Button23.TabIndex = 10
        Me.Button23.Text = "Create HTML"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(382, 611)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.grpMisc)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.grpVBtoXL)
        Me.Controls.Add(Me.grpXLtoVB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel Class .NET Demo"
        Me.grpVBtoXL.ResumeLayout(False)
        Me.grpXLtoVB.ResumeLayout(False)
        Me.grpMisc.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
