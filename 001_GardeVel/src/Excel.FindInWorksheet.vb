' Drives an already running Excel instance through late-bound objects: it splits text into
' columns, loads web data into the sheet through a query table, gathers special cells one merged
' area at a time, and finds and selects text. Each public function first checks IsExcelUp and
' activates objWorkbook, then works on objWorksheet, which the class holds. They return 1 on
' success, -1 when Excel is not up, -2 when activation fails, and -3 when the main step fails or
' nothing is found. FindInWorksheet also returns -4 for an error trapped after activation.
Option Compare Text
#Const ActiveX = True

#If ActiveX = True Then
#End If
Partial Public Class Excel


    'Text To Columns
    Function TextToColumns(ByVal strRange As String, ByVal strCell As String, Optional ByVal strDelimiter As String = ",") As Short
        ' Errors do not stop the function; Err.Number is read after each stage to choose the
        ' return code, so one check after the Select Case covers every delimiter branch.
        On Error Resume Next

        If IsExcelUp() = False Then
            TextToColumns = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            TextToColumns = -2
            Exit Function
        End If

        ' Comma, semicolon, space and tab each set their own delimiter flag; any other string goes
        ' through Other with OtherChar, so "|" becomes Other:=True, OtherChar:="|".
        Select Case strDelimiter
            Case Is = ","
                objWorksheet.range(strRange).TextToColumns(objWorksheet.range(strCell), 1, 1, True, Comma:=True)

            Case Is = ";"
                objWorksheet.range(strRange).TextToColumns(objWorksheet.range(strCell), 1, 1, True, Semicolon:=True)

            Case Is = " "
                objWorksheet.range(strRange).TextToColumns(objWorksheet.range(strCell), 1, 1, True, Space:=True)

            Case Is = vbTab
                ' The tab case passes its flag by position rather than by name.
                objWorksheet.range(strRange).TextToColumns(objWorksheet.range(strCell), 1, 1, True, True)

            Case Else
                objWorksheet.range(strRange).TextToColumns(objWorksheet.range(strCell), 1, 1, True, Other:=True, OtherChar:=strDelimiter)
        End Select

        If Err.Number <> 0 Then
            TextToColumns = -3
            Exit Function
        End If

        TextToColumns = 1
    End Function


    'Import Web Data Query To Excel
    Function URLtoExcel(ByVal strURL As String, ByVal strRange As String, _
                Optional ByVal intWebFormat As WebFormatType = WebFormatType.xloWebFormatAll, _
                Optional ByVal strTableName As String = "Web Table", _
                Optional ByVal intCellInsertion As CellInsertionType = CellInsertionType.xloOverwriteCells _
                ) As Short
        On Error Resume Next
        Dim qt As Object

        If IsExcelUp() = False Then
            URLtoExcel = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            URLtoExcel = -2
            Exit Function
        End If

        ' Values outside the accepted range fall back to the defaults, so a format of 5 becomes
        ' xloWebFormatAll and an insertion of 3 becomes xloOverwriteCells.
        If intWebFormat < 1 Or intWebFormat > 3 Then
            intWebFormat = WebFormatType.xloWebFormatAll
        End If

        If intCellInsertion < 0 Or intCellInsertion > 2 Then
            intCellInsertion = CellInsertionType.xloOverwriteCells
        End If

        ' The "URL;" prefix makes the connection a web query, and the data starts at strRange.
        qt = objWorksheet.QueryTables.Add(Connection:="URL;" & strURL, Destination:=objWorksheet.range(strRange))
        With qt
            .Name = strTableName
            .WebTables = "1"

            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .BackgroundQuery = False

            .RefreshStyle = intCellInsertion
            .SaveData = True
            .AdjustColumnWidth = True

            .WebSelectionType = 2
            .WebFormatting = intWebFormat
            .WebDisableRedirections = False

            ' The refresh runs in the foreground, so the data has arrived and any failure is in
            ' Err before the check below.
            .Refresh(BackgroundQuery:=False)
        End With
        qt = Nothing
        ' An address that cannot be reached, or a query that fails, leaves Err set.
        If Err.Number <> 0 Then
            URLtoExcel = -3
            Exit Function
        End If

        URLtoExcel = 1
    End Function


    'Returns the cells area with comments 
    Private Function GetCommentCells(ByVal wks As Object) As Object
        On Error Resume Next
        Dim cells As Object
        Dim c As Object

        Dim merged As String
        Dim result As Object

        ' SpecialCells on a single cell searches the sheet's used area.
        cells = wks.range("A1").SpecialCells(-4144)
        result = Nothing
        merged = ""

        For Each c In cells
            ' All cells of a merged area share one MergeArea address, so B2:C2 adds B2 and skips
            ' C2. Only a repeat of the address just before is skipped.
            If c.MergeArea.Address <> merged Then
                merged = c.MergeArea.Address
                ' The first cell starts the range, because Union needs two ranges to join.
                If result Is Nothing Then
                    result = c
                Else
                    result = objExcel.Union(c, result)
                End If
            End If
        Next c

        Return result
    End Function


    'Find a text in the worksheet, select the first cell that contains it and return its address in strCell
    Function FindInWorksheet(ByVal strTextToFind As String, _
                            Optional ByVal blnCaseSensitive As Boolean = False, _
                            Optional ByVal intCellData As CellDataType = CellDataType.xloValues, _
                            Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
                            Optional ByRef strCell As String = "" _
                            ) As Short
        On Error Resume Next
        Dim ur As Object

        If IsExcelUp() = False Then
            FindInWorksheet = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            FindInWorksheet = -2
            Exit Function
        End If

        ' From here any runtime error jumps to Fault and returns -4 instead of being skipped.
        On Error GoTo Fault
        Dim stradd As String
        ur = objWorksheet.UsedRange

        ' The search covers only the used range, and the match goes into the class field objRange,
        ' which is cleared once its address is taken.
        objRange = ur.Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)

        If Not objRange Is Nothing Then
            stradd = objRange.Address
            objWorksheet.Range(stradd).Select()
            ' strCell is ByRef, so the caller receives the address, for example "$B$4". On a miss
            ' it is left unchanged.
            strCell = stradd
            objRange = Nothing
        Else
            FindInWorksheet = -3
            Exit Function
        End If

        ur = Nothing
        FindInWorksheet = 1
        Exit Function

Fault:
        FindInWorksheet = -4
    End Function

End Class
#If ActiveX = True Then
#End If
