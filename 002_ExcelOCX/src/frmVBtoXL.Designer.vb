Partial Public Class frmVBtoXL
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents FileListBox1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Friend WithEvents DriveListBox1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents DirListBox1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Button9 = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button10 = New System.Windows.Forms.Button
        Me.FileListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.DriveListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.Button11 = New System.Windows.Forms.Button
        Me.DirListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.Button22 = New System.Windows.Forms.Button
        Me.Button23 = New System.Windows.Forms.Button
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "This is a Label"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(24, 72)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "LabelToExcel"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(168, 16)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(112, 64)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.Text = "This is a TextBox" & ControlChars.CrLf & "with multiple" & ControlChars.CrLf & "lines of" & ControlChars.CrLf & "text."
        Me.TextBox1.WordWrap = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(24, 192)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "TextBoxToExcel"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(24, 224)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(128, 23)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "SingleLineTextToExcel"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(24, 256)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(128, 23)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "MultiLineTextToExcel"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(24, 328)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(128, 23)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "OneDArrayToExcel"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 391)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(608, 22)
        Me.StatusBar1.TabIndex = 7
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(24, 360)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(128, 23)
        Me.Button6.TabIndex = 8
        Me.Button6.Text = "TwoDArrayToExcel"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(152, 88)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(128, 23)
        Me.Button7.TabIndex = 9
        Me.Button7.Text = "ThreeDArrayToExcel"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(152, 120)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(128, 23)
        Me.Button8.TabIndex = 10
        Me.Button8.Text = "ComboBoxToExcel"
        '
        'ComboBox1
        '
        Me.ComboBox1.Items.AddRange(New Object() {"Frank", "Joe", "Sandy"})
        Me.ComboBox1.Location = New System.Drawing.Point(320, 112)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(120, 21)
        Me.ComboBox1.TabIndex = 11
        Me.ComboBox1.Text = "ComboBox1"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(152, 152)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(128, 23)
        Me.Button9.TabIndex = 12
        Me.Button9.Text = "ListBoxToExcel"
        '
        'ListBox1
        '
        Me.ListBox1.Items.AddRange(New Object() {"Apple", "Orange", "Mango", "Banana"})
        Me.ListBox1.Location = New System.Drawing.Point(456, 24)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ListBox1.Size = New System.Drawing.Size(120, 56)
        Me.ListBox1.TabIndex = 13
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(168, 192)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(128, 23)
        Me.Button10.TabIndex = 14
        Me.Button10.Text = "DriveListBoxToExcel"
        '
        'FileListBox1
        '
        Me.FileListBox1.Location = New System.Drawing.Point(456, 176)
        Me.FileListBox1.Name = "FileListBox1"
        Me.FileListBox1.Pattern = "*.*"
        Me.FileListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.FileListBox1.Size = New System.Drawing.Size(120, 95)
        Me.FileListBox1.TabIndex = 15
        '
        'DriveListBox1
        '
        Me.DriveListBox1.Location = New System.Drawing.Point(320, 144)
        Me.DriveListBox1.Name = "DriveListBox1"
        Me.DriveListBox1.Size = New System.Drawing.Size(121, 21)
        Me.DriveListBox1.TabIndex = 16
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(168, 224)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(128, 23)
        Me.Button11.TabIndex = 17
        Me.Button11.Text = "FileListBoxToExcel"
        '
        'DirListBox1
        '
        Me.DirListBox1.IntegralHeight = False
        Me.DirListBox1.Location = New System.Drawing.Point(320, 176)
        Me.DirListBox1.Name = "DirListBox1"
        Me.DirListBox1.TabIndex = 18
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(168, 256)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(128, 23)
        Me.Button12.TabIndex = 19
        Me.Button12.Text = "DirListBoxToExcel"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(168, 288)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(128, 23)
        Me.Button13.TabIndex = 20
        Me.Button13.Text = "AutoFillCells"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(168, 320)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(128, 23)
        Me.Button14.TabIndex = 21
        Me.Button14.Text = "TextFileToExcel"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(168, 352)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(128, 23)
        Me.Button15.TabIndex = 22
        Me.Button15.Text = "Move text file to Excel"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(328, 288)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(128, 23)
        Me.Button16.TabIndex = 23
        Me.Button16.Text = "ClipboardTextToExcel"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(328, 352)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(128, 23)
        Me.Button17.TabIndex = 24
        Me.Button17.Text = "TextBoxToOneDArray"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(16, 40)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(128, 23)
        Me.LinkLabel1.TabIndex = 25
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Visit GardeVel Software"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(16, 104)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(112, 23)
        Me.Button18.TabIndex = 26
        Me.Button18.Text = "LinkLabelToExcel"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(24, 136)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(112, 23)
        Me.Button19.TabIndex = 27
        Me.Button19.Text = "InsertHyperlink"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(24, 160)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(112, 23)
        Me.Button20.TabIndex = 28
        Me.Button20.Text = "InsertHyperlinks"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(24, 288)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(128, 23)
        Me.Button21.TabIndex = 29
        Me.Button21.Text = "ArrayToExcel"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(328, 320)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(128, 23)
        Me.Button22.TabIndex = 30
        Me.Button22.Text = "ClipboardToExcel"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(472, 288)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(96, 23)
        Me.Button23.TabIndex = 31
        Me.Button23.Text = "XMLFileToExcel"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Items.AddRange(New Object() {"Apple", "Orange", "Mango", "Banana"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(456, 96)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(120, 64)
        Me.CheckedListBox1.TabIndex = 32
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(320, 16)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox1.Size = New System.Drawing.Size(112, 64)
        Me.RichTextBox1.TabIndex = 33
        Me.RichTextBox1.Text = "This is a RichTextBox" & ControlChars.Lf & "with multiple" & ControlChars.Lf & "lines of" & ControlChars.Lf & "text."
        '
        'frmVBtoXL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(608, 413)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RichTextBox1, Me.CheckedListBox1, Me.Button23, Me.Button22, Me.Button21, Me.Button20, Me.Button19, Me.Button18, Me.LinkLabel1, Me.Button17, Me.Button16, Me.Button15, Me.Button14, Me.Button13, Me.Button12, Me.DirListBox1, Me.Button11, Me.DriveListBox1, Me.FileListBox1, Me.Button10, Me.ListBox1, Me.Button9, Me.ComboBox1, Me.Button8, Me.Button7, Me.Button6, Me.StatusBar1, Me.Button5, Me.Button4, Me.Button3, Me.Button2, Me.TextBox1, Me.Button1, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "frmVBtoXL"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Common Controls Demo - .NET control data to Excel"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
