' Click handlers that each run a short scripted demonstration against the workbook behind oExcel.
' Most handlers show a MsgBox prompt and then make one or more oExcel calls, keeping the latest
' return code in i. Later calls often depend on earlier ones: text is written before it is
' transformed, a sheet is created before it is updated, and a range is filled before the fill is
' removed. Lists that come back through ByRef Object arguments are joined one entry per line into
' a message box. Focus is moved back and forth with AppActivate, ActivateCell and
' ActivateWorksheet so each step is visible.
Imports Microsoft.VisualBasic.Compatibility
Imports GardeVel.Excel
Partial Public Class frmMisc
	Inherits System.Windows.Forms.Form
	
	Private Sub Button105_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button105.Click
		' sa is an untyped Object so the call can hand back an array of highlighted row labels
		' through it.
		Dim sa As Object

		Dim s As String
		
		i = oExcel.HighlightDuplicateRows(28, COL_F, 40, COL_H, True, PAT_YELLOW, 0, 0, sa, False)
		' An empty array keeps LBound and UBound from failing when no rows were returned; with
		' bounds 0 and -1 the loop never runs and the box shows no text.
		If sa Is Nothing Then sa = New String() {}
		sa.Sort(sa)
		' i is reused here as the loop index, so the return code from the highlight call is gone
		' after this point.
		For i = LBound(sa) To UBound(sa)
			s = s & sa(i) & vbCrLf
		Next 
		MsgBox(s, MsgBoxStyle.OkOnly, "Highlighted Rows")
		
	End Sub

	Private Sub Button106_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button106.Click
		i = oExcel.DeleteRow(4)
	End Sub

	Private Sub Button107_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button107.Click
		i = oExcel.DeleteColumn(COL_D)
	End Sub
	
	Private Sub Button108_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button108.Click
		MsgBox("Set 3D cell shading for range A1:B2 with raised effect", MsgBoxStyle.OkOnly, "3D Cell Shading")
		' The raised and sunken calls use the same range, weight and grey, so the second call
		' restyles the cells the first one just shaded.
		i = oExcel.Set3DCellShading("A1:B2", SHADE_RAISED, WEIGHT_THICK, True, RGB(215, 215, 215))
		MsgBox("Set 3D cell shading for range A1:B2 with sunken effect", MsgBoxStyle.OkOnly, "3D Cell Shading")
		i = oExcel.Set3DCellShading("A1:B2", SHADE_SUNKEN, WEIGHT_THICK, True, RGB(215, 215, 215))
	End Sub
	
	Private Sub Button109_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button109.Click
		Dim strRange As String
		Dim lEndRow As Integer
		Dim lStartRow As Integer
		Dim lEndCol As Integer
		Dim lStartCol As Integer
		strRange = "A30:B31"
		' The four bounds come back through ByRef arguments; in A1 notation A30:B31 spans rows 30
		' to 31 and columns 1 to 2.
		i = oExcel.GetRowCol(strRange, lStartRow, lStartCol, lEndRow, lEndCol)
		MsgBox("Start Row: " & lStartRow & vbCrLf & "Start Col: " & lStartCol & vbCrLf & "End Row: " & lEndRow & vbCrLf & "End Col: " & lEndCol, vbOKOnly, "Range: " & strRange)
		MsgBox("Enter text in row: " & lStartRow & ", Col: " & lStartCol)
		' The caret is passed as the separator, so the text holds two pieces, which go out from
		' the start cell in the DIR_RIGHT direction.
		i = oExcel.MultiLineTextToExcel("Hello^World!", CInt(lStartRow), lStartCol, "^", DIR_RIGHT)
		' RowsAdded and ColsAdded are read straight after the write, so they reflect this call.
		MsgBox("Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
	End Sub
	

	Private Sub Button110_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button110.Click
		'Fill cells with color.
		i = oExcel.SetAlternateRowShading("A1:O200", 610539, 0, SHADE_ALTERNATE_FILL, False)
		MsgBox("Now remove the shading", MsgBoxStyle.OkOnly, "Remove row shading")
		i = oExcel.SetAlternateRowShading("A1:O200", 610539, 0, SHADE_ALTERNATE_FILL_REMOVE, False)
	End Sub
	
	Private Sub Button111_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button111.Click
		'Change values to positive or negative.
		MsgBox("Change numbers sign to negative for range A23:A27", MsgBoxStyle.OkOnly, "Change value sign")
		' Negative runs before positive so the second call has signed values to flip back.
		i = oExcel.ChangeValueSign("A23:A27", SIGN_NEGATIVE)
		MsgBox("Change numbers sign to positive for range A23:A27", MsgBoxStyle.OkOnly, "Change value sign")
		i = oExcel.ChangeValueSign("A23:A27", SIGN_POSITIVE)
		
		'Handles trailing negative values ie. "1-" into "-1"
		i = oExcel.SingleLineTextToExcel("1-", 23, COL_A)
		MsgBox("Fix trailing negative sign for cell A23", MsgBoxStyle.OkOnly, "Fix negative sign")
		i = oExcel.ChangeValueSign("A23", SIGN_NORMALIZE)
		MsgBox("Reverse sign for cell A23", MsgBoxStyle.OkOnly, "Reverse sign")
		' Reverse acts on whatever normalize left in A23.
		i = oExcel.ChangeValueSign("A23", SIGN_REVERSE)
	End Sub
	Private Sub Button112_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button112.Click
		'Create random numbers.
		MsgBox("This function works great for generating sample test data", MsgBoxStyle.OkOnly)
		MsgBox("Generate random double-precision numbers between -1000 and 1000", MsgBoxStyle.OkOnly, "Generate Random Numbers")
		' The two calls differ only in the seventh argument, which the prompts tie to double
		' versus integer output over the same -1000 to 1000 range.
		i = oExcel.RandomNumbers(10, 2, 16, COL_N, -1000, 1000, False, True)
		MsgBox("Generate random integer numbers between -1000 and 1000", MsgBoxStyle.OkOnly, "Generate Random Numbers")
		i = oExcel.RandomNumbers(10, 2, 16, COL_N, -1000, 1000, True, True)
	End Sub
	
	Private Sub Button113_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button113.Click
		MsgBox("Swap range B1:B6 with range D1:D6", MsgBoxStyle.OkOnly, "Swap Ranges")
		' Both ranges are six cells in a single column, so they match in shape.
		i = oExcel.SwapRanges("B1:B6", "D1:D6")
	End Sub

	'Text functions.
	Private Sub Button114_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button114.Click
		MsgBox("Change text in A1:A9 to lower case", MsgBoxStyle.OkOnly, "Lower Case Text")
		' Each case change works on the text the previous call left, so sentence, toggle and
		' proper case start from upper-case text rather than the original.
		i = oExcel.ChangeTextCase("A1:A9", CASE_LOWER)
		MsgBox("Change text in A1:A9 to upper case", MsgBoxStyle.OkOnly, "Upper Case Text")
		i = oExcel.ChangeTextCase("A1:A9", CASE_UPPER)
		MsgBox("Change text in A1:A9 to sentence case", MsgBoxStyle.OkOnly, "Sentence Case Text")
		i = oExcel.ChangeTextCase("A1:A9", CASE_SENTENCE)
		MsgBox("Change text in A1:A9 to toggle case", MsgBoxStyle.OkOnly, "Toggle Case Text")
		i = oExcel.ChangeTextCase("A1:A9", CASE_TOGGLE)
		MsgBox("Change text in A1:A9 to proper case", MsgBoxStyle.OkOnly, "Proper Case Text")
		i = oExcel.ChangeTextCase("A1:A9", CASE_PROPER)
	End Sub

	Private Sub Button115_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button115.Click
		' The prefix and suffix are added in turn, so the position insert below counts characters
		' in text that already starts with the prefix.
		i = oExcel.AddText("A1:A9", "In my opinion, ", ADDTEXT_LEFT, 1, False)
		i = oExcel.AddText("A1:A9", " are superb!", ADDTEXT_RIGHT, 1, False)
		MsgBox("Add two words 'own personal' to the 7th position", MsgBoxStyle.OkOnly, "Add word")
		' If counting starts at 1, position 7 falls just after "In my " (6 characters), which
		' gives "In my own personal opinion, ".
		i = oExcel.AddText("A1:A9", "own personal ", ADDTEXT_POSITION, 7, False)
	End Sub
	Private Sub Button116_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button116.Click
		MsgBox("Remove first two characters", MsgBoxStyle.OkOnly, "Remove Text")
		' The three removals run in sequence, so the position-2 removal acts on text already
		' shortened by two characters at each end.
		i = oExcel.RemoveText("A1:A9", 2, REMOVETEXT_LEFT, 1, False)
		MsgBox("Remove last two characters", MsgBoxStyle.OkOnly, "Remove Text")
		i = oExcel.RemoveText("A1:A9", 2, REMOVETEXT_RIGHT, 1, False)
		MsgBox("Remove two characters at second position", MsgBoxStyle.OkOnly, "Remove Text")
		i = oExcel.RemoveText("A1:A9", 2, REMOVETEXT_POSITION, 2, False)
	End Sub
	
	Private Sub Button117_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button117.Click
		MsgBox("Remove all spaces", MsgBoxStyle.OkOnly, "Remove Text Spaces")
		i = oExcel.RemoveTextSpaces("A1:A9", ALL_SPACES, False)
	End Sub
	
	Private Sub Button118_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button118.Click
		MsgBox("Remove alpha characters in cell A29", MsgBoxStyle.OkOnly, "Remove Characters")
		i = oExcel.RemoveCharacters("A29", CHAR_ALPHA, False)
		MsgBox("Remove non-numeric characters in cell A29", MsgBoxStyle.OkOnly, "Remove Characters")
		i = oExcel.RemoveCharacters("A29", CHAR_NONNUMERIC, False)
		MsgBox("Remove numeric characters in cell A29", MsgBoxStyle.OkOnly, "Remove Characters")
		i = oExcel.RemoveCharacters("A29", CHAR_NUMERIC, False)
	End Sub
	
	Private Sub Button119_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button119.Click
        ' The return of RunFunction is shown directly in the message rather than being stored in
        ' i.
        MsgBox(oExcel.RunFunction(5, FUNC_ASINH, 0), MsgBoxStyle.OkOnly, "Run function ASINH")
	End Sub

	Private Sub Button120_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button120.Click

		' Dim arr(2, 2) gives indices 0 to 2 in both dimensions, so there are three rows of three
		' entries: address, hover text and display text. Row 0 sets only its address.
		Dim arr(2, 2) As String
		
		arr(0, 0) = "http://www.vendor.example"
		arr(1, 0) = "http://www.microsoft.com"
		arr(1, 1) = "Visit Microsoft's Home Page"
		arr(1, 2) = "Microsoft"
		
		arr(2, 0) = "http://www.usatoday.com"
		arr(2, 1) = "Visit USA Today's Home Page"
		arr(2, 2) = "USA Today"
		
		
		
		MsgBox("Add some hyperlinks to A1:A3", MsgBoxStyle.OkOnly, "Insert Hyperlinks")
		' The rows go in starting at row 1, column A, which gives A1:A3, and the column is widened
		' afterwards to fit them.
		i = oExcel.InsertHyperlinks(arr, 1, COL_A)
		i = oExcel.AdjustColumnWidths("A1")
		
		MsgBox("Delete the hyperlinks", MsgBoxStyle.OkOnly, "Delete Hyperlinks")
		' The delete range A1:A5 covers the three inserted links and two more cells; the count it
		' returns in i is shown next.
		i = oExcel.DeleteHyperlinks(0, "A1:A5")
		
		MsgBox(i & " hyperlinks deleted.", MsgBoxStyle.OkOnly, "Delete Hyperlinks")
	End Sub
	
	Private Sub Button121_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button121.Click
		Dim strCell As String
		
		' strCell is filled by reference with the address of the match.
		i = oExcel.FindInWorkbook("LENNON", False, CellDataAll, CellPartSubString, strCell)
		MsgBox("Text found in cell " & strCell)
		' AppActivate raises an error if no window title matches the given text.
		AppActivate("microsoft excel") 'Reactivate the Excel workbook.
	End Sub
	
	Private Sub Button122_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button122.Click
		Dim sa As Object

		Dim s As String
		Dim iReturnCode As Integer
		' A positive code is the number of cells highlighted, and sa receives their addresses.
		iReturnCode = oExcel.FindInWorkbookAndHighlight("EA", sa, False, PAT_YELLOW, CellDataAll, CellPartSubString)
		If iReturnCode > 0 Then
			MsgBox("Text '" & "EA" & "' found. " & iReturnCode & " cells highlighted.")
			s = ""
			' iReturnCode becomes the loop index here, which is why the count was shown before the
			' loop.
			For iReturnCode = LBound(sa) To UBound(sa)
				s = s & sa(iReturnCode) & vbCrLf
			Next 
			MsgBox(s, MsgBoxStyle.OkOnly, "Highlighted Cells")
			' Repeats the search with an orange pattern, recolouring the same matches; the new
			' code is not checked.
			iReturnCode = oExcel.FindInWorkbookAndHighlight("EA", sa, False, PAT_ORANGE, CellDataAll, CellPartSubString)
		ElseIf iReturnCode = "-3" Then 
			'Cannot find the string. Do nothing.
			MsgBox("Text '" & "EA" & "' not found.")
		Else
			MsgBox("An error has occurred.")
		End If
	End Sub
	
	Private Sub Button123_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button123.Click
		Dim sa As Object
		
		Dim s As String
		Dim iReturnCode As Integer
		Dim strText As String
		Dim strReplaceText As String
		strText = "EA"
		strReplaceText = "XX"
		' The first pass searches cell data, and the second below searches comments only.
		iReturnCode = oExcel.FindInWorkbookAndReplace(strText, strReplaceText, sa, False, CellDataAll, CellPartSubString, False, PAT_DEFAULT) 'Find "EA" and replace with "XX".
		If iReturnCode > 0 Then
			MsgBox("Text '" & strText & "' found. " & iReturnCode & " cells data replaced.")
			s = ""
			For iReturnCode = LBound(sa) To UBound(sa)
				s = s & sa(iReturnCode) & vbCrLf
			Next 
			MsgBox(s, MsgBoxStyle.OkOnly, "Replaced Cells")
		ElseIf iReturnCode = -3 Then 
			'Cannot find the string. Do nothing.
			MsgBox("Text '" & strText & "' not found.")
		Else
			MsgBox("An error has occurred.")
		End If
		
		strText = "hello world!"
		' vbLf inside the replacement makes the new comment text two lines.
		strReplaceText = "This text" & vbLf & "was replaced."
		iReturnCode = oExcel.FindInWorkbookAndReplace(strText, strReplaceText, sa, False, CellDataComments, _
		CellPartSubString, False, PAT_ORANGE)
		If iReturnCode > 0 Then
			MsgBox("Text '" & strText & "' found. " & iReturnCode & " comments changed.")
			s = ""
			For iReturnCode = LBound(sa) To UBound(sa)
				s = s & sa(iReturnCode) & vbCrLf
			Next 
			MsgBox(s, MsgBoxStyle.OkOnly, "Replaced Cells")
		ElseIf iReturnCode = -3 Then 
			'Cannot find the string. Do nothing.
			MsgBox("Text '" & strText & "' not found in comments.")
		Else
			MsgBox("An error has occurred.")
		End If
		
	End Sub

	Private Sub Button124_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button124.Click
		Dim arr As Object
		' The returned sheet names are passed on so the comment list covers every sheet named in
		' arr.
		oExcel.GetWorksheetNames(arr) 'Get array of sheet names.
		i = oExcel.CreateCommentList(arr, "CommentSheet") 'Create comment list on CommentSheet.
		MsgBox("Reactivate Sheet1")
		' Selecting A1 before switching to Sheet1 leaves the cursor at the top of the comment
		' sheet.
		oExcel.ActivateCell(1, COL_A, True)
		i = oExcel.ActivateWorksheet("Sheet1", False)
	End Sub
	
	Private Sub Button125_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button125.Click
		i = oExcel.SetCommentView(COMMENT_INDICATOR)
		oExcel.ActivateCell(1, COL_A, True)
	End Sub
	
	Private Sub Button126_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button126.Click
		Dim arr As Object
		oExcel.GetWorksheetNames(arr)
		Dim arrChanges As Object
		Dim s As String
		Dim iReturnCode As Integer
		' E1 is the source comment whose format is copied to the comments on the sheets named in
		' arr; arrChanges receives the changed entries.
		iReturnCode = oExcel.CopyCommentFormat("E1", arr, arrChanges, True)
		For iReturnCode = LBound(arrChanges) To UBound(arrChanges)
			s = s & arrChanges(iReturnCode) & vbCrLf
		Next 
		' After the loop, iReturnCode holds UBound plus 1, so the title gives the entry count only
		' when LBound is 0 (three entries at 0 to 2 leave 3).
		MsgBox(s, MsgBoxStyle.OkOnly, iReturnCode & " Comments Changed")
	End Sub
	
	Private Sub Button127_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button127.Click
		Dim arr As Object
		oExcel.GetWorksheetNames(arr)
		
		MsgBox("Change user to 'John Doe'", MsgBoxStyle.OkOnly, "Change Comment User")
		
		Dim sar As Object
		Dim s As String
		
		Dim iReturnCode As Integer
		' The first call's sar result is replaced by the second call, so only the changes made
		' under the new user name are listed.
		iReturnCode = oExcel.ChangeCommentUser("Alex Sample", arr, sar, COMMENT_AUTHOR, False) 'Verify only.
		iReturnCode = oExcel.ChangeCommentUser("John Doe", arr, sar, COMMENT_USERNAME, True)
		For iReturnCode = LBound(sar) To UBound(sar)
			s = s & sar(iReturnCode) & vbCrLf
		Next 
		' As above, the counter left by the loop supplies the number in the title.
		MsgBox(s, MsgBoxStyle.OkOnly, iReturnCode & " Comments Changed")
	End Sub
	
	Private Sub Button128_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button128.Click
		Dim strRange As String
		
		MsgBox("Select ranges then click the OK Button. Hold down CTRL key to select multiple ranges.")
		' The selection is read only after the prompt is dismissed, so the user makes the
		' selection in Excel while the box is open; with CTRL held it may name several areas.
		strRange = oExcel.GetRangeFromSelection
		MsgBox("You selected " & strRange)
		
		MsgBox("Set background color and font of selected ranges")
		' The same range string, possibly with several areas, is passed to both the colour and the
		' font calls.
		i = oExcel.SetColor(strRange, RGB(0, 0, 255))
		i = oExcel.SetFont(strRange, "Times New Roman")
	End Sub

	Private Sub Button129_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button129.Click
		MsgBox("Create a new worksheet containing currency exchange rates")
		' A False last argument creates the sheet, and the matching call later with True refreshes
		' the sheet of the same name.
		i = oExcel.CreateWorksheetFromURL("http://moneycentral.msn.com/investor/external/excel/rates.asp", "Currency Exchange Rates", _
		WEB_STANDARD, False)
		' The number format is applied again after each load, so the refreshed rates in B6:C57
		' keep five decimal places.
		i = oExcel.SetCellFormats("B6:C57", "#####0.00000")
		' Text is this form's caption, so focus returns to the form before the next prompt.
		AppActivate(Text)
		
		MsgBox("Update the existing worksheet with latest currency exchange rates")
		' A1 is selected before each further load so every load starts from the same cell.
		oExcel.ActivateCell(1, COL_A, True)
		i = oExcel.CreateWorksheetFromURL("http://moneycentral.msn.com/investor/external/excel/rates.asp", "Currency Exchange Rates", _
		WEB_STANDARD, True)
		i = oExcel.SetCellFormats("B6:C57", "#####0.00000")
		AppActivate(Text)
		
		MsgBox("Create a new worksheet containing stock quotes for MSFT, INTC, and DELL")
		oExcel.ActivateCell(1, COL_A, True)
		i = oExcel.CreateWorksheetFromURL("http://moneycentral.msn.com/investor/external/excel/quotes.asp?SYMBOL=MSFT,INTC,DELL", _
		"Stock Quotes", WEB_QUOTES, False)
		AppActivate(Text)
		
		MsgBox("Update worksheet with stock quotes for FJPNX")
		oExcel.ActivateCell(1, COL_A, True)
		i = oExcel.CreateWorksheetFromURL("http://moneycentral.msn.com/investor/external/excel/quotes.asp?SYMBOL=FJPNX", _
		"Stock Quotes", WEB_QUOTES, True)
		AppActivate(Text)
		
		MsgBox("Reactivate Sheet1")
		oExcel.ActivateCell(1, COL_A, True)
		' Ends on Sheet1 so the workbook is left where the other handlers expect it.
		i = oExcel.ActivateWorksheet("Sheet1", False)
	End Sub

End Class
