Option Compare Text

#Region "Imports"
Imports System.Math
Imports ADODB
#End Region

Partial Public Class Excel

#Region "Class Declarations"

	'Constant declarations for worksheet and row methods

#End Region

#Region "Worksheet Naming and Visibility Methods"

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : NameWorksheet	
	'   Description    : Allows the developer to specify (or change) a sheet name
	'
	'			strNewName			String	- New name of the sheet
	'			objWSheet			Object	- Worksheet name or object (produced from ShowWorksheet or AddWorksheet object)
	'			blnSwitchToExcel 	Boolean	- "True" brings Excel to foreground
	'
	' Returns   : 1 name changed, ERROR (<0) otherwise
	'
	' Calls     : Worksheets(xxx).Name	(method)
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function NameWorksheet(ByVal strNewName As String, Optional ByVal objWSheet As Object = Nothing, Optional ByVal blnSwitchToExcel As Boolean = False) As Short
		Dim WSRef As Object
		Dim objType As Integer
		Dim blnIsValid As Boolean

		' After this, every error continues at the next line. Err is read after Activate (-2) and
		' after the rename (-3).
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			' All methods share -1 for "IsExcelUp returned False". Further negative codes are
			' specific to each method.
			NameWorksheet = -1			' Excel Is Not running
			Exit Function
		End If

		' What kind of subscript are we dealing with? Determine and check value to
		' be sure name actually exists in this workbook's worksheet collection	
		objWorkbook.Activate( )	 		' Bring workbook to foreground
		' Resume Next kept execution going, so a nonzero Err.Number here is the only sign that
		' Activate failed.
		if Err.Number <> 0 Then			' Oops, error in .Activate
			NameWorksheet = -2			' Specific error code
			Exit Function
		End If

		' Only a non-empty String (a sheet name) or a value VarType reports as vbInteger and above
		' zero (a 1-based index) counts as valid. Anything else, including Nothing, falls to Case
		' Else.
		objType = VarType(objWSheet)				' Type parameter passed
		Select Case objType
			Case vbString								' ..by name
				If Len(objWSheet) > 0 Then
					blnIsValid  = True
				Else
					blnIsValid = False
				End If
			Case vbInteger								' ..by index
				If objWSheet > 0 Then							
					blnIsValid  = True
				Else
					blnIsValid  = False
				End If
			Case Else
				blnIsValid = False
		End Select

		' blnIsValid reflects only the type and sign of the argument. Whether the sheet exists is
		' left to Worksheets(), and its failure is absorbed by Resume Next.
		If blnIsValid Then								' Name exists in WS collection
			WSRef = objWorkbook.Worksheets (objWSheet)
			WSRef.Name = strNewName						' Change name of sheet
		Else											' Name is invalid
			' This branch stores the sheet in the class-level objWorksheet. Later calls that
			' default to objWorksheet then act on this sheet. A sheet object is stored as it is,
			' and with no sheet given the current one is renamed.
			If VarType(objWSheet) <> vbObject Then
				objWorksheet = objWorkbook.Worksheets (objWSheet)
			ElseIf Not objWSheet Is Nothing Then
				objWorksheet = objWSheet
			End If
			objWorksheet.Name = strNewName				' Change name of sheet
		End If
		If Err.Number <> 0 Then NameWorksheet = -3 : Exit Function	' No such sheet, or the name is taken

		' AppActivate finds the window by its title, which is why the application Caption is
		' passed.
		If blnSwitchToExcel Then AppActivate(objExcel.Caption)	' Bring object view to foreground

		NameWorksheet = 1

		'=====================================================================================================================

	End Function

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnhideColumn	
	'   Description    : Returns column to the display; .VBX not longer necessary
	'
	' Returns   : 1 column is unhidden, ERROR (<0) otherwise
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function UnhideColumn(intCol As ColType) As Short
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			UnhideColumn = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnhideColumn = -2			' Specific error code
			Exit Function
		End If

		' 256 is the column count of a 97-2003 format sheet. Values above it return -3 without
		' touching Excel.
		If intCol < 0 Or intCol > MAX_COLS Then
			UnhideColumn = -3			' Column number out of range
			Exit Function
		End If

		' This acts on objWorksheet, not on ActiveSheet. An error here is reported as -4.
		objWorksheet.Columns (intCol).Hidden = False
		If Err.Number <> 0 Then
			UnhideColumn = -4
		Else
			UnhideColumn = 1
		End If

		'=====================================================================================================================

	End Function

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnhideRow	
	'   Description    : Returns row to the display; .VBX not longer necessary
	'
	'			intRow	Integer	- # of row to be unhidden
	'
	' Returns   : 1 row is unhidden, ERROR (<0) otherwise
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
    Public Function UnhideRow(ByVal intRow As Integer) As Short
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			UnhideRow = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnhideRow = -2			' Specific error code
			Exit Function
		End If

		' MAX_ROWS (65536) is the row count of a 97-2003 format sheet.
		If intRow < 0 Or intRow > MAX_ROWS Then
			UnhideRow = -3			' Row number out of range
			Exit Function
		End If

		objWorksheet.Rows (intRow).Hidden = False
		If Err.Number <> 0 Then
			UnhideRow = -4
		Else
			UnhideRow = 1
		End If

		'=====================================================================================================================

	End Function

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnhideWorksheet	
	'   Description    : Re-displays the specified sheet; .VBX not longer necessary
	'
	' Returns   : 1 sheet is unhidden, ERROR (<0) otherwise
	'
	' Calls     : Sheets(xxx).Visible	(property)
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function UnhideWorksheet(Optional ByVal objWSheet As Object = Nothing) As Short
		Dim blnIsValid As Boolean
		Dim intVarType As Short
		Dim WSRef As Object
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			UnhideWorksheet = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnhideWorksheet = -2			' Specific error code
			Exit Function
		End If

		' Nothing means "use objWorksheet as it stands".
		If objWSheet Is Nothing Then
			blnIsValid = False
		Else
			intVarType = VarType(objWSheet)				' Type parameter passed
			Select Case intVarType
				Case vbString								' ..by name
					If Len(objWSheet) > 0 Then
						blnIsValid = True
					Else
						blnIsValid = False
					End If
				Case vbInteger								' ..by index
					If objWSheet > 0 Then
						blnIsValid = True
					Else
						blnIsValid = False
					End If
				Case vbObject								' ..by object
					blnIsValid = True
				Case Else
					blnIsValid = False
			End Select
		End If

		If blnIsValid Then
			WSRef = If(intVarType = vbObject, objWSheet, objWorkbook.Worksheets (objWSheet))
			' -1 is xlSheetVisible. It also reveals a sheet set to xlSheetVeryHidden.
			WSRef.Visible = -1
		Else											' active worksheet is assumed
			objWorksheet.Visible = -1					' Show the specified sheet
		End If

		' One check covers both branches, so any failure in the lookup or the Visible assignment
		' returns -3.
		If Err.Number <> 0 Then							' Error occurred...
			UnhideWorksheet = -3
		Else
			UnhideWorksheet = 1
		End If

		'=====================================================================================================================

	End Function

#End Region

#Region "Split/Unsplit and Freeze/Unfreeze Methods"

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnsplitWindow	
	'   Description    : Used to clear spreadsheet splits in Excel.
	'
	' Returns   : 1 window has been unsplit, ERROR (<0) otherwise
	'
	' Calls     : Object.Windows(1) "SPLIT = y/n" "FROZEN = y/n"
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function UnsplitWindow() As Short
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			UnsplitWindow = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnsplitWindow = -2			' Specific error code
			Exit Function
		End If

		' Only the workbook's first window is changed. Other windows on the same workbook keep
		' their splits and frozen panes.
		objWorkbook.Windows (1).SplitRow = 0
		objWorkbook.Windows (1).SplitColumn = 0
		objWorkbook.Windows (1).Split = False			' This also unfreezes panes

		' Err keeps the last error raised, so a failure on any of the three lines above returns
		' -3.
		If Err.Number <> 0 Then
			UnsplitWindow = -3
		Else
			UnsplitWindow = 1
		End If

		'=====================================================================================================================

	End Function

#End Region

#Region "Worksheet Positioning Methods"

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : WorksheetCount	
	' 	Description    : Returns total # of worksheets in current workbook
	'
	' Returns   : No. of worksheets in current workbook
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function WorksheetCount() As Integer
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			WorksheetCount = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			WorksheetCount = -2			' Specific error code
			Exit Function
		End If

		' This counts worksheets only, because chart sheets belong to Sheets, not Worksheets. If
		' reading Count raises, the result stays at its default of 0. Negative values are error
		' codes, never counts.
		WorksheetCount = objWorkbook.Worksheets.Count

		'=====================================================================================================================

	End Function

#End Region

#Region "Protect and Unprotect Methods"

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnprotectWorksheet	
	'   Description    : Allows a worksheet to be modified.
	'
	'			objWSheet	Object	- Object or Index
	'			strPassword	String	- Required if sheet is protected w/Password
	'
	' Returns   : 1 worksheet is unprotected, ERROR (<0) otherwise
	'
	' Calls     : .Unprotect
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function UnprotectWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal strPassword As String = "") As Short
		Dim blnIsValid As Boolean
		Dim intVarType As Short
		Dim WSRef As Object

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		On Error Resume Next		' a stale Err from an earlier call would read as -2
		If Not IsExcelUp() Then
			UnprotectWorksheet = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnprotectWorksheet = -2			' Specific error code
			Exit Function
		End If
			
		' Don't know whether user wants to unprotect named or active sheet	
		On Error GoTo Unprotect_Err		' ignore errors, return as values

		' Nothing means the sheet currently active in objWorkbook.
		If objWSheet Is Nothing Then
			blnIsValid = False
		Else
			intVarType = VarType(objWSheet)				' Type parameter passed
			Select Case intVarType
				Case vbString								' ..by name
					If Len(objWSheet) > 0 Then
						blnIsValid = True
					Else
						blnIsValid = False
					End If
				Case vbInteger								' ..by index
					If objWSheet > 0 Then
						blnIsValid = True
					Else
						blnIsValid = False
					End If
				Case vbObject								' ..by object
					blnIsValid = True
				Case Else
					blnIsValid = False
			End Select
		End If

		If blnIsValid Then
			WSRef = If(intVarType = vbObject, objWSheet, objWorkbook.Worksheets (objWSheet))
			' With an empty password, Unprotect is called without the Password argument.
			If Len (strPassword) <> 0 Then
				WSRef.Unprotect (Password:=strPassword)
			Else
				WSRef.Unprotect ()							
			End If
		Else												' active worksheet is assumed
			' This also stores ActiveSheet in objWorksheet, so later calls that default to
			' objWorksheet target this sheet. UnhideWorksheet, by contrast, uses objWorksheet as
			' it stands and does not read ActiveSheet.
			objWorksheet = objWorkbook.ActiveSheet 			
			If Len (strPassword) <> 0 Then
				objWorksheet.Unprotect (Password:=strPassword)
			Else
				objWorksheet.Unprotect ()							' Unprotect worksheet
			End If
		End If

		UnprotectWorksheet = 1
		Exit Function

' Every error after On Error GoTo lands here as -3, including a missing sheet and a wrong or
' missing password.
Unprotect_Err:

		UnprotectWorksheet = -3

		'=====================================================================================================================

	End Function

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnprotectWorkbook	
	'   Description    : Allows a workbook to be modified.
	'
	'			objWBook	Object	- Object or Index
	'			strPassword	String	- Required if workbook is protected w/Password
	'
	' Returns   : 1 workbook is unprotected, ERROR (<0) otherwise
	'
	' Calls     : .Unprotect
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function UnprotectWorkbook(Optional ByVal objWBook As Object = Nothing, Optional ByVal strPassword As String = "") As Short
		Dim blnIsValid As Boolean
		Dim intVarType As Short
		Dim WSRef As Object

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		On Error Resume Next		' a stale Err from an earlier call would read as -2
		If Not IsExcelUp() Then
			UnprotectWorkbook = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnprotectWorkbook = -2			' Specific error code
			Exit Function
		End If

		' Don't know whether user wants to unprotect named or active book	
		On Error GoTo Unprotect_Err		' ignore errors, return as values

		If objWBook Is Nothing Then
			blnIsValid = False
		Else
			intVarType = VarType(objWBook)				' Type parameter passed
			Select Case intVarType
				Case vbString								' ..by name
					If Len(objWBook) > 0 Then
						blnIsValid = True
					Else
						blnIsValid = False
					End If
				Case vbInteger								' ..by index
					If objWBook > 0 Then
						blnIsValid = True
					Else
						blnIsValid = False
					End If
				Case vbObject								' ..by object
					blnIsValid = True
				Case Else
					blnIsValid = False
			End Select
		End If

		If blnIsValid Then
			' The argument is resolved against all open workbooks in objExcel, not only
			' objWorkbook. An index is a position among the open workbooks.
			WSRef = If(intVarType = vbObject, objWBook, objExcel.Workbooks (objWBook))
			If Len (strPassword) <> 0 Then
				WSRef.Unprotect (Password:=strPassword)
			Else
				WSRef.Unprotect ()
			End If
		Else												' active workbook is assumed
			' Nothing here means objWorkbook, which the Activate call above made the active
			' workbook.
			If Len (strPassword) <> 0 Then
				objWorkbook.Unprotect (Password:=strPassword)
			Else
				objWorkbook.Unprotect( )			' Unprotect workbook
			End If
		End If

		UnprotectWorkbook = 1				
		Exit Function

Unprotect_Err:

		UnprotectWorkbook = -3

		'========================================================================================================================================

	End Function

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnlockRange	
	'   Description    : Removes the protected state from a worksheet cell/range.
	'
	'			strRange	String	- ranges to be unprotected (unlocked)
	'
	' Returns   : 1 specified range is unlocked, ERROR (<0) otherwise
	'
	' Calls     : Worksheet.Range.Locked	(property)
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
    Public Function UnlockRange(ByVal strRange As String) As Short
		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			UnlockRange = -1			' Excel Is Not running
			Exit Function
		End If

		objWorkbook.Activate( )	 		' Bring workbook to foreground
		if Err.Number <> 0 Then			' Oops, error in .Activate
			UnlockRange = -2			' Specific error code
			Exit Function
		End If

		' strRange is any reference the Range property accepts, for example "A1:B5". The cells are
		' on objWorksheet. Locked matters only once the sheet is protected. On a protected sheet
		' this assignment fails and returns -3, so unprotect first.
		objWorksheet.Range (strRange).Locked = False	' Unlock defined range
		If Err.Number <> 0 Then
			UnlockRange = -3
		Else
			UnlockRange = 1
		End If

		'=====================================================================================================================

	End Function

#End Region

#Region "Excel Visibility Methods"

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   Procedure Name : UnhideExcel	
	'   Description    : Re-displays the Excel application window.
	'
	' Returns   : 1 application window is visible, ERROR (<0) otherwise
	'
	' Calls     : Application.Visible	(property)
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	Public Function UnhideExcel() As Short

		On Error Resume Next		' ignore errors, return as values

		'=====================================================================================================================
		'	Check for Excel.  If not running, bail back out
		'=====================================================================================================================

		If Not IsExcelUp() Then
			UnhideExcel = -1			' Excel Is Not running
			Exit Function
		End If

		' There is no Activate step here, so -2 in this function means setting Visible failed.
		' Elsewhere -2 means activation failed. Visible only shows the window and does not bring
		' it to the front.
		objExcel.Visible = True
		If Err.Number <> 0 Then
			UnhideExcel = -2
		Else
			UnhideExcel = 1
		End If

		'=====================================================================================================================

	End Function

#End Region

End Class
