Option Compare Text

Partial Public Class Excel

    Public Function AddWorksheet(Optional ByVal strWorksheet As String = "", Optional ByVal intInsert As InsertType = InsertType.xloBefore, Optional ByVal objWBook As Object = Nothing) As Short
        ' Errors do not stop the method. A failing line is skipped and Err keeps its number, so
        ' one check after a group of steps catches a failure in any of them. Results: 1 success,
        ' -1 Excel not running, -2 workbook could not be activated, -3 the operation failed.
        On Error Resume Next

        If IsExcelUp() = False Then
            AddWorksheet = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()

        'if we got an error then the workbook wasn't active
        If Err.Number <> 0 Then
            AddWorksheet = -2
            Exit Function
        End If

        'determine if they want to specify which workbook to work in
        Dim bWBGiven As Boolean
        ' Only a non-empty String or a positive Integer counts as a workbook reference. Any other
        ' value, including Nothing or a workbook object, falls back to objWorkbook.
        Select Case VarType(objWBook)
            Case VariantType.String
                If Len(objWBook) > 0 Then
                    bWBGiven = True
                Else
                    bWBGiven = False
                End If
            Case VariantType.Integer
                If objWBook > 0 Then
                    bWBGiven = True
                Else
                    bWBGiven = False
                End If
            Case VariantType.Single, VariantType.Currency, VariantType.Date
                bWBGiven = False
            Case Else
                bWBGiven = False
        End Select

        'add a worksheet
        If bWBGiven Then 'working in a specific workbook
            Dim objWb
            ' The reference is passed straight to the Workbooks collection, so a name or index
            ' that matches no open workbook raises an error that ends as -3.
            objWb = objExcel.Workbooks(objWBook)
            Select Case intInsert
                Case InsertType.xloBefore
                    ' Add with no arguments inserts the new sheet before the active sheet and
                    ' makes it active.
                    objWb.Worksheets.Add()
                Case InsertType.xloAfter
                    objWb.Worksheets.Add( _
                        After:=objWb.ActiveSheet)
                Case InsertType.xloEnd
                    objWb.Worksheets.Add.Move( _
                        After:=objWb.Worksheets(objWb.Worksheets.Count))
                Case Else
                    objWb.Worksheets.Add()
            End Select

            'if they want to give the new worksheet a name...
            If Len(strWorksheet) <> 0 Then objWb.ActiveSheet.Name = strWorksheet
        Else 'working in the active workbook
            Select Case intInsert
                Case InsertType.xloBefore
                    objWorkbook.Worksheets.Add()
                Case InsertType.xloAfter
                    objWorkbook.Worksheets.Add( _
                        After:=objWorkbook.ActiveSheet)
                Case InsertType.xloEnd
                    objWorkbook.Worksheets.Add.Move( _
                        After:=objWorkbook.Worksheets(objWorkbook.Worksheets.Count))
                Case Else
                    objWorkbook.Worksheets.Add()
            End Select

            'if they want to give the new worksheet a name...
            If Len(strWorksheet) <> 0 Then objWorkbook.ActiveSheet.Name = strWorksheet
        End If

        'test for error condition
        If Err.Number <> 0 Then
            AddWorksheet = -3
            Exit Function
        End If

        'make the new worksheet the object worksheet (in the workbook it was added to)
        objWorksheet = If(bWBGiven, objExcel.Workbooks(objWBook).ActiveSheet, objWorkbook.ActiveSheet)

        AddWorksheet = 1
    End Function

    Public Function AutoCompleteCells(ByVal strRange As String, _
        ByVal strCharacters As String) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            AutoCompleteCells = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()

        'if we got an error then the workbook wasn't active
        If Err.Number <> 0 Then
            AutoCompleteCells = -2
            Exit Function
        End If

        'set the setting
        objWorksheet.Range(strRange).Columns.AutoComplete(strCharacters)

        'test for error condition
        If Err.Number <> 0 Then
            AutoCompleteCells = -3
            Exit Function
        End If

        AutoCompleteCells = 1
    End Function

    Public Function AutoFillCells(ByVal strSourceRange As String, _
        ByVal strDestinationRange As String, _
        Optional ByVal intFillType As FillType = FillType.xloDefault) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            AutoFillCells = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()

        'if we got an error then the workbook wasn't active
        If Err.Number <> 0 Then
            AutoFillCells = -2
            Exit Function
        End If

        'verify the input value
        If intFillType < 0 _
            Or intFillType > 10 Then _
            intFillType = FillType.xloDefault

        'set the setting
        objWorksheet.Range(strSourceRange).Columns.AutoFill( _
            objWorksheet.Range(strDestinationRange), intFillType)

        'test for error condition
        If Err.Number <> 0 Then
            AutoFillCells = -3
            Exit Function
        End If

        AutoFillCells = 1
    End Function

    Public Function CalculateRange(ByVal strRange As String) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            CalculateRange = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()

        'if we got an error then the workbook wasn't active
        If Err.Number <> 0 Then
            CalculateRange = -2
            Exit Function
        End If

        objWorksheet.Range(strRange).Calculate()

        'test for error condition
        If Err.Number <> 0 Then
            CalculateRange = -3
            Exit Function
        End If

        CalculateRange = 1
    End Function

    Public Function CalculateWorkbook(Optional ByVal objWBook = Nothing) As Short
        On Error Resume Next


        If IsExcelUp() = False Then
            CalculateWorkbook = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()

        'if we got an error then the workbook wasn't active
        If Err.Number <> 0 Then
            CalculateWorkbook = -2
            Exit Function
        End If


        'determine if they want to specify which workbook to work in
        Dim bWBGiven As Boolean
        ' This applies the same workbook test as AddWorksheet: only a non-empty String or a
        ' positive Integer selects a named workbook.
        Select Case VarType(objWBook)
            Case VariantType.String
                If Len(objWBook) > 0 Then
                    bWBGiven = True
                Else
                    bWBGiven = False
                End If
            Case VariantType.Integer
                If objWBook > 0 Then
                    bWBGiven = True
                Else
                    bWBGiven = False
                End If
            Case VariantType.Single, VariantType.Currency, VariantType.Date
                bWBGiven = False
            Case Else
                bWBGiven = False
        End Select

        If bWBGiven Then
            Dim objWb
            objWb = objExcel.Workbooks(objWBook)

            objWb.Application.Calculate()

            'release the copy
            objWb = Nothing
        Else
            objWorkbook.Application.Calculate()
        End If

        'test for error condition
        If Err.Number <> 0 Then
            CalculateWorkbook = -3
            Exit Function
        End If

        CalculateWorkbook = 1
    End Function

    Public Function CalculateWorkbooks() As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            CalculateWorkbooks = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()

        'if we got an error then the workbook wasn't active
        If Err.Number <> 0 Then
            CalculateWorkbooks = -2
            Exit Function
        End If

        objExcel.Application.Calculate()

        'test for error condition
        If Err.Number <> 0 Then
            CalculateWorkbooks = -3
            Exit Function
        End If

        CalculateWorkbooks = 1
    End Function


End Class
