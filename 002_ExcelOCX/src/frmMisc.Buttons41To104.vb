Option Strict Off
Option Explicit On

Imports GardeVel.Excel

Partial Public Class frmMisc
	Inherits System.Windows.Forms.Form
	

	Private Sub Button41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button41.Click
        i = oExcel.SetFontStyle("A1:A5", FontType.xlBoldItalic)
    End Sub
	
	Private Sub Button42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button42.Click
        i = oExcel.SetPattern("A1:A5", PatternType.xlGray16)
    End Sub
	
	Private Sub Button43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button43.Click
        i = oExcel.SetFontSpecial("A1:A5", FontSpecialType.xlStrikethrough, True)
    End Sub
	
	Private Sub Button44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button44.Click
        i = oExcel.SetFontUnderline("A1:A5", UnderlineType.xlUnderlineStyleDouble)
    End Sub
	
	Private Sub Button45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button45.Click
        i = oExcel.SetTextHorizontal("A1:A5", HorizontalTextType.xlHAlignCenter)
    End Sub
	
	Private Sub Button46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button46.Click
        i = oExcel.SetTextVertical("A1:A5", VerticalTextType.xlVAlignCenter)
    End Sub
	
	Private Sub Button47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button47.Click
        i = oExcel.SetColumnWidth(ColType.xlColA, 15)
    End Sub
	
	Private Sub Button48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button48.Click
        i = oExcel.SetRowHeight(1, 15)
    End Sub
	
	Private Sub Button49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button49.Click
        ' Excel enforces a cell's locked state only while its sheet is protected, so the range is
        ' locked first and the sheet is protected afterwards. That way typing into A1:A5 is
        ' refused by the time the prompt appears.
        i = oExcel.LockRange("A1:A5")
        i = oExcel.ProtectWorksheet(Nothing, "")
        MsgBox("Cells A1:A5 are locked. Try to enter data here.")
    End Sub
	
	Private Sub Button50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button50.Click
        ' The sheet is protected again after unlocking, so the rest of the sheet stays read-only
        ' while A1:A5 accepts input.
        i = oExcel.UnlockRange("A1:A5")
        i = oExcel.ProtectWorksheet(Nothing, "")
        MsgBox("Cells A1:A5 are unlocked. Try to enter data here.")
    End Sub
	
	Private Sub Button51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button51.Click
        i = oExcel.HideRow(1)
    End Sub
	
	Private Sub Button52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button52.Click
        i = oExcel.UnhideRow(1)
    End Sub
	
	Private Sub Button53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button53.Click
        i = oExcel.HideColumn(ColType.xlColA)
    End Sub
	
	Private Sub Button54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button54.Click
        i = oExcel.UnhideColumn(ColType.xlColA)
    End Sub
	
	Private Sub Button55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button55.Click
        i = oExcel.ZoomWorksheet(200)
    End Sub
	
	Private Sub Button56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button56.Click
        i = oExcel.ProtectWorksheet(Nothing, "")
    End Sub
	
	Private Sub Button57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button57.Click
        i = oExcel.UnprotectWorksheet(Nothing, "")
    End Sub
	
	Private Sub Button58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button58.Click
        i = oExcel.SetPrintArea("A1:C5")
    End Sub
	
	Private Sub Button59_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button59.Click
        i = oExcel.SetRowPageBreak(5, PageBreakType.xlPageBreakManual)
    End Sub
	
	Private Sub Button60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button60.Click
        i = oExcel.SetColumnPageBreak(ColType.xlColE, PageBreakType.xlPageBreakManual)
    End Sub
	
	Private Sub Button61_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button61.Click
        ' Text is this form's caption; each print preview call in this file passes it.
        i = oExcel.PrintPreviewWorkbook(Nothing, False, Text)
    End Sub
	
	Private Sub Button62_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button62.Click
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button63.Click
        i = oExcel.PrintPreviewRange("A1:C10", False, Text)
    End Sub
	
	Private Sub Button64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button64.Click
        i = oExcel.ResetPageBreaks()
    End Sub
	
	Private Sub Button65_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button65.Click
		
		' Dim MyArray(9) gives ten elements, 0 to 9, because VB array bounds are inclusive.
		' Element k starts out holding k.
		Dim MyArray(9) As Object
		Dim k As Integer
		Dim s As String = ""
		
		For k = LBound(MyArray) To UBound(MyArray)
			MyArray(k) = k
			s = s & MyArray(k) & vbCrLf
		Next k
		MsgBox(s, , "Array values before ComputeOneDArray()")
		
		' The array is passed in for ComputeOneDArray to change, and the loop below reads it back.
		' If the call multiplies as its arguments say, the values 0 to 9 come back as 0, 1.5, 3,
		' and so on up to 13.5. The call's return value is put in k, which the next loop
		' overwrites at once.
		k = oExcel.ComputeOneDArray(MyArray, ComputeType.xlMultiply, 1.5, FunctionType.xlNoFunction)
		
        s = ""
        For k = LBound(MyArray) To UBound(MyArray)
            s = s & MyArray(k) & vbCrLf
        Next k
        MsgBox(s, , "Array values after ComputeOneDArray()")
		
	End Sub
	
	Private Sub Button66_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button66.Click
		
		Dim MyArray(9, 9) As Object
		Dim k As Integer
		Dim j As Integer
		Dim s As String = ""
		' x counts up across the whole 10 by 10 array in row-major order, so MyArray(k, j) = k *
		' 10 + j. For example, MyArray(3, 4) holds 34.
		Dim x As Integer = 0
		
		For k = LBound(MyArray, 1) To UBound(MyArray, 1)
			For j = LBound(MyArray, 2) To UBound(MyArray, 2)
				MyArray(k, j) = x
				x = x + 1
				' Cells in a row are joined by commas and each row ends with a line break, so the
				' message lays out the grid one array row per line.
				s = s & MyArray(k, j) & ","
			Next j
			s = s & vbCrLf
		Next k
		MsgBox(s, , "Array values before ComputeTwoDArray()")
		
		' The first dimension is read as rows and the second as columns, both before and after
		' this call, so the two messages can be compared position by position. The return value in
		' k is lost when k becomes the loop index.
		k = oExcel.ComputeTwoDArray(MyArray, ComputeType.xlMultiply, 1.5, FunctionType.xlNoFunction)
		
		s = ""
		For k = LBound(MyArray, 1) To UBound(MyArray, 1)
			For j = LBound(MyArray, 2) To UBound(MyArray, 2)
				s = s & MyArray(k, j) & ","
			Next j
			s = s & vbCrLf
		Next k
		MsgBox(s, , "Array values after ComputeTwoDArray()")
    End Sub
	
	Private Sub Button67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button67.Click
        ' This call works on the block M1:N5 (rows 1 to 5, columns M to N). Button103 highlights
        ' the same block.
        i = oExcel.ComputeCells(1, ColType.xlColM, 5, ColType.xlColN, ComputeType.xlMultiply, 1.5, True, True, FunctionType.xlNoFunction)
    End Sub
	
	Private Sub Button68_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button68.Click
        ' &D, &T and &P are Excel header codes for the date, the time and the page number. The
        ' preview shows the result straight away.
        i = oExcel.SetHeader("&D &T &P This is a right-aligned header", HeaderType.xlHeaderRight)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button69_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button69.Click
        i = oExcel.SetFooter("&D &T &P This is a right-aligned footer", FooterType.xlFooterRight)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button70_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button70.Click
        i = oExcel.SetMargin(MarginType.xlBottomMargin, 1.5)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button71_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button71.Click
        i = oExcel.CenterPage(CenterType.xlCenterHorizontally, True)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button72_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button72.Click
        i = oExcel.SetOrientation(OrientationType.xlLandscape)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button73_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button73.Click
        i = oExcel.SetGridLines(True)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button74_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button74.Click
        i = oExcel.SetTitle(TitleType.xlTitleRows, "D12:F12")
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button75_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button75.Click
        ' The same value as ZoomWorksheet in Button55, but this call is followed by a print
        ' preview, which is where its effect shows.
        i = oExcel.SetZoom(200)
        i = oExcel.PrintPreviewWorksheet(Nothing, False, Text)
    End Sub
	
	Private Sub Button76_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button76.Click
        ' This brings the Excel window forward before the spelling check runs. AppActivate throws
        ' ArgumentException if no window title matches.
        AppActivate("microsoft excel")
        i = oExcel.CheckSpelling()
    End Sub
	
	Private Sub Button77_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button77.Click

		Dim TestItems() As String
		Dim MyArray(2, 1) As Object
		Dim MyDictionary As New MyDictionary
		Dim s As String
		Dim MyKey As Object
		Dim MyItem As Object

		i = 0 'Start the array at index 0.
		' Column 0 holds the numbers 1 to 3 and column 1 holds the fruit names. Each array row is
		' one entry for TwoDArrayToDictionary.
		MyArray(0, 0) = 1
		MyArray(1, 0) = 2
		MyArray(2, 0) = 3
		MyArray(0, 1) = "Apple"
		MyArray(1, 1) = "Orange"
		MyArray(2, 1) = "Mango"
		
		i = oExcel.TwoDArrayToDictionary(MyArray, MyDictionary)
		
		' Any result other than 1 ends the handler before the dictionary is read.
		If i <> 1 Then
			Exit Sub
		End If
		
		i = 0
		For Each MyKey In MyDictionary.Keys
			' ReDim Preserve grows TestItems by one slot for each key while keeping the earlier
			' entries. After three keys it has slots 0 to 2.
			ReDim Preserve TestItems(i)
			TestItems(i) = "Key: " & MyKey
			i = i + 1
		Next MyKey
		
		i = 0
        ' Values are matched to keys by position, so this relies on Keys and Values enumerating in
        ' the same order. The index i is reset to 0 above so that it lines up with the first pass.
        For Each MyItem In MyDictionary.Values
            TestItems(i) = TestItems(i) & ", Item: " & MyItem
            i = i + 1
        Next MyItem
		
        For i = 0 To MyDictionary.Count - 1
            ' s starts as Nothing, and & treats Nothing as an empty string, so no initial value is
            ' needed.
            s = s & TestItems(i) & vbCrLf
        Next i
		
		MsgBox(s, , "Dictionary Items")
		' MyDictionary(2) looks up by key, not by position. With the layout above, key 2 is paired
		' with "Orange".
		MsgBox("Key 2 = " & MyDictionary(2), , "Specific Item")
		MyDictionary = Nothing
		
    End Sub
	
	Private Sub Button78_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button78.Click
		
		Dim MyArray(2, 1) As Object
		Dim MyCollection As New Collection
		Dim s As String
		
		' The layout is the reverse of Button77: the names are in column 0 and the numbers in
		' column 1.
		MyArray(0, 0) = "Apple"
		MyArray(1, 0) = "Orange"
		MyArray(2, 0) = "Mango"
		MyArray(0, 1) = 1
		MyArray(1, 1) = 2
		MyArray(2, 1) = 3
		
		i = oExcel.TwoDArrayToCollection(MyArray, MyCollection)
		
		If i <> 1 Then
			Exit Sub
		End If
		
		' A VB Collection is indexed from 1, so the loop runs from 1 to Count, and Item(2) below
		' is the second item added.
		For i = 1 To MyCollection.Count
			s = s & MyCollection.Item(i) & vbCrLf
		Next i
		
		MsgBox(s, , "Collection Items")
		MsgBox("Index 2 = " & MyCollection.Item(2), , "Specific Item")
		MyCollection = Nothing
		
    End Sub
	
	Private Sub Button79_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button79.Click
		
		Dim Address As String
		Dim MyText As String = "FLOYD"
		Dim MyRange As String = "A1:D6"
		
		' The two arguments left out take their defaults. Address is filled in by the call and
		' holds the cell where MyText was found.
		i = oExcel.FindInRange(MyRange, MyText, , , CellPartType.xlPart, Address)
		MsgBox("Text found in cell " & Address)
		AppActivate("microsoft excel")
		
	End Sub
	
	Private Sub Button80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button80.Click
		
        'this function will find text that contains the search string if the CellPartType is set to Part,
        'or you can search for an exact match using the CellPartType Type
		
        Dim Address As String
        Dim MyText As String = "FLOYD"

        ' No range is passed here, so the search covers the active worksheet. The result comes
        ' back through Address in the same way as in Button79.
        i = oExcel.FindInWorksheet(MyText, , , CellPartType.xlPart, Address)
		MsgBox("Text found in cell " & Address)
		AppActivate("microsoft excel")
		
	End Sub
	
	Private Sub Button81_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button81.Click
        'this subroutine will add a background picture to your worksheet
        i = oExcel.SetBackgroundPicture(AppPath & "\file.jpg")
    End Sub
	
	Private Sub Button82_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button82.Click
        'this subroutine will add a floating picture to your worksheet
        i = oExcel.InsertPicture(AppPath & "\file.jpg", 10, 10, 100, 80)
    End Sub
	
	Private Sub Button83_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button83.Click
		
		Dim MyArray(5, 5, 2) As Object
		Dim k As Integer
		Dim x As Integer
		Dim s As String = ""
		Dim MaxWorksheets As Integer
		
		' MaxWorksheets is only used here as a counter. It is reset for each slice x, so every
		' slice holds 0 to 35 with MyArray(i, k, x) = i * 6 + k. For example, MyArray(2, 3, x) is
		' 15 in each of the three slices.
		For x = LBound(MyArray, 3) To UBound(MyArray, 3)
			MaxWorksheets = 0
			For i = LBound(MyArray, 1) To UBound(MyArray, 1)
				For k = LBound(MyArray, 2) To UBound(MyArray, 2)
					MyArray(i, k, x) = MaxWorksheets
					MaxWorksheets = MaxWorksheets + 1
					s = s & MyArray(i, k, x) & ","
				Next k
			Next i
			' A blank line separates the slices, so the message shows three 6 by 6 blocks one
			' after another.
			s = s & vbCrLf & vbCrLf
		Next x
		
		MsgBox(s, , "Array values before ComputeThreeDArray()")
		
		' The call's return value in i is overwritten when the next loop reuses i as its index.
		i = oExcel.ComputeThreeDArray(MyArray, ComputeType.xlMultiply, 1.5, FunctionType.xlNoFunction)
		
        s = ""
		For x = LBound(MyArray, 3) To UBound(MyArray, 3)
			For i = LBound(MyArray, 1) To UBound(MyArray, 1)
				For k = LBound(MyArray, 2) To UBound(MyArray, 2)
					s = s & MyArray(i, k, x) & ","
				Next k
			Next i
			s = s & vbCrLf & vbCrLf
		Next x
        MsgBox(s, , "Array values after ComputeThreeDArray()")
		
		
	End Sub
	
	Private Sub Button84_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button84.Click
        i = oExcel.SplitWindow(5, ColType.xlColE)
    End Sub
	
	Private Sub Button85_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button85.Click
        i = oExcel.UnsplitWindow()
    End Sub
	
	Private Sub Button86_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button86.Click
        i = oExcel.ActivateCell(5, ColType.xlColE, True)
    End Sub
	
	Private Sub Button87_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button87.Click
		
        ' The arguments after the cell are the link address, a "Visit ..." text and a short name.
        ' Button88 uses the same order for its array columns.
        i = oExcel.InsertHyperlink("A1", "http://www.sample-vendor.example", "Visit Sample Vendor", "Sample Vendor")
        i = oExcel.AdjustColumnWidths("A1")
        i = oExcel.ActivateCell(1, ColType.xlColA, True)
    End Sub
	
	Private Sub Button88_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button88.Click
		
		Dim MyArray(2, 2) As String

        ' Each array row is one link. Column 0 is the address, column 1 the "Visit ..." text and
        ' column 2 the short name. Row 0 sets only the address, so its other two columns stay
        ' Nothing.
        MyArray(0, 0) = "http://www.sample-vendor.example"
        MyArray(1, 0) = "http://www.microsoft.com"
        MyArray(1, 1) = "Visit Microsoft's Home Page"
        MyArray(1, 2) = "Microsoft"
        MyArray(2, 0) = "http://www.usatoday.com"
        MyArray(2, 1) = "Visit USA Today's Home Page"
        MyArray(2, 2) = "USA Today"

        ' The links are placed from row 1 down column A, one array row per cell.
        i = oExcel.InsertHyperlinks(MyArray, 1, ColType.xlColA)
        i = oExcel.AdjustColumnWidths("A1")
        i = oExcel.ActivateCell(1, ColType.xlColA, True)
    End Sub
	
	Private Sub Button89_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button89.Click
		
		MsgBox("You will need to alter the code to reflect valid recipients, mail server user name, and mail server password before this function will operate properly.", MsgBoxStyle.Information, "EmailWorkbook()")
		' Recipients(1) declares two elements, indexes 0 and 1.
		Dim Recipients(1) As String
        Recipients(0) = "john.doe@mail.example"
        Recipients(1) = "jane.doe@mail.example"
        i = oExcel.EmailWorkbook("MailServerUsername", "MailServerPassword", Recipients, "My Workbook", False)
    End Sub
	
	Private Sub Button90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button90.Click
        i = oExcel.XMLFileToExcel(AppPath & "\portfolio.xml", 1, ColType.xlColA, DisplayType.xlDisplayNormal, True)
    End Sub
	
	Private Sub Button91_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button91.Click
        Dim version As String = oExcel.IsExcelAvailable
        ' With Option Strict Off, Len's result is converted to Boolean. A non-empty version string
        ' counts as True, while an empty string or Nothing gives 0 and takes the Else branch.
        If Len(version) Then
            MsgBox("Excel version " & version & " found on this machine.")
        Else
            MsgBox("Excel not found on this machine.")
        End If
    End Sub
	
	Private Sub Button92_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button92.Click
        i = oExcel.CopyWorksheet(1, InsertType.xlInsertAfter, "New Sheet", Nothing)
    End Sub
	
	Private Sub Button93_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button93.Click
        MsgBox(oExcel.GetRowHeight(1))
    End Sub
	
	Private Sub Button94_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button94.Click
        MsgBox(oExcel.GetColumnWidth(ColType.xlColA))
    End Sub
	
	Private Sub Button95_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button95.Click
        ' Button20's handler runs first, with Nothing for sender and e, so whatever it writes is
        ' in place before duplicates are deleted from the range starting at row 12, column H.
        Button20_Click(Nothing, Nothing)
        i = oExcel.DeleteColumnDuplicates(12, ColType.xlColH, 19, False, False, False, Nothing)
    End Sub
	
	Private Sub Button96_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button96.Click
        i = oExcel.DeleteRowDuplicates(ColType.xlColK, 12, ColType.xlColR)
    End Sub
	
	Private Sub Button97_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button97.Click
		
		Dim MyArray As Object
		Dim w As Integer
		Dim c As Integer
		Dim MyString As String
		
        i = oExcel.GetCellProperties("A1", MyArray)
		
		' The loops assume MyArray comes back as a two-dimensional array with zero lower bounds.
		' Each first-dimension entry becomes one line of the message, with its values separated by
		' " | ".
		For w = 0 To UBound(MyArray, 1)
			For c = 0 To UBound(MyArray, 2)
                MyString = MyString & MyArray(w, c) & " | "
			Next c
			MyString = MyString & vbCrLf
		Next w
		
		MsgBox(MyString, , "Cell Properties")
		
    End Sub
	
	Private Sub Button98_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button98.Click
        'this high speed function will return the text of a cell from an open Excel worksheet
        MsgBox(oExcel.GetCellText("A1"), , "Cell Text")
    End Sub
	
	Private Sub Button99_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button99.Click
        'this high speed function will return the value of a cell from an open Excel worksheet
        MsgBox(oExcel.GetCellValue("A1"), , "Cell Value")
    End Sub
	
	Private Sub Button100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button100.Click
		
        Dim MyRange As String

        ' The address is worked out from row 30, column A, with 0 and xlColNone as the end
        ' arguments. Text is then written to row 30, column A, and the returned range is coloured.
        MyRange = oExcel.GetRange(30, ColType.xlColA, 0, ColType.xlColNone)
        i = oExcel.SingleLineTextToExcel("GetRange", 30, ColType.xlColA)
        i = oExcel.SetColor(MyRange, RGB(167, 44, 56))

    End Sub
	
	Private Sub Button101_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button101.Click

        Dim MyCell As String

        ' MyCell receives the address of the cell this call highlights within row 1, columns M to
        ' N. Button102 does the same for the minimum, with the two colours swapped.
        i = oExcel.HighlightMaxInRow(1, ColType.xlColM, ColType.xlColN, PatternType.xlNone, RGB(100, 100, 100), RGB(255, 0, 0), MyCell)
        MsgBox(MyCell, , "Highlighted Cell")


    End Sub
	
	Private Sub Button102_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button102.Click

        Dim MyCell As String

        i = oExcel.HighlightMinInRow(1, ColType.xlColM, ColType.xlColN, PatternType.xlNone, RGB(255, 0, 0), RGB(100, 100, 100), MyCell)
        MsgBox(MyCell, , "Highlighted Cell")
		
	End Sub
	
	Private Sub Button103_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button103.Click
        ' This uses the same M1:N5 block that Button67 computes on.
        i = oExcel.HighlightRange("M1:N5", PatternType.xlNone, RGB(0, 0, 255), RGB(0, 255, 0))
	End Sub
	
	Private Sub Button104_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button104.Click
		
        Dim Cells As Object
        Dim s As String

        ' Cells receives the addresses of the highlighted cells as an output argument.
        i = oExcel.HighlightDuplicates(1, ColType.xlColH, 6, ColType.xlColN, True, PatternType.xlGray16, 0, 0, Cells)
        ' If nothing came back, an empty array stands in, so Sort and LBound/UBound still work.
        ' UBound of an empty array is -1, so the loop below does not run and the message is empty.
        If Cells Is Nothing Then Cells = New String() {}
        ' Cells is typed Object, so under Option Strict Off this call is late-bound and resolves
        ' to the shared Array.Sort. It puts the addresses in order before they are listed.
        Cells.Sort(Cells)
        ' i is reused as the loop index, which replaces the return code from HighlightDuplicates.
        For i = LBound(Cells) To UBound(Cells)
            s = s & Cells(i) & vbCrLf
        Next i
        MsgBox(s, , "Highlighted Cells")

    End Sub
End Class
