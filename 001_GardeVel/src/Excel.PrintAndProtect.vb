Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Type
Imports System.Reflection
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class Excel
	
	' ============================================================================================================
	'   PROCEDURE:	PrintRange
	'		PURPOSE:	This function prints a worksheet range.  It assumes that the button calling the procedure
	'					is directly over the range.  It returns 1 if everything works, a negative error code
	'					if it doesn't.
	'
	'       IN:         strRange
	'                       - The name of the range to print (B4:J12)
	'					blnSwitchToExcel
	'						- Whether or not you wish to switch back to excel before returning from the call.
	'					strFormCaption
	'						- If blnSwitchToExcel is not set, you must set the caption of the foreground form
	'						  in this input parameter so that the procedure can set focus back to this form when
	'						  it is finished.  If you set blnSwitchToExcel to True, there is no need to set 
	'						  strFormCaption.
	' ============================================================================================================
	Public Function PrintRange(ByVal strRange As String, Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strFormCaption As String = "") As Short
		
		' Errors are deferred: every failure after the activation check shows up only in the final
		' Err test.
		On Error Resume Next
		If IsExcelUp = False Then
			PrintRange = -1
			Exit Function
		End If
		' First try to turn the focus back to the workbook that contains the button so that
		' everything comes out on the right printer...
		objWorkbook.Activate()
		' Return codes: -1 means Excel is not running, -2 means the workbook could not be
		' activated, -3 means any later failure, and 1 means success.
		If Err.Number Then
			PrintRange = -2
			Exit Function
		End If
		' The range printing procedure takes place on a worksheet, so put the 
		' workbook focus on the right stuff.
		AppActivate(objExcel.Caption)
		' strRange is resolved on the shared objWorksheet, not on whichever sheet is active.
		objWorksheet.Range(strRange).PrintOut()
		' If the user wants to go back to excel after the process is run, control+tab
		' to the excel workbook for which this button was clicked.
		If blnSwitchToExcel = True Then
			' When blnSwitchToExcel is False and strFormCaption is empty, focus is not moved.
			AppActivate(objExcel.Caption)
		Else
			' The user wants focus to remain on the foreground form.  Control tab to it.
			If Len(strFormCaption) = 0 Then
			Else
				' If no window has this caption, AppActivate raises an error and -3 is returned
				' even though the print already ran.
				AppActivate(strFormCaption)
			End If
		End If
		' Error checking...The argument must be valid
		If Err.Number Then
			PrintRange = -3
			Exit Function
		End If
		PrintRange = 1
	End Function
	
	' ============================================================================================================
	'   PROCEDURE:	PrintWorkbook
	'		PURPOSE:	This procedure prints all worksheets in the current workbook.  This general procedure
	'					can be called from other procedures called by an individual workbook's form and set
	'					module.
	'
	'       IN:         objWBook
	'                       - Can be either a STRING or INTEGER value representing which workbook to
	'                         print.  If objWBook is omitted, function simply prints the current workbook.
	'                         If objWBook is a number greater than 0 then the function
	'                         assumes this represents the index number of the workbook.  So, objWBook = 1
	'                         gets you the first workbook,  2 gets you the second, etc.  This makes
	'                         programming harder because you never can be sure which workbook index will
	'                         contain the workbook with which you want to work.  If objWBook = "SOMESTRING",
	'                         the function assumes this represents the name of the workbook in the WorkBooks
	'                         collection to print.  The default value for objWBook is Nothing.
	'					blnSwitchToExcel
	'						- Whether or not you wish to switch back to excel before returning from the call.
	'					strFormCaption
	'						- If blnSwitchToExcel is not set, you must set the caption of the foreground form
	'						  in this input parameter so that the procedure can set focus back to this form when
	'						  it is finished.  If you set blnSwitchToExcel to True, there is no need to set 
	'						  strFormCaption.
	' ============================================================================================================
	Public Function PrintWorkbook(Optional ByVal objWBook As Object = Nothing, Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strFormCaption As String = "") As Short
		
        Dim blnIsName As Boolean
        Dim IVarInput As Short
		Dim OWBook As Object
		On Error Resume Next
		If IsExcelUp = False Then
			PrintWorkbook = -1
			Exit Function
		End If
		objWorkbook.Activate()
		If Err.Number Then
			PrintWorkbook = -2
			Exit Function
		End If
		' Late-bound comparison treats "" and 0 as equal to Nothing, so both fall through to the
		' current workbook.
		If objWBook = Nothing Then
			blnIsName = False
		Else
			' VarType 8 is String and 3 is a 32-bit Integer. A Short (VarType 2), a Double or any
			' other type goes to Case Else and uses the current workbook. blnIsName is True for a
			' positive Integer index as well as a non-empty name.
			IVarInput = VarType(objWBook)
			Select Case IVarInput
				Case 8
					If Len(objWBook) > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case 3
					If objWBook > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case Else
					blnIsName = False
			End Select
		End If
		If blnIsName = True Then
			' Workbooks() accepts either a name or an index. A name or index that does not exist
			' sets Err, and the function returns -3.
			OWBook = objExcel.Workbooks(objWBook)
			' The workbook is activated and Excel brought to the front before PrintOut.
			OWBook.Activate()
			AppActivate(objExcel.Caption)
			OWBook.PrintOut()
		Else
			AppActivate(objExcel.Caption)
			objWorkbook.PrintOut()
		End If
		If blnSwitchToExcel = True Then
			AppActivate(objExcel.Caption)
		Else
			If Len(strFormCaption) = 0 Then
			Else
				AppActivate(strFormCaption)
			End If
		End If
		' Error checking...The argument must be valid
		' It must be either of type STRING or LONG
		If Err.Number Then
			PrintWorkbook = -3
			Exit Function
		End If
		PrintWorkbook = 1
	End Function
	
	' ============================================================================================================
	'   PROCEDURE:	PrintWorksheet
	'		PURPOSE:	This procedure prints a single worksheet of the current workbook.
	'
	'       IN:         objWSheet
	'                       - Can be either a STRING or INTEGER value representing which worksheet to
	'                         manipulate.  If objWSheet is omitted or "", function simply prints the current worksheet.
	'                         If objWSheet is a number greater than 0 then the function
	'                         assumes this represents the index number of the worksheet to be printed.  So, objWSheet = 1
	'                         gets you the first worksheet,  2 gets you the second, etc.  This makes
	'                         programming harder because you never can be sure which worksheet index will
	'                         contain the worksheet to be printed.  If objWSheet = "SOMESTRING",
	'                         the function assumes this represents the name of the worksheet in the WORKSHEETS
	'                         collection to print.  The default value for objWSheet is Nothing.
	'					blnSwitchToExcel
	'						- Whether or not you wish to switch back to excel before returning from the call.
	'					strFormCaption
	'						- If blnSwitchToExcel is not set, you must set the caption of the foreground form
	'						  in this input parameter so that the procedure can set focus back to this form when
	'						  it is finished.  If you set blnSwitchToExcel to True, there is no need to set 
	'						  strFormCaption.
	' ============================================================================================================
	Public Function PrintWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strFormCaption As String = "") As Short
		
        Dim blnIsName As Boolean
        Dim IVarInput As Short
		Dim OWSheet As Object
		On Error Resume Next
		If IsExcelUp = False Then
			PrintWorksheet = -1
			Exit Function
		End If
		objWorkbook.Activate()
		If Err.Number Then
			PrintWorksheet = -2
			Exit Function
		End If
		If objWSheet = Nothing Then
			blnIsName = False
		Else
			IVarInput = VarType(objWSheet)
			Select Case IVarInput
				Case 8
					If Len(objWSheet) > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case 3
					If objWSheet > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case Else
					blnIsName = False
			End Select
		End If
		If blnIsName = True Then
			' Worksheets() is looked up in objWorkbook only, never in other open workbooks.
			OWSheet = objWorkbook.Worksheets(objWSheet)
			OWSheet.Activate()
			AppActivate(objExcel.Caption)
			OWSheet.PrintOut()
		Else
			' With no valid name or index, the shared objWorksheet is printed.
			objWorksheet.Activate()
			AppActivate(objExcel.Caption)
			objWorksheet.PrintOut()
		End If
		If blnSwitchToExcel = True Then
			AppActivate(objExcel.Caption)
		Else
			If Len(strFormCaption) = 0 Then
			Else
				AppActivate(strFormCaption)
			End If
		End If
		' Error checking...The argument must be valid
		' It must be either of type STRING or LONG
		If Err.Number Then
			PrintWorksheet = -3
			Exit Function
		End If
		PrintWorksheet = 1
	End Function
	
	' ============================================================================================================
	'   PROCEDURE:	ProtectWorkbook
	'		PURPOSE:	This procedure protects the workbook at the window level (ie. you can no longer move it
	'					around the screen or resize it) by calling its Protect method.  If the user
	'					does not specify which workbook to protect, the current workbook is protected.
	'
	'       IN:         objWBook
	'                       - Can be either a STRING or INTEGER value representing which workbook to
	'                         manipulate.  If objWBook = "", function simply protects the current workbook.
	'                         If objWBook is a number greater than 0 then the function assumes this represents
	'						  the index number of the workbook to be protected.  So, objWBook = 1 gets you the
	'						  first workbook,  2 gets you the second, etc.  This makes programming harder 
	'						  because you never can be sure which workbook index will contain the workbook to 
	'						  be manipulated.  If objWBook = "<STRING>", the function assumes this represents the 
	'						  name of the workbook in the WORKBOOKS collection to protect.  The default value 
	'						  for objWBook is Nothing.
	'					strPassword
	'						- The password that is used to protect the workbook.  Can be empty string "".
	' ============================================================================================================
	Public Function ProtectWorkbook(Optional ByVal objWBook As Object = Nothing, Optional ByVal strPassword As String = "") As Short
		
        Dim blnIsName As Boolean
        Dim IVarInput As Short
		Dim OWBook As Object
		On Error Resume Next		' a stale Err from an earlier call would read as -2
		If IsExcelUp = False Then
			ProtectWorkbook = -1
			Exit Function
		End If
		objWorkbook.Activate()
		If Err.Number Then
			ProtectWorkbook = -2
			Exit Function
		End If
		' From here on, any error from the lookup or from Protect returns -3.
		On Error GoTo PW_err
		If objWBook = Nothing Then
			blnIsName = False
		Else
			IVarInput = VarType(objWBook)
			Select Case IVarInput
				Case 8
					If Len(objWBook) > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case 3
					If objWBook > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case Else
					blnIsName = False
			End Select
		End If
		If blnIsName = True Then
			OWBook = objExcel.Workbooks(objWBook)
			' With an empty password, Protect is called without one, so no password is set.
			If Len(strPassword) Then
				OWBook.Protect(Password:=strPassword, Windows:=True)
			Else
				OWBook.Protect(Windows:=True)
			End If
		Else
			If Len(strPassword) Then
				objWorkbook.Protect(Password:=strPassword, Windows:=True)
			Else
				objWorkbook.Protect(Windows:=True)
			End If
		End If
		' Reached only when Protect raised no error.
		ProtectWorkbook = 1
		Exit Function
PW_err: 
		ProtectWorkbook = -3
	End Function
	
	' ============================================================================================================
	'   PROCEDURE:	ProtectWorksheet
	'		PURPOSE:	This procedure protects the worksheet at the cell level so that you can not modify
	'					the contents of the worksheet.  It uses the Protect method of the worksheet.
	'
	'       IN:         objWSheet
	'                       - Can be either a STRING or INTEGER value representing which worksheet to
	'                         manipulate.  If objWSheet = "", function simply protects the active worksheet.
	'                         If objWSheet is a number greater than 0 then the function
	'                         assumes this represents the index number of the worksheet to be protected.  So, objWSheet = 1
	'                         gets you the first worksheet,  2 gets you the second, etc.  This makes
	'                         programming harder because you never can be sure which worksheet index will
	'                         contain the worksheet to be protected.  If objWSheet = "SOMESTRING",
	'                         the function assumes this represents the name of the worksheet in the WORKSHEETS
	'                         collection to protect.  The default value for objWSheet is Nothing.
	'					strPassword
	'						- The password used to protect the worksheet from modification.  Can be empty string "".
	' ============================================================================================================
	Public Function ProtectWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal strPassword As String = "") As Short
		
        Dim blnIsName As Boolean
        Dim IVarInput As Short
		Dim OWSheet As Object
		On Error Resume Next		' a stale Err from an earlier call would read as -2
		If IsExcelUp = False Then
			ProtectWorksheet = -1
			Exit Function
		End If
		objWorkbook.Activate()
		If Err.Number Then
			ProtectWorksheet = -2
			Exit Function
		End If
		' Errors in the lookup or in Protect jump to PS_err and return -3.
		On Error GoTo PS_err
		If objWSheet = Nothing Then
			blnIsName = False
		Else
			IVarInput = VarType(objWSheet)
			Select Case IVarInput
				Case 8
					If Len(objWSheet) > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case 3
					If objWSheet > 0 Then
						blnIsName = True
					Else
						blnIsName = False
					End If
				Case Else
					blnIsName = False
			End Select
		End If
		If blnIsName = True Then
			OWSheet = objWorkbook.Worksheets(objWSheet)
			If Len(strPassword) Then
				OWSheet.Protect(Password:=strPassword)
			Else
				OWSheet.Protect()
			End If
		Else
			' This repoints the shared objWorksheet to the active sheet. Later calls to PrintRange
			' and PrintWorksheet then act on that sheet.
			objWorksheet = objWorkbook.ActiveSheet
			If Len(strPassword) Then
				objWorksheet.Protect(Password:=strPassword)
			Else
				objWorksheet.Protect()
			End If
		End If
		ProtectWorksheet = 1
		Exit Function
PS_err: 
		ProtectWorksheet = -3
	End Function

	Private Sub PrintRecursive(ByVal n As System.Windows.Forms.TreeNode, ByRef intRow As Integer, ByVal intCol As Integer, ByVal b As Boolean)
		
		' Recursively write node text to Excel workbook
		On Error Resume Next
		' intRow is ByRef, so the row count carries across the whole recursion. The column is
		' shifted right by the shared intIndentLevel.
		objWorksheet.Cells(intRow, intCol + intIndentLevel).Value = n.Text
        
		' Increment row counter if we are writing children right into the same columns
		If b = True Then
			' When b is True the row only advances after a leaf, so a parent shares its row with
			' its first child. Example: root A with children B and C, starting at row 1, column 1,
			' gives A at (1,1), B at (1,2) and C at (2,2). When b is False every node gets its own
			' row: A (1,1), B (2,2), C (3,2).
			If n.GetNodeCount(False) = 0 Then
				intRow = intRow + 1
			End If
		Else
			intRow = intRow + 1
		End If
		
		' Children are written one column right of their parent.
		intIndentLevel = intIndentLevel + 1
		Dim tvNode As System.Windows.Forms.TreeNode
		For	Each tvNode In n.Nodes
			PrintRecursive(tvNode, intRow, intCol, b)
		Next tvNode
		intIndentLevel = intIndentLevel - 1
		
	End Sub
	Public Function TreeViewToTwoDArray(ByVal tv As Object, ByRef objArray As Object, Optional ByVal blnSuppressRows As Boolean = False) As Short
		
		' Put the values of a treeview control in a two-dimensional array.  To put it
		' back in the treeview, simply use the Add and AddChild methods in a loop.  If
		' you wish to suppress the creation of a row in objArray if the cells are null, set
		' blnSuppressRows to true.  This is useful for removing extraneous rows created
		' by child nodes if all nodes in the tree are not at the same level.
		On Error Resume Next
		' Only a value whose VarType reads as Object gets past this check, and Nothing is one such
		' value. Otherwise the function returns -1 before objArray is touched.
		If VarType(objArray).ToString = "Object" = False Then
			' object passed by reference is not the correct type -- must be object
			TreeViewToTwoDArray = -1
			Exit Function
		End If
		' Size the array to hold one row per node in the tree.
		On Error GoTo RaiseError
		' Makes one row per node, counting every descendant through GetNodeCount(True), and a
		' single column. An empty tree gives zero rows, and the suppress pass then keeps zero
		' rows.
		ReDim objArray(tv.GetNodeCount(True) - 1, 0)
		Dim n As System.Windows.Forms.TreeNode
		For	Each n In tv.Nodes
			' Recursively write node text to the array
			PrintRecursive2(n, objArray, blnSuppressRows)
		Next n
		
		' Remove extraneous rows created by child nodes
		If blnSuppressRows = True Then
			Dim intRow, intCopyRow, intCol As Integer
			Dim blnSkip As Boolean
			Dim objTemp As Object
			' Find out how many rows (nodes) are null
			For intRow = 0 To UBound(objArray, 1)
				blnSkip = True
				For intCol = 0 To UBound(objArray, 2)
					If Trim(objArray(intRow, intCol)) = "" Then
					Else
						blnSkip = False
						Exit For
					End If
				Next intCol
				If blnSkip = True Then
					Exit For
				End If
			Next intRow
			' Make temporary array the correct size (to hold all rows that are NOT null)
			' and Copy all rows that are not null into temporary array
			objTemp = New Object(intRow - 1, UBound(objArray, 2)) {}
			For intCopyRow = 0 To intRow - 1
				For intCol = 0 To UBound(objArray, 2)
					objTemp(intCopyRow, intCol) = objArray(intCopyRow, intCol)
				Next intCol
			Next intCopyRow
			' Copy "real" array
			objArray = objTemp.Clone
		End If
		
		' Clean up variables used for calculations
		intIndentLevel = 0
		lRow = 0
		lCol = 0
		TreeViewToTwoDArray = 1
		Exit Function
RaiseError: 
		' Clean up variables used for calculations
		intIndentLevel = 0
		lRow = 0
		lCol = 0
		TreeViewToTwoDArray = -2
		
	End Function

End Class
