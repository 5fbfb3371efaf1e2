Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB


Partial Public Class Excel
       '*************************************************************
       '*Declarations
       '*************************************************************
       'Excel Object

       'Workbook Object.

       'WorkSheet object.

       'The maximum number of rows to get data from Range objects.

       '*************************************************************
       '* These variables are used in the connection string to open.
       '* a new excel workbook with ADO. See the OpenWorkbookADO method
       '* for more.
       '*Declarations
       '*************************************************************
	
	''' <summary>
	''' Recalculates one worksheet of the active workbook, chosen by name or by number, or the
	''' current worksheet when no usable argument is given. Returns 1 on success or a negative
	''' code as listed below.
	''' </summary>
	Public Function CalculateWorksheet(Optional ByVal objWSheet As Object = Nothing) As Short
           On Error Resume Next

           Dim i_WSNum As Boolean
		
		Dim intSWType As Integer
		
		
		'Return Values:
		'Returns 1 if successful, or
		'-1 if Excel not running, or
		'-2 if can't activate workbook, or
		'-3 if worksheet not calculated
           If Not IsExcelUp() Then
			CalculateWorksheet = -1
			Exit Function
		End If
		
		'Activate workbook
		objWorkbook.Activate()

           ' These checks only work because On Error Resume Next keeps execution going after a
           ' failed call and leaves Err set.
           If Err.Number Then
			CalculateWorksheet = -2
			Exit Function
		End If

           ' VariantType.Integer matches only a 32-bit Integer. A Short or Long sheet number
           ' falls to Case Else, so the current worksheet is calculated instead.
           intSWType = VB.VarType(objWSheet)

           Select Case intSWType
           Case VariantType.String

               ' An empty name is not treated as a sheet index; it falls back to the current
               ' worksheet.
               If Len(objWSheet) > 0 Then
                   i_WSNum = True
               Else
                   i_WSNum = False
               End If
           Case VariantType.Integer
               If objWSheet > 0 Then
                   i_WSNum = True
               Else
                   i_WSNum = False
               End If
           Case Else
               i_WSNum = False
           End Select

           If i_WSNum = True Then
               objWorkbook.Worksheets(objWSheet).Calculate()
           Else
               objWorksheet.Calculate()
           End If

           If Err.Number Then
               CalculateWorksheet = -3
               Exit Function
           Else
               CalculateWorksheet = 1
               Exit Function
           End If
		
		
	End Function
	
	Public Function CenterPage(ByVal intCenter As CenterType, ByVal blnCenter As Boolean) As Short
		On Error Resume Next
		
		'Return Values:
		'Returns 1 if successful, or
		'-1 if Excel not running, or
		'-2 if can't activate workbook, or
		'-3 if invalid intCenter, or
		'-4 if can't set page centering
		If Not IsExcelUp() Then
			CenterPage = -1
			Exit Function
		End If
		'Activate workbook
		objWorkbook.Activate()
		If Err.Number Then
			CenterPage = -2
			Exit Function
		End If
		
		' Only 0 and 1 pass. The Select Case below handles exactly the two CenterType members.
		If intCenter < 0 Or intCenter > 1 Then
			CenterPage = -3
			Exit Function
		End If
		
		Select Case intCenter
			Case Excel.CenterType.xloCenterVertically
				objWorksheet.PageSetup.CenterVertically = blnCenter
			Case Excel.CenterType.xloCenterHorizontally
				objWorksheet.PageSetup.CenterHorizontally = blnCenter
		End Select
		
		If Err.Number Then
			CenterPage = -4
			Exit Function
		Else
			CenterPage = 1
			Exit Function
		End If
		
	End Function
	
	Public Function CheckSpelling() As Short
		
		'Return Values:
		'1 If successful
		'-1 if Excel not running, or
		'-2 if can't activate workbook, or
		'-3 if CheckSpelling method failed.
		
		On Error Resume Next
		If Not IsExcelUp() Then
			CheckSpelling = -1
			Exit Function 'Exit Function with error value
		End If
		
		'Activate workbook
		objWorkbook.Activate()
		If Err.Number Then
			CheckSpelling = -2
			Exit Function 'Exit Function with error value
		End If
		
		objWorksheet.CheckSpelling()
		
		If Err.Number Then
			CheckSpelling = -3
			Exit Function 'Exit Function with error value
		Else
			CheckSpelling = 1
			Exit Function
		End If
		
	End Function
	
	Public Function ClearCellComments(ByVal strRange As String) As Short
           On Error Resume Next
		
		'Return Values:
		'Returns 1 if successful, or
		'-1 if Excel not running, or
		'-2 if can't activate workbook, or
		'-3 if can't clear the comments
		
		If Not IsExcelUp() Then
			ClearCellComments = -1
			Exit Function
		End If
		'Activate workbook
		objWorkbook.Activate()
		If Err.Number Then
			ClearCellComments = -2
			Exit Function 'Exit Function with error value
		End If
		
		objWorksheet.Range(strRange).ClearComments()
		
		If Err.Number Then
			ClearCellComments = -3
			Exit Function 'Exit Function with error value
		Else
			ClearCellComments = 1
			Exit Function
		End If
		
		
	End Function
	
	Public Function ClearCellFormats(ByVal strRange As String) As Short
           On Error Resume Next
		
		'Return Values:
		'Returns 1 if successful, or
		'-1 if Excel not running, or
		'-2 if can't activate workbook, or
		'-3 if can't clear the formats
		
		If Not IsExcelUp() Then
			ClearCellFormats = -1
			Exit Function
		End If
		'Activate workbook
		objWorkbook.Activate()
		If Err.Number Then
			ClearCellFormats = -2
			Exit Function 'Exit Function with error value
		End If
		
		objWorksheet.Range(strRange).ClearFormats()
		
		If Err.Number Then
			ClearCellFormats = -3
			Exit Function 'Exit Function with error value
		Else
			ClearCellFormats = 1
			Exit Function
		End If
		
		
	End Function
	
	Public Function ClearCells(ByVal strRange As String) As Short
           On Error Resume Next
		
		'Return Values:
		'Returns 1 if successful, or
		'-1 if Excel not running, or
		'-2 if can't activate workbook, or
		'-3 if can't clear the contents
		
		If Not IsExcelUp() Then
			ClearCells = -1
			Exit Function
		End If
		
		'Activate workbook
		objWorkbook.Activate()
		If Err.Number Then
			ClearCells = -2
			Exit Function 'Exit Function with error value
		End If
		
		objWorksheet.Range(strRange).ClearContents()
		
		If Err.Number Then
			ClearCells = -3
			Exit Function 'Exit Function with error value
		Else
			ClearCells = 1
			Exit Function
		End If
		
		
	End Function
	
	''' <summary>
	''' Closes the workbook without activating it first. blnSave decides whether changes are
	''' kept.
	''' </summary>
	Public Function CloseWorkbook(ByVal blnSave As Boolean) As Short
           On Error Resume Next
		
		'Return Values:
		'Returns 1 if successful, or
		'-1 if Excel not running, or
		'-2 if can't close workbook
		
		If Not IsExcelUp() Then
			CloseWorkbook = -1
			Exit Function
		End If
		
		' Alerts are turned off so Close does not show a save prompt. Nothing here turns them
		' back on.
		objExcel.DisplayAlerts = False
		objWorkbook.Close(blnSave)
		
		If Err.Number Then
               CloseWorkbook = -2
           Else
               CloseWorkbook = 1
           End If
		
	End Function
	
	''' <summary>
	''' Writes each collection item to its own cell, starting at intRow and intCol and stepping
	''' one cell per item in intDirection.
	''' </summary>
	Public Function CollectionToExcel(ByVal cl As Collection, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDirection As DirectionType = DirectionType.xloDown) As Short
           On Error Resume Next

           Dim vntData As Object
           '
           'Return Values:
           'Returns 1 if successful, or
           '-1 if Excel not running
           '-2 if can't activate workbook
           '-3 if invalid collection object
           '-4 if invalid row or column
           '-5 if can't write to cell

           If Not IsExcelUp() Then
               CollectionToExcel = -1
               Exit Function
           End If
           'Activate workbook
           objWorkbook.Activate()
           If Err.Number Then
               CollectionToExcel = -2
               Exit Function 'Exit Function with error value
           End If

           If TypeOf cl Is Collection Then
           Else
               CollectionToExcel = -3
               Exit Function 'Exit Function with error value
           End If

		'Validate Row and Column input arguments
		If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
			CollectionToExcel = -4
			Exit Function 'Exit Function with error value
		End If
		
		'Validate Direction argument, insure a valid direction
		If intDirection < 0 Or intDirection > 3 Then
			' An out-of-range direction is replaced with Down rather than being rejected.
			intDirection = DirectionType.xloDown
		End If
		
		'Initialize Row and Column count, used when reading multiple
		'values from the worksheet.
		m_lngRows = 0
		' After the loop these hold the size of the block written. For example, 3 items
		' written down give 3 rows and 1 column. An empty collection leaves both at 0.
		m_lngCols = 0
		
		
		'Cycle through and write the column values. Some column values
		'may be empty.
		'---------------------------
           For Each vntData In cl
               ' A failed write returns -5. Cells written before it keep their values.
               objWorksheet.Cells(intRow, intCol).Value = vntData

               If Err.Number Then
                   CollectionToExcel = -5
                   Exit Function 'Exit Function with error value
               End If

               ' Up and Left moves are not checked against the bounds again. Stepping past row 1
               ' or column 1 makes the next write fail and return -5.
               Select Case intDirection
                   Case DirectionType.xloDown
                       m_lngCols = 1
                       m_lngRows = m_lngRows + 1
                       intRow = intRow + 1
                   Case DirectionType.xloRight
                       m_lngRows = 1
                       m_lngCols = m_lngCols + 1
                       intCol = CInt(intCol) + 1
                   Case DirectionType.xloUp
                       m_lngCols = 1
                       m_lngRows = m_lngRows + 1
                       intRow = intRow - 1
                   Case DirectionType.xloLeft
                       m_lngRows = 1
                       m_lngCols = m_lngCols + 1
                       intCol = CInt(intCol) - 1
               End Select

           Next vntData
           '**************************************************************************
		
		'Successful
		CollectionToExcel = 1
		
	End Function
	
	''' <summary>
	''' Copies the collection items, in order, into a zero-based array. Returns 1, or -1, -2 or
	''' -3 as listed below.
	''' </summary>
	Public Function CollectionToOneDArray(ByVal cl As Collection, ByRef objArray As Object) As Short
		'This function the elements of a collection into a one column one
		'dimensional array. For example, if there were three elements, element
		'1 would be in row (0,0), element two would be in row (1,0), etc. This
		'array can then be loaded into an Excel worksheet in one function call.
		
		Dim count As Integer
		Dim vntData As Object
           On Error GoTo ErrorHandler
		
		'Returns -1 if collection is not a collection object.
		'Returns -2 if array is not an array.
		'Returns -3 if any failure.
		'Return 1 if successful.
           If TypeOf cl Is Collection Then
           Else
               CollectionToOneDArray = -1
               Exit Function
           End If
           ' The array argument passes only when VarType reports Object. Any other variant type
           ' returns -2 before anything is changed.
           If VarType(objArray).ToString() <> "Object" Then
               CollectionToOneDArray = -2
               Exit Function
           End If

           ' Three items give indices 0 to 2. An empty collection gives ReDim(-1), an empty
           ' array, and still returns 1.
           ReDim objArray(cl.Count - 1)
           count = 0

           For Each vntData In cl
               objArray(count) = vntData
               count = count + 1
           Next vntData

           CollectionToOneDArray = 1
           Exit Function

ErrorHandler:
           CollectionToOneDArray = -3
           Exit Function
		
	End Function
	
	''' <summary>
	''' Copies the combo box item texts into a zero-based array in list order. cb is late bound,
	''' so any object without a usable Items list ends in the error handler and returns -2.
	''' </summary>
	Public Function ComboBoxToOneDArray(ByVal cb As Object, ByRef objArray As Object) As Short
		'This function loads the items values of a combo box into a one column
		'one dimensional array. For example, if there were three items Item 1
		'in row (0,0), Item 2 in row (1,0), etc. This
		'array can then be loaded into an Excel worksheet in one function call.
		
		Dim count As Integer
           On Error GoTo ErrorHandler
		
		'Returns -1 if array is not an array.
		'Returns -2 if any failure.
		'Return 1 if successful.
           If VarType(objArray).ToString() <> "Object" Then
               ComboBoxToOneDArray = -1
               Exit Function
		End If
		
		ReDim objArray(cb.Items.Count - 1)
		
		count = 0
		
		For count = 0 To cb.Items.Count - 1
			' Each entry holds the item's ToString text, not the item object itself.
			objArray(count) = cb.Items(count).ToString()
		Next 
		
		ComboBoxToOneDArray = 1
           Exit Function

ErrorHandler:
           ComboBoxToOneDArray = -2
           Exit Function
		
	End Function
	
End Class
