Partial Class frmMisc
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.Button22 = New System.Windows.Forms.Button
        Me.Button23 = New System.Windows.Forms.Button
        Me.Button24 = New System.Windows.Forms.Button
        Me.Button25 = New System.Windows.Forms.Button
        Me.Button26 = New System.Windows.Forms.Button
        Me.Button27 = New System.Windows.Forms.Button
        Me.Button28 = New System.Windows.Forms.Button
        Me.Button29 = New System.Windows.Forms.Button
        Me.Button30 = New System.Windows.Forms.Button
        Me.Button31 = New System.Windows.Forms.Button
        Me.Button32 = New System.Windows.Forms.Button
        Me.Button33 = New System.Windows.Forms.Button
        Me.Button34 = New System.Windows.Forms.Button
        Me.Button35 = New System.Windows.Forms.Button
        Me.Button36 = New System.Windows.Forms.Button
        Me.Button37 = New System.Windows.Forms.Button
        Me.Button38 = New System.Windows.Forms.Button
        Me.Button39 = New System.Windows.Forms.Button
        Me.Button40 = New System.Windows.Forms.Button
        Me.Button41 = New System.Windows.Forms.Button
        Me.Button42 = New System.Windows.Forms.Button
        Me.Button43 = New System.Windows.Forms.Button
        Me.Button44 = New System.Windows.Forms.Button
        Me.Button45 = New System.Windows.Forms.Button
        Me.Button46 = New System.Windows.Forms.Button
        Me.Button47 = New System.Windows.Forms.Button
        Me.Button48 = New System.Windows.Forms.Button
        Me.Button49 = New System.Windows.Forms.Button
        Me.Button50 = New System.Windows.Forms.Button
        Me.Button51 = New System.Windows.Forms.Button
        Me.Button52 = New System.Windows.Forms.Button
        Me.Button53 = New System.Windows.Forms.Button
        Me.Button54 = New System.Windows.Forms.Button
        Me.Button55 = New System.Windows.Forms.Button
        Me.Button56 = New System.Windows.Forms.Button
        Me.Button57 = New System.Windows.Forms.Button
        Me.Button58 = New System.Windows.Forms.Button
        Me.Button59 = New System.Windows.Forms.Button
        Me.Button60 = New System.Windows.Forms.Button
        Me.Button61 = New System.Windows.Forms.Button
        Me.Button62 = New System.Windows.Forms.Button
        Me.Button63 = New System.Windows.Forms.Button
        Me.Button64 = New System.Windows.Forms.Button
        Me.Button65 = New System.Windows.Forms.Button
        Me.Button66 = New System.Windows.Forms.Button
        Me.Button67 = New System.Windows.Forms.Button
        Me.Button68 = New System.Windows.Forms.Button
        Me.Button69 = New System.Windows.Forms.Button
        Me.Button70 = New System.Windows.Forms.Button
        Me.Button71 = New System.Windows.Forms.Button
        Me.Button72 = New System.Windows.Forms.Button
        Me.Button73 = New System.Windows.Forms.Button
        Me.Button74 = New System.Windows.Forms.Button
        Me.Button75 = New System.Windows.Forms.Button
        Me.Button76 = New System.Windows.Forms.Button
        Me.Button77 = New System.Windows.Forms.Button
        Me.Button78 = New System.Windows.Forms.Button
        Me.Button79 = New System.Windows.Forms.Button
        Me.Button80 = New System.Windows.Forms.Button
        Me.Button81 = New System.Windows.Forms.Button
        Me.Button82 = New System.Windows.Forms.Button
        Me.Button83 = New System.Windows.Forms.Button
        Me.Button84 = New System.Windows.Forms.Button
        Me.Button85 = New System.Windows.Forms.Button
        Me.Button86 = New System.Windows.Forms.Button
        Me.Button87 = New System.Windows.Forms.Button
        Me.Button88 = New System.Windows.Forms.Button
        Me.Button89 = New System.Windows.Forms.Button
        Me.Button90 = New System.Windows.Forms.Button
        Me.Button91 = New System.Windows.Forms.Button
        Me.Button92 = New System.Windows.Forms.Button
        Me.Button93 = New System.Windows.Forms.Button
        Me.Button94 = New System.Windows.Forms.Button
        Me.Button95 = New System.Windows.Forms.Button
        Me.Button96 = New System.Windows.Forms.Button
        Me.Button97 = New System.Windows.Forms.Button
        Me.Button98 = New System.Windows.Forms.Button
        Me.Button99 = New System.Windows.Forms.Button
        Me.Button100 = New System.Windows.Forms.Button
        Me.Button101 = New System.Windows.Forms.Button
        Me.Button102 = New System.Windows.Forms.Button
        Me.Button103 = New System.Windows.Forms.Button
        Me.Button104 = New System.Windows.Forms.Button
        Me.Button105 = New System.Windows.Forms.Button
        Me.Button106 = New System.Windows.Forms.Button
        Me.Button107 = New System.Windows.Forms.Button
        Me.Button108 = New System.Windows.Forms.Button
        Me.Button109 = New System.Windows.Forms.Button
        Me.Button110 = New System.Windows.Forms.Button
        Me.Button111 = New System.Windows.Forms.Button
        Me.Button112 = New System.Windows.Forms.Button
        Me.Button113 = New System.Windows.Forms.Button
        Me.Button114 = New System.Windows.Forms.Button
        Me.Button115 = New System.Windows.Forms.Button
        Me.Button116 = New System.Windows.Forms.Button
        Me.Button117 = New System.Windows.Forms.Button
        Me.Button118 = New System.Windows.Forms.Button
        Me.Button119 = New System.Windows.Forms.Button
        Me.Button120 = New System.Windows.Forms.Button
        Me.Button121 = New System.Windows.Forms.Button
        Me.Button122 = New System.Windows.Forms.Button
        Me.Button123 = New System.Windows.Forms.Button
        Me.Button124 = New System.Windows.Forms.Button
        Me.Button125 = New System.Windows.Forms.Button
        Me.Button126 = New System.Windows.Forms.Button
        Me.Button127 = New System.Windows.Forms.Button
        Me.Button128 = New System.Windows.Forms.Button
        Me.Button129 = New System.Windows.Forms.Button
        Me.Button130 = New System.Windows.Forms.Button
        Me.Button131 = New System.Windows.Forms.Button
        Me.Button132 = New System.Windows.Forms.Button
        Me.Button133 = New System.Windows.Forms.Button
        Me.Button134 = New System.Windows.Forms.Button
        Me.Button135 = New System.Windows.Forms.Button
        Me.Button136 = New System.Windows.Forms.Button
        Me.Button137 = New System.Windows.Forms.Button
        Me.Button138 = New System.Windows.Forms.Button
        Me.Button139 = New System.Windows.Forms.Button
        Me.Button140 = New System.Windows.Forms.Button
        Me.Button141 = New System.Windows.Forms.Button
        Me.Button142 = New System.Windows.Forms.Button
        Me.Button143 = New System.Windows.Forms.Button
        Me.Button144 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(24, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "DictionaryToArray"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(512, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "DictionaryToExcel"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 677)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(686, 22)
        Me.StatusBar1.TabIndex = 2
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(480, 40)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 23)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "ExcelToCollection"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(472, 64)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 23)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "ExcelToDictionary"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(24, 112)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(144, 23)
        Me.Button5.TabIndex = 5
        Me.Button5.Text = "FindInRangeAndHighlight"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(176, 112)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(144, 23)
        Me.Button6.TabIndex = 6
        Me.Button6.Text = "FindInRangeAndReplace"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(328, 112)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(168, 23)
        Me.Button7.TabIndex = 7
        Me.Button7.Text = "FindInWorksheetAndHighlight"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(24, 136)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(168, 23)
        Me.Button8.TabIndex = 8
        Me.Button8.Text = "FindInWorksheetAndReplace"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(24, 232)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(80, 23)
        Me.Button9.TabIndex = 9
        Me.Button9.Text = "FreezePanes"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(112, 232)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(96, 23)
        Me.Button10.TabIndex = 10
        Me.Button10.Text = "UnfreezePanes"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(136, 16)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(96, 23)
        Me.Button11.TabIndex = 11
        Me.Button11.Text = "XMLFileToArray"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(24, 40)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(96, 23)
        Me.Button12.TabIndex = 12
        Me.Button12.Text = "IsExcelUp"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(24, 64)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(104, 23)
        Me.Button13.TabIndex = 13
        Me.Button13.Text = "CollectionToExcel"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(24, 88)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(104, 23)
        Me.Button14.TabIndex = 14
        Me.Button14.Text = "TextFileToArray"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(488, 88)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(128, 23)
        Me.Button15.TabIndex = 15
        Me.Button15.Text = "OneDArrayToTextFile"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(568, 136)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(72, 23)
        Me.Button16.TabIndex = 16
        Me.Button16.Text = "CopyRange"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(296, 160)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(168, 23)
        Me.Button17.TabIndex = 17
        Me.Button17.Text = "ADODatabaseTableToTextFile"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(472, 160)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(168, 23)
        Me.Button18.TabIndex = 18
        Me.Button18.Text = "ADORecordsetToTextFile"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(24, 208)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(168, 23)
        Me.Button19.TabIndex = 19
        Me.Button19.Text = "TwoDArrayToTextFile"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(216, 232)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(72, 23)
        Me.Button20.TabIndex = 20
        Me.Button20.Text = "SortRange"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(240, 16)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(80, 23)
        Me.Button21.TabIndex = 21
        Me.Button21.Text = "MoveRange"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(128, 40)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(80, 23)
        Me.Button22.TabIndex = 22
        Me.Button22.Text = "SetFont"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(136, 64)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(80, 23)
        Me.Button23.TabIndex = 23
        Me.Button23.Text = "SetFontColor"
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(136, 88)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(80, 23)
        Me.Button24.TabIndex = 24
        Me.Button24.Text = "SetBorders"
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(288, 136)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(64, 23)
        Me.Button25.TabIndex = 25
        Me.Button25.Text = "SetBorder"
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(24, 160)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(56, 23)
        Me.Button26.TabIndex = 26
        Me.Button26.Text = "SetColor"
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(88, 160)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(80, 23)
        Me.Button27.TabIndex = 27
        Me.Button27.Text = "SetFontSize"
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(328, 16)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(88, 23)
        Me.Button28.TabIndex = 28
        Me.Button28.Text = "SetCalculation"
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(216, 40)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(72, 23)
        Me.Button29.TabIndex = 29
        Me.Button29.Text = "ClearCells"
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(224, 64)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(88, 23)
        Me.Button30.TabIndex = 30
        Me.Button30.Text = "AddWorksheet"
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(224, 88)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(64, 23)
        Me.Button31.TabIndex = 31
        Me.Button31.Text = "InsertRow"
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(296, 88)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(80, 23)
        Me.Button32.TabIndex = 32
        Me.Button32.Text = "InsertColumn"
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(360, 136)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(112, 23)
        Me.Button33.TabIndex = 33
        Me.Button33.Text = "ActivateWorksheet"
        '
        'Button34
        '
        Me.Button34.Location = New System.Drawing.Point(176, 160)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(112, 23)
        Me.Button34.TabIndex = 34
        Me.Button34.Text = "ActivateWorkbook"
        '
        'Button35
        '
        Me.Button35.Location = New System.Drawing.Point(24, 184)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(112, 23)
        Me.Button35.TabIndex = 35
        Me.Button35.Text = "CalculateWorkbook"
        '
        'Button36
        '
        Me.Button36.Location = New System.Drawing.Point(400, 184)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(120, 23)
        Me.Button36.TabIndex = 36
        Me.Button36.Text = "CalculateWorksheet"
        '
        'Button37
        '
        Me.Button37.Location = New System.Drawing.Point(528, 184)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(88, 23)
        Me.Button37.TabIndex = 37
        Me.Button37.Text = "IsEmptyRange"
        '
        'Button38
        '
        Me.Button38.Location = New System.Drawing.Point(24, 256)
        Me.Button38.Name = "Button38"
        Me.Button38.Size = New System.Drawing.Size(96, 23)
        Me.Button38.TabIndex = 38
        Me.Button38.Text = "SetCellFormats"
        '
        'Button39
        '
        Me.Button39.Location = New System.Drawing.Point(24, 280)
        Me.Button39.Name = "Button39"
        Me.Button39.Size = New System.Drawing.Size(144, 23)
        Me.Button39.TabIndex = 39
        Me.Button39.Text = "RunWorkbookAutoMacro"
        '
        'Button40
        '
        Me.Button40.Location = New System.Drawing.Point(424, 16)
        Me.Button40.Name = "Button40"
        Me.Button40.Size = New System.Drawing.Size(80, 23)
        Me.Button40.TabIndex = 40
        Me.Button40.Text = "DeleteRange"
        '
        'Button41
        '
        Me.Button41.Location = New System.Drawing.Point(296, 232)
        Me.Button41.Name = "Button41"
        Me.Button41.Size = New System.Drawing.Size(80, 23)
        Me.Button41.TabIndex = 41
        Me.Button41.Text = "SetFontStyle"
        '
        'Button42
        '
        Me.Button42.Location = New System.Drawing.Point(488, 232)
        Me.Button42.Name = "Button42"
        Me.Button42.Size = New System.Drawing.Size(72, 23)
        Me.Button42.TabIndex = 42
        Me.Button42.Text = "SetPattern"
        '
        'Button43
        '
        Me.Button43.Location = New System.Drawing.Point(384, 232)
        Me.Button43.Name = "Button43"
        Me.Button43.Size = New System.Drawing.Size(96, 23)
        Me.Button43.TabIndex = 43
        Me.Button43.Text = "SetFontSpecial"
        '
        'Button44
        '
        Me.Button44.Location = New System.Drawing.Point(128, 256)
        Me.Button44.Name = "Button44"
        Me.Button44.Size = New System.Drawing.Size(104, 23)
        Me.Button44.TabIndex = 44
        Me.Button44.Text = "SetFontUnderline"
        '
        'Button45
        '
        Me.Button45.Location = New System.Drawing.Point(240, 256)
        Me.Button45.Name = "Button45"
        Me.Button45.Size = New System.Drawing.Size(104, 23)
        Me.Button45.TabIndex = 45
        Me.Button45.Text = "SetTextHorizontal"
        '
        'Button46
        '
        Me.Button46.Location = New System.Drawing.Point(352, 256)
        Me.Button46.Name = "Button46"
        Me.Button46.Size = New System.Drawing.Size(96, 23)
        Me.Button46.TabIndex = 46
        Me.Button46.Text = "SetTextVertical"
        '
        'Button47
        '
        Me.Button47.Location = New System.Drawing.Point(456, 256)
        Me.Button47.Name = "Button47"
        Me.Button47.Size = New System.Drawing.Size(104, 23)
        Me.Button47.TabIndex = 47
        Me.Button47.Text = "SetColumnWidth"
        '
        'Button48
        '
        Me.Button48.Location = New System.Drawing.Point(568, 256)
        Me.Button48.Name = "Button48"
        Me.Button48.Size = New System.Drawing.Size(88, 23)
        Me.Button48.TabIndex = 48
        Me.Button48.Text = "SetRowHeight"
        '
        'Button49
        '
        Me.Button49.Location = New System.Drawing.Point(176, 280)
        Me.Button49.Name = "Button49"
        Me.Button49.Size = New System.Drawing.Size(72, 23)
        Me.Button49.TabIndex = 49
        Me.Button49.Text = "LockRange"
        '
        'Button50
        '
        Me.Button50.Location = New System.Drawing.Point(248, 280)
        Me.Button50.Name = "Button50"
        Me.Button50.Size = New System.Drawing.Size(80, 23)
        Me.Button50.TabIndex = 50
        Me.Button50.Text = "UnlockRange"
        '
        'Button51
        '
        Me.Button51.Location = New System.Drawing.Point(320, 64)
        Me.Button51.Name = "Button51"
        Me.Button51.Size = New System.Drawing.Size(64, 23)
        Me.Button51.TabIndex = 51
        Me.Button51.Text = "HideRow"
        '
        'Button52
        '
        Me.Button52.Location = New System.Drawing.Point(392, 64)
        Me.Button52.Name = "Button52"
        Me.Button52.Size = New System.Drawing.Size(72, 23)
        Me.Button52.TabIndex = 52
        Me.Button52.Text = "UnhideRow"
        '
        'Button53
        '
        Me.Button53.Location = New System.Drawing.Point(296, 40)
        Me.Button53.Name = "Button53"
        Me.Button53.Size = New System.Drawing.Size(80, 23)
        Me.Button53.TabIndex = 53
        Me.Button53.Text = "HideColumn"
        '
        'Button54
        '
        Me.Button54.Location = New System.Drawing.Point(384, 40)
        Me.Button54.Name = "Button54"
        Me.Button54.Size = New System.Drawing.Size(88, 23)
        Me.Button54.TabIndex = 54
        Me.Button54.Text = "UnhideColumn"
        '
        'Button55
        '
        Me.Button55.Location = New System.Drawing.Point(384, 88)
        Me.Button55.Name = "Button55"
        Me.Button55.Size = New System.Drawing.Size(96, 23)
        Me.Button55.TabIndex = 55
        Me.Button55.Text = "ZoomWorksheet"
        '
        'Button56
        '
        Me.Button56.Location = New System.Drawing.Point(336, 280)
        Me.Button56.Name = "Button56"
        Me.Button56.Size = New System.Drawing.Size(104, 23)
        Me.Button56.TabIndex = 56
        Me.Button56.Text = "ProtectWorksheet"
        '
        'Button57
        '
        Me.Button57.Location = New System.Drawing.Point(448, 280)
        Me.Button57.Name = "Button57"
        Me.Button57.Size = New System.Drawing.Size(120, 23)
        Me.Button57.TabIndex = 57
        Me.Button57.Text = "UnprotectWorksheet"
        '
        'Button58
        '
        Me.Button58.Location = New System.Drawing.Point(480, 136)
        Me.Button58.Name = "Button58"
        Me.Button58.Size = New System.Drawing.Size(80, 23)
        Me.Button58.TabIndex = 58
        Me.Button58.Text = "SetPrintArea"
        '
        'Button59
        '
        Me.Button59.Location = New System.Drawing.Point(144, 184)
        Me.Button59.Name = "Button59"
        Me.Button59.Size = New System.Drawing.Size(112, 23)
        Me.Button59.TabIndex = 59
        Me.Button59.Text = "SetRowPageBreak"
        '
        'Button60
        '
        Me.Button60.Location = New System.Drawing.Point(264, 184)
        Me.Button60.Name = "Button60"
        Me.Button60.Size = New System.Drawing.Size(128, 23)
        Me.Button60.TabIndex = 60
        Me.Button60.Text = "SetColumnPageBreak"
        '
        'Button61
        '
        Me.Button61.Location = New System.Drawing.Point(200, 208)
        Me.Button61.Name = "Button61"
        Me.Button61.Size = New System.Drawing.Size(128, 23)
        Me.Button61.TabIndex = 61
        Me.Button61.Text = "PrintPreviewWorkbook"
        '
        'Button62
        '
        Me.Button62.Location = New System.Drawing.Point(336, 208)
        Me.Button62.Name = "Button62"
        Me.Button62.Size = New System.Drawing.Size(136, 23)
        Me.Button62.TabIndex = 62
        Me.Button62.Text = "PrintPreviewWorksheet"
        '
        'Button63
        '
        Me.Button63.Location = New System.Drawing.Point(480, 208)
        Me.Button63.Name = "Button63"
        Me.Button63.Size = New System.Drawing.Size(112, 23)
        Me.Button63.TabIndex = 63
        Me.Button63.Text = "PrintPreviewRange"
        '
        'Button64
        '
        Me.Button64.Location = New System.Drawing.Point(24, 304)
        Me.Button64.Name = "Button64"
        Me.Button64.Size = New System.Drawing.Size(104, 23)
        Me.Button64.TabIndex = 64
        Me.Button64.Text = "ResetPageBreaks"
        '
        'Button65
        '
        Me.Button65.Location = New System.Drawing.Point(136, 304)
        Me.Button65.Name = "Button65"
        Me.Button65.Size = New System.Drawing.Size(120, 23)
        Me.Button65.TabIndex = 65
        Me.Button65.Text = "ComputeOneDArray"
        '
        'Button66
        '
        Me.Button66.Location = New System.Drawing.Point(264, 304)
        Me.Button66.Name = "Button66"
        Me.Button66.Size = New System.Drawing.Size(120, 23)
        Me.Button66.TabIndex = 66
        Me.Button66.Text = "ComputeTwoDArray"
        '
        'Button67
        '
        Me.Button67.Location = New System.Drawing.Point(528, 304)
        Me.Button67.Name = "Button67"
        Me.Button67.Size = New System.Drawing.Size(88, 23)
        Me.Button67.TabIndex = 67
        Me.Button67.Text = "ComputeCells"
        '
        'Button68
        '
        Me.Button68.Location = New System.Drawing.Point(24, 328)
        Me.Button68.Name = "Button68"
        Me.Button68.Size = New System.Drawing.Size(72, 23)
        Me.Button68.TabIndex = 68
        Me.Button68.Text = "SetHeader"
        '
        'Button69
        '
        Me.Button69.Location = New System.Drawing.Point(104, 328)
        Me.Button69.Name = "Button69"
        Me.Button69.Size = New System.Drawing.Size(64, 23)
        Me.Button69.TabIndex = 69
        Me.Button69.Text = "SetFooter"
        '
        'Button70
        '
        Me.Button70.Location = New System.Drawing.Point(168, 328)
        Me.Button70.Name = "Button70"
        Me.Button70.Size = New System.Drawing.Size(64, 23)
        Me.Button70.TabIndex = 70
        Me.Button70.Text = "SetMargin"
        '
        'Button71
        '
        Me.Button71.Location = New System.Drawing.Point(568, 232)
        Me.Button71.Name = "Button71"
        Me.Button71.Size = New System.Drawing.Size(80, 23)
        Me.Button71.TabIndex = 71
        Me.Button71.Text = "CenterPage"
        '
        'Button72
        '
        Me.Button72.Location = New System.Drawing.Point(240, 328)
        Me.Button72.Name = "Button72"
        Me.Button72.Size = New System.Drawing.Size(88, 23)
        Me.Button72.TabIndex = 72
        Me.Button72.Text = "SetOrientation"
        '
        'Button73
        '
        Me.Button73.Location = New System.Drawing.Point(336, 328)
        Me.Button73.Name = "Button73"
        Me.Button73.Size = New System.Drawing.Size(80, 23)
        Me.Button73.TabIndex = 73
        Me.Button73.Text = "SetGridLines"
        '
        'Button74
        '
        Me.Button74.Location = New System.Drawing.Point(424, 328)
        Me.Button74.Name = "Button74"
        Me.Button74.Size = New System.Drawing.Size(56, 23)
        Me.Button74.TabIndex = 74
        Me.Button74.Text = "SetTitle"
        '
        'Button75
        '
        Me.Button75.Location = New System.Drawing.Point(488, 328)
        Me.Button75.Name = "Button75"
        Me.Button75.Size = New System.Drawing.Size(64, 23)
        Me.Button75.TabIndex = 75
        Me.Button75.Text = "SetZoom"
        '
        'Button76
        '
        Me.Button76.Location = New System.Drawing.Point(560, 328)
        Me.Button76.Name = "Button76"
        Me.Button76.Size = New System.Drawing.Size(88, 23)
        Me.Button76.TabIndex = 76
        Me.Button76.Text = "CheckSpelling"
        '
        'Button77
        '
        Me.Button77.Location = New System.Drawing.Point(24, 352)
        Me.Button77.Name = "Button77"
        Me.Button77.Size = New System.Drawing.Size(136, 23)
        Me.Button77.TabIndex = 77
        Me.Button77.Text = "TwoDArrayToDictionary"
        '
        'Button78
        '
        Me.Button78.Location = New System.Drawing.Point(168, 352)
        Me.Button78.Name = "Button78"
        Me.Button78.Size = New System.Drawing.Size(136, 23)
        Me.Button78.TabIndex = 78
        Me.Button78.Text = "TwoDArrayToCollection"
        '
        'Button79
        '
        Me.Button79.Location = New System.Drawing.Point(200, 136)
        Me.Button79.Name = "Button79"
        Me.Button79.Size = New System.Drawing.Size(80, 23)
        Me.Button79.TabIndex = 79
        Me.Button79.Text = "FindInRange"
        '
        'Button80
        '
        Me.Button80.Location = New System.Drawing.Point(504, 112)
        Me.Button80.Name = "Button80"
        Me.Button80.Size = New System.Drawing.Size(104, 23)
        Me.Button80.TabIndex = 80
        Me.Button80.Text = "FindInWorksheet"
        '
        'Button81
        '
        Me.Button81.Location = New System.Drawing.Point(312, 352)
        Me.Button81.Name = "Button81"
        Me.Button81.Size = New System.Drawing.Size(128, 23)
        Me.Button81.TabIndex = 81
        Me.Button81.Text = "SetBackgroundPicture"
        '
        'Button82
        '
        Me.Button82.Location = New System.Drawing.Point(448, 352)
        Me.Button82.Name = "Button82"
        Me.Button82.Size = New System.Drawing.Size(80, 23)
        Me.Button82.TabIndex = 82
        Me.Button82.Text = "InsertPicture"
        '
        'Button83
        '
        Me.Button83.Location = New System.Drawing.Point(392, 304)
        Me.Button83.Name = "Button83"
        Me.Button83.Size = New System.Drawing.Size(128, 23)
        Me.Button83.TabIndex = 83
        Me.Button83.Text = "ComputeThreeDArray"
        '
        'Button84
        '
        Me.Button84.Location = New System.Drawing.Point(24, 376)
        Me.Button84.Name = "Button84"
        Me.Button84.Size = New System.Drawing.Size(80, 23)
        Me.Button84.TabIndex = 84
        Me.Button84.Text = "SplitWindow"
        '
        'Button85
        '
        Me.Button85.Location = New System.Drawing.Point(112, 376)
        Me.Button85.Name = "Button85"
        Me.Button85.Size = New System.Drawing.Size(88, 23)
        Me.Button85.TabIndex = 85
        Me.Button85.Text = "UnsplitWindow"
        '
        'Button86
        '
        Me.Button86.Location = New System.Drawing.Point(536, 352)
        Me.Button86.Name = "Button86"
        Me.Button86.Size = New System.Drawing.Size(72, 23)
        Me.Button86.TabIndex = 86
        Me.Button86.Text = "ActivateCell"
        '
        'Button87
        '
        Me.Button87.Location = New System.Drawing.Point(208, 376)
        Me.Button87.Name = "Button87"
        Me.Button87.Size = New System.Drawing.Size(88, 23)
        Me.Button87.TabIndex = 87
        Me.Button87.Text = "InsertHyperlink"
        '
        'Button88
        '
        Me.Button88.Location = New System.Drawing.Point(304, 376)
        Me.Button88.Name = "Button88"
        Me.Button88.Size = New System.Drawing.Size(96, 23)
        Me.Button88.TabIndex = 88
        Me.Button88.Text = "InsertHyperlinks"
        '
        'Button89
        '
        Me.Button89.Location = New System.Drawing.Point(408, 376)
        Me.Button89.Name = "Button89"
        Me.Button89.Size = New System.Drawing.Size(96, 23)
        Me.Button89.TabIndex = 89
        Me.Button89.Text = "EmailWorkbook"
        '
        'Button90
        '
        Me.Button90.Location = New System.Drawing.Point(512, 376)
        Me.Button90.Name = "Button90"
        Me.Button90.Size = New System.Drawing.Size(96, 23)
        Me.Button90.TabIndex = 90
        Me.Button90.Text = "XMLFileToExcel"
        '
        'Button91
        '
        Me.Button91.Location = New System.Drawing.Point(24, 400)
        Me.Button91.Name = "Button91"
        Me.Button91.Size = New System.Drawing.Size(96, 23)
        Me.Button91.TabIndex = 91
        Me.Button91.Text = "IsExcelAvailable"
        '
        'Button92
        '
        Me.Button92.Location = New System.Drawing.Point(128, 400)
        Me.Button92.Name = "Button92"
        Me.Button92.Size = New System.Drawing.Size(96, 23)
        Me.Button92.TabIndex = 92
        Me.Button92.Text = "CopyWorksheet"
        '
        'Button93
        '
        Me.Button93.Location = New System.Drawing.Point(232, 400)
        Me.Button93.Name = "Button93"
        Me.Button93.Size = New System.Drawing.Size(88, 23)
        Me.Button93.TabIndex = 93
        Me.Button93.Text = "GetRowHeight"
        '
        'Button94
        '
        Me.Button94.Location = New System.Drawing.Point(328, 400)
        Me.Button94.Name = "Button94"
        Me.Button94.Size = New System.Drawing.Size(104, 23)
        Me.Button94.TabIndex = 94
        Me.Button94.Text = "GetColumnWidth"
        '
        'Button95
        '
        Me.Button95.Location = New System.Drawing.Point(440, 400)
        Me.Button95.Name = "Button95"
        Me.Button95.Size = New System.Drawing.Size(144, 23)
        Me.Button95.TabIndex = 95
        Me.Button95.Text = "DeleteColumnDuplicates"
        '
        'Button96
        '
        Me.Button96.Location = New System.Drawing.Point(24, 424)
        Me.Button96.Name = "Button96"
        Me.Button96.Size = New System.Drawing.Size(128, 23)
        Me.Button96.TabIndex = 96
        Me.Button96.Text = "DeleteRowDuplicates"
        '
        'Button97
        '
        Me.Button97.Location = New System.Drawing.Point(160, 424)
        Me.Button97.Name = "Button97"
        Me.Button97.Size = New System.Drawing.Size(104, 23)
        Me.Button97.TabIndex = 97
        Me.Button97.Text = "GetCellProperties"
        '
        'Button98
        '
        Me.Button98.Location = New System.Drawing.Point(272, 424)
        Me.Button98.Name = "Button98"
        Me.Button98.Size = New System.Drawing.Size(72, 23)
        Me.Button98.TabIndex = 98
        Me.Button98.Text = "GetCellText"
        '
        'Button99
        '
        Me.Button99.Location = New System.Drawing.Point(352, 424)
        Me.Button99.Name = "Button99"
        Me.Button99.Size = New System.Drawing.Size(80, 23)
        Me.Button99.TabIndex = 99
        Me.Button99.Text = "GetCellValue"
        '
        'Button100
        '
        Me.Button100.Location = New System.Drawing.Point(440, 424)
        Me.Button100.Name = "Button100"
        Me.Button100.Size = New System.Drawing.Size(64, 23)
        Me.Button100.TabIndex = 100
        Me.Button100.Text = "GetRange"
        '
        'Button101
        '
        Me.Button101.Location = New System.Drawing.Point(512, 424)
        Me.Button101.Name = "Button101"
        Me.Button101.Size = New System.Drawing.Size(112, 23)
        Me.Button101.TabIndex = 101
        Me.Button101.Text = "HighlightMaxInRow"
        '
        'Button102
        '
        Me.Button102.Location = New System.Drawing.Point(24, 448)
        Me.Button102.Name = "Button102"
        Me.Button102.Size = New System.Drawing.Size(112, 23)
        Me.Button102.TabIndex = 102
        Me.Button102.Text = "HighlightMinInRow"
        '
        'Button103
        '
        Me.Button103.Location = New System.Drawing.Point(144, 448)
        Me.Button103.Name = "Button103"
        Me.Button103.Size = New System.Drawing.Size(96, 23)
        Me.Button103.TabIndex = 103
        Me.Button103.Text = "HighlightRange"
        '
        'Button104
        '
        Me.Button104.Location = New System.Drawing.Point(248, 448)
        Me.Button104.Name = "Button104"
        Me.Button104.Size = New System.Drawing.Size(112, 23)
        Me.Button104.TabIndex = 104
        Me.Button104.Text = "HighlightDuplicates"
        '
        'Button105
        '
        Me.Button105.Location = New System.Drawing.Point(368, 448)
        Me.Button105.Name = "Button105"
        Me.Button105.Size = New System.Drawing.Size(136, 23)
        Me.Button105.TabIndex = 105
        Me.Button105.Text = "HighlightDuplicateRows"
        '
        'Button106
        '
        Me.Button106.Location = New System.Drawing.Point(512, 448)
        Me.Button106.Name = "Button106"
        Me.Button106.Size = New System.Drawing.Size(72, 23)
        Me.Button106.TabIndex = 106
        Me.Button106.Text = "DeleteRow"
        '
        'Button107
        '
        Me.Button107.Location = New System.Drawing.Point(584, 448)
        Me.Button107.Name = "Button107"
        Me.Button107.Size = New System.Drawing.Size(88, 23)
        Me.Button107.TabIndex = 107
        Me.Button107.Text = "DeleteColumn"
        '
        'Button108
        '
        Me.Button108.Location = New System.Drawing.Point(24, 472)
        Me.Button108.Name = "Button108"
        Me.Button108.Size = New System.Drawing.Size(112, 23)
        Me.Button108.TabIndex = 108
        Me.Button108.Text = "Set3DCellShading"
        '
        'Button109
        '
        Me.Button109.Location = New System.Drawing.Point(144, 472)
        Me.Button109.Name = "Button109"
        Me.Button109.Size = New System.Drawing.Size(88, 23)
        Me.Button109.TabIndex = 109
        Me.Button109.Text = "GetRowCol"
        '
        'Button110
        '
        Me.Button110.Location = New System.Drawing.Point(248, 472)
        Me.Button110.Name = "Button110"
        Me.Button110.Size = New System.Drawing.Size(144, 23)
        Me.Button110.TabIndex = 110
        Me.Button110.Text = "SetAlternateRowShading"
        '
        'Button111
        '
        Me.Button111.Location = New System.Drawing.Point(400, 472)
        Me.Button111.Name = "Button111"
        Me.Button111.Size = New System.Drawing.Size(104, 23)
        Me.Button111.TabIndex = 111
        Me.Button111.Text = "ChangeValueSign"
        '
        'Button112
        '
        Me.Button112.Location = New System.Drawing.Point(512, 472)
        Me.Button112.Name = "Button112"
        Me.Button112.Size = New System.Drawing.Size(104, 23)
        Me.Button112.TabIndex = 112
        Me.Button112.Text = "RandomNumbers"
        '
        'Button113
        '
        Me.Button113.Location = New System.Drawing.Point(24, 496)
        Me.Button113.Name = "Button113"
        Me.Button113.Size = New System.Drawing.Size(88, 23)
        Me.Button113.TabIndex = 113
        Me.Button113.Text = "SwapRanges"
        '
        'Button114
        '
        Me.Button114.Location = New System.Drawing.Point(120, 496)
        Me.Button114.Name = "Button114"
        Me.Button114.Size = New System.Drawing.Size(104, 23)
        Me.Button114.TabIndex = 114
        Me.Button114.Text = "ChangeTextCase"
        '
        'Button115
        '
        Me.Button115.Location = New System.Drawing.Point(232, 496)
        Me.Button115.Name = "Button115"
        Me.Button115.Size = New System.Drawing.Size(64, 23)
        Me.Button115.TabIndex = 115
        Me.Button115.Text = "AddText"
        '
        'Button116
        '
        Me.Button116.Location = New System.Drawing.Point(304, 496)
        Me.Button116.Name = "Button116"
        Me.Button116.Size = New System.Drawing.Size(80, 23)
        Me.Button116.TabIndex = 116
        Me.Button116.Text = "RemoveText"
        '
        'Button117
        '
        Me.Button117.Location = New System.Drawing.Point(392, 496)
        Me.Button117.Name = "Button117"
        Me.Button117.Size = New System.Drawing.Size(128, 23)
        Me.Button117.TabIndex = 117
        Me.Button117.Text = "RemoveTextSpaces"
        '
        'Button118
        '
        Me.Button118.Location = New System.Drawing.Point(528, 496)
        Me.Button118.Name = "Button118"
        Me.Button118.Size = New System.Drawing.Size(112, 23)
        Me.Button118.TabIndex = 118
        Me.Button118.Text = "RemoveCharacters"
        '
        'Button119
        '
        Me.Button119.Location = New System.Drawing.Point(24, 520)
        Me.Button119.Name = "Button119"
        Me.Button119.Size = New System.Drawing.Size(88, 23)
        Me.Button119.TabIndex = 119
        Me.Button119.Text = "RunFunction"
        '
        'Button120
        '
        Me.Button120.Location = New System.Drawing.Point(120, 520)
        Me.Button120.Name = "Button120"
        Me.Button120.Size = New System.Drawing.Size(104, 23)
        Me.Button120.TabIndex = 120
        Me.Button120.Text = "DeleteHyperlinks"
        '
        'Button121
        '
        Me.Button121.Location = New System.Drawing.Point(232, 520)
        Me.Button121.Name = "Button121"
        Me.Button121.Size = New System.Drawing.Size(104, 23)
        Me.Button121.TabIndex = 121
        Me.Button121.Text = "FindInWorkbook"
        '
        'Button122
        '
        Me.Button122.Location = New System.Drawing.Point(344, 520)
        Me.Button122.Name = "Button122"
        Me.Button122.Size = New System.Drawing.Size(160, 23)
        Me.Button122.TabIndex = 122
        Me.Button122.Text = "FindInWorkbookAndHighlight"
        '
        'Button123
        '
        Me.Button123.Location = New System.Drawing.Point(512, 520)
        Me.Button123.Name = "Button123"
        Me.Button123.Size = New System.Drawing.Size(160, 23)
        Me.Button123.TabIndex = 123
        Me.Button123.Text = "FindInWorkbookAndReplace"
        '
        'Button124
        '
        Me.Button124.Location = New System.Drawing.Point(24, 544)
        Me.Button124.Name = "Button124"
        Me.Button124.Size = New System.Drawing.Size(120, 23)
        Me.Button124.TabIndex = 124
        Me.Button124.Text = "CreateCommentList"
        '
        'Button125
        '
        Me.Button125.Location = New System.Drawing.Point(152, 544)
        Me.Button125.Name = "Button125"
        Me.Button125.Size = New System.Drawing.Size(104, 23)
        Me.Button125.TabIndex = 125
        Me.Button125.Text = "SetCommentView"
        '
        'Button126
        '
        Me.Button126.Location = New System.Drawing.Point(264, 544)
        Me.Button126.Name = "Button126"
        Me.Button126.Size = New System.Drawing.Size(128, 23)
        Me.Button126.TabIndex = 126
        Me.Button126.Text = "CopyCommentFormat"
        '
        'Button127
        '
        Me.Button127.Location = New System.Drawing.Point(400, 544)
        Me.Button127.Name = "Button127"
        Me.Button127.Size = New System.Drawing.Size(128, 23)
        Me.Button127.TabIndex = 127
        Me.Button127.Text = "ChangeCommentUser"
        '
        'Button128
        '
        Me.Button128.Location = New System.Drawing.Point(24, 568)
        Me.Button128.Name = "Button128"
        Me.Button128.Size = New System.Drawing.Size(144, 23)
        Me.Button128.TabIndex = 128
        Me.Button128.Text = "GetRangeFromSelection"
        '
        'Button129
        '
        Me.Button129.Location = New System.Drawing.Point(184, 568)
        Me.Button129.Name = "Button129"
        Me.Button129.Size = New System.Drawing.Size(152, 23)
        Me.Button129.TabIndex = 129
        Me.Button129.Text = "CreateWorksheetFromURL"
        '
        'Button130
        '
        Me.Button130.Location = New System.Drawing.Point(352, 568)
        Me.Button130.Name = "Button130"
        Me.Button130.Size = New System.Drawing.Size(96, 23)
        Me.Button130.TabIndex = 130
        Me.Button130.Text = "TextToColumns"
        '
        'Button131
        '
        Me.Button131.Location = New System.Drawing.Point(456, 568)
        Me.Button131.Name = "Button131"
        Me.Button131.Size = New System.Drawing.Size(144, 23)
        Me.Button131.TabIndex = 131
        Me.Button131.Text = "FindInRangeAndDelete"
        '
        'Button132
        '
        Me.Button132.Location = New System.Drawing.Point(24, 592)
        Me.Button132.Name = "Button132"
        Me.Button132.Size = New System.Drawing.Size(160, 23)
        Me.Button132.TabIndex = 132
        Me.Button132.Text = "FindInWorksheetAndDelete"
        '
        'Button133
        '
        Me.Button133.Location = New System.Drawing.Point(192, 592)
        Me.Button133.Name = "Button133"
        Me.Button133.Size = New System.Drawing.Size(160, 23)
        Me.Button133.TabIndex = 133
        Me.Button133.Text = "FindInWorkbookAndDelete"
        '
        'Button134
        '
        Me.Button134.Location = New System.Drawing.Point(360, 592)
        Me.Button134.Name = "Button134"
        Me.Button134.Size = New System.Drawing.Size(80, 23)
        Me.Button134.TabIndex = 134
        Me.Button134.Text = "URLtoExcel"
        '
        'Button135
        '
        Me.Button135.Location = New System.Drawing.Point(448, 592)
        Me.Button135.Name = "Button135"
        Me.Button135.Size = New System.Drawing.Size(112, 23)
        Me.Button135.TabIndex = 135
        Me.Button135.Text = "SaveWorkbookAs"
        '
        'Button136
        '
        Me.Button136.Location = New System.Drawing.Point(568, 592)
        Me.Button136.Name = "Button136"
        Me.Button136.Size = New System.Drawing.Size(104, 23)
        Me.Button136.TabIndex = 136
        Me.Button136.Text = "SortWorksheets"
        '
        'Button137
        '
        Me.Button137.Location = New System.Drawing.Point(24, 616)
        Me.Button137.Name = "Button137"
        Me.Button137.Size = New System.Drawing.Size(112, 23)
        Me.Button137.TabIndex = 137
        Me.Button137.Text = "GetNextEmptyCell"
        '
        'Button138
        '
        Me.Button138.Location = New System.Drawing.Point(144, 616)
        Me.Button138.Name = "Button138"
        Me.Button138.Size = New System.Drawing.Size(112, 23)
        Me.Button138.TabIndex = 138
        Me.Button138.Text = "CreateComboBox"
        '
        'Button139
        '
        Me.Button139.Location = New System.Drawing.Point(264, 616)
        Me.Button139.Name = "Button139"
        Me.Button139.Size = New System.Drawing.Size(160, 23)
        Me.Button139.TabIndex = 139
        Me.Button139.Text = "CreateQueryTableFromXLS"
        '
        'Button140
        '
        Me.Button140.Location = New System.Drawing.Point(432, 616)
        Me.Button140.Name = "Button140"
        Me.Button140.Size = New System.Drawing.Size(160, 23)
        Me.Button140.TabIndex = 140
        Me.Button140.Text = "CreateQueryTableFromTXT"
        '
        'Button141
        '
        Me.Button141.Location = New System.Drawing.Point(24, 640)
        Me.Button141.Name = "Button141"
        Me.Button141.Size = New System.Drawing.Size(160, 23)
        Me.Button141.TabIndex = 141
        Me.Button141.Text = "CreateQueryTableFromMDB"
        '
        'Button142
        '
        Me.Button142.Location = New System.Drawing.Point(192, 640)
        Me.Button142.Name = "Button142"
        Me.Button142.Size = New System.Drawing.Size(128, 23)
        Me.Button142.TabIndex = 142
        Me.Button142.Text = "CreateDropDownList"
        '
        'Button143
        '
        Me.Button143.Location = New System.Drawing.Point(328, 640)
        Me.Button143.Name = "Button143"
        Me.Button143.Size = New System.Drawing.Size(160, 23)
        Me.Button143.TabIndex = 143
        Me.Button143.Text = "CreateOrgChartFromOutline"
        '
        'Button144
        '
        Me.Button144.Location = New System.Drawing.Point(496, 640)
        Me.Button144.Name = "Button144"
        Me.Button144.Size = New System.Drawing.Size(160, 23)
        Me.Button144.TabIndex = 144
        Me.Button144.Text = "CreateOrgChartFromTextFile"
        '
        'frmMisc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(686, 699)
        Me.Controls.Add(Me.Button144)
        Me.Controls.Add(Me.Button143)
        Me.Controls.Add(Me.Button142)
        Me.Controls.Add(Me.Button141)
        Me.Controls.Add(Me.Button140)
        Me.Controls.Add(Me.Button139)
        Me.Controls.Add(Me.Button138)
        Me.Controls.Add(Me.Button137)
        Me.Controls.Add(Me.Button136)
        Me.Controls.Add(Me.Button135)
        Me.Controls.Add(Me.Button134)
        Me.Controls.Add(Me.Button133)
        Me.Controls.Add(Me.Button132)
        Me.Controls.Add(Me.Button131)
        Me.Controls.Add(Me.Button130)
        Me.Controls.Add(Me.Button129)
        Me.Controls.Add(Me.Button128)
        Me.Controls.Add(Me.Button127)
        Me.Controls.Add(Me.Button126)
        Me.Controls.Add(Me.Button125)
        Me.Controls.Add(Me.Button124)
        Me.Controls.Add(Me.Button123)
        Me.Controls.Add(Me.Button122)
        Me.Controls.Add(Me.Button121)
        Me.Controls.Add(Me.Button120)
        Me.Controls.Add(Me.Button119)
        Me.Controls.Add(Me.Button118)
        Me.Controls.Add(Me.Button117)
        Me.Controls.Add(Me.Button116)
        Me.Controls.Add(Me.Button115)
        Me.Controls.Add(Me.Button114)
        Me.Controls.Add(Me.Button113)
        Me.Controls.Add(Me.Button112)
        Me.Controls.Add(Me.Button111)
        Me.Controls.Add(Me.Button110)
        Me.Controls.Add(Me.Button109)
        Me.Controls.Add(Me.Button108)
        Me.Controls.Add(Me.Button107)
        Me.Controls.Add(Me.Button106)
        Me.Controls.Add(Me.Button105)
        Me.Controls.Add(Me.Button104)
        Me.Controls.Add(Me.Button103)
        Me.Controls.Add(Me.Button102)
        Me.Controls.Add(Me.Button101)
        Me.Controls.Add(Me.Button100)
        Me.Controls.Add(Me.Button99)
        Me.Controls.Add(Me.Button98)
        Me.Controls.Add(Me.Button97)
        Me.Controls.Add(Me.Button96)
        Me.Controls.Add(Me.Button95)
        Me.Controls.Add(Me.Button94)
        Me.Controls.Add(Me.Button93)
        Me.Controls.Add(Me.Button92)
        Me.Controls.Add(Me.Button91)
        Me.Controls.Add(Me.Button90)
        Me.Controls.Add(Me.Button89)
        Me.Controls.Add(Me.Button88)
        Me.Controls.Add(Me.Button87)
        Me.Controls.Add(Me.Button86)
        Me.Controls.Add(Me.Button85)
        Me.Controls.Add(Me.Button84)
        Me.Controls.Add(Me.Button83)
        Me.Controls.Add(Me.Button82)
        Me.Controls.Add(Me.Button81)
        Me.Controls.Add(Me.Button80)
        Me.Controls.Add(Me.Button79)
        Me.Controls.Add(Me.Button78)
        Me.Controls.Add(Me.Button77)
        Me.Controls.Add(Me.Button76)
        Me.Controls.Add(Me.Button75)
        Me.Controls.Add(Me.Button74)
        Me.Controls.Add(Me.Button73)
        Me.Controls.Add(Me.Button72)
        Me.Controls.Add(Me.Button71)
        Me.Controls.Add(Me.Button70)
        Me.Controls.Add(Me.Button69)
        Me.Controls.Add(Me.Button68)
        Me.Controls.Add(Me.Button67)
        Me.Controls.Add(Me.Button66)
        Me.Controls.Add(Me.Button65)
        Me.Controls.Add(Me.Button64)
        Me.Controls.Add(Me.Button63)
        Me.Controls.Add(Me.Button62)
        Me.Controls.Add(Me.Button61)
        Me.Controls.Add(Me.Button60)
        Me.Controls.Add(Me.Button59)
        Me.Controls.Add(Me.Button58)
        Me.Controls.Add(Me.Button57)
        Me.Controls.Add(Me.Button56)
        Me.Controls.Add(Me.Button55)
        Me.Controls.Add(Me.Button54)
        Me.Controls.Add(Me.Button53)
        Me.Controls.Add(Me.Button52)
        Me.Controls.Add(Me.Button51)
        Me.Controls.Add(Me.Button50)
        Me.Controls.Add(Me.Button49)
        Me.Controls.Add(Me.Button48)
        Me.Controls.Add(Me.Button47)
        Me.Controls.Add(Me.Button46)
        Me.Controls.Add(Me.Button45)
        Me.Controls.Add(Me.Button44)
        Me.Controls.Add(Me.Button43)
        Me.Controls.Add(Me.Button42)
        Me.Controls.Add(Me.Button41)
        Me.Controls.Add(Me.Button40)
        Me.Controls.Add(Me.Button39)
        Me.Controls.Add(Me.Button38)
        Me.Controls.Add(Me.Button37)
        Me.Controls.Add(Me.Button36)
        Me.Controls.Add(Me.Button35)
        Me.Controls.Add(Me.Button34)
        Me.Controls.Add(Me.Button33)
        Me.Controls.Add(Me.Button32)
        Me.Controls.Add(Me.Button31)
        Me.Controls.Add(Me.Button30)
        Me.Controls.Add(Me.Button29)
        Me.Controls.Add(Me.Button28)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.Button26)
        Me.Controls.Add(Me.Button25)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.Button22)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "frmMisc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Miscellaneous Functions Demo"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
