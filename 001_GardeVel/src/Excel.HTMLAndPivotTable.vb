' Exports the wrapped workbook or its worksheet to HTML and builds pivot tables, with array sort
' helpers alongside. Each public function first checks IsExcelUp, then activates objWorkbook, and
' returns a Short status: 1 on success, -1 when IsExcelUp fails, -2 when activation raises an
' error, and other negative codes for bad arguments or errors caught at the Failed label. Option
' Compare Text makes string comparisons here, including the sort compares and Select Case,
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel


#Region "Templates"

    ''' <summary>
    ''' Median-of-three quicksort over vArray(iMin..iMax) that recurses only while the span exceeds
    ''' iSplit, so shorter spans are left unsorted; with iSplit 4, iMin 0 and iMax 3 it returns at
    ''' once.
    ''' </summary>
    Private Sub TriQuickSortAny2(ByRef vArray As Object, ByVal iSplit As Integer, ByVal iMin As Integer, ByVal iMax As Integer)
        Dim iMid As Integer
        Dim vX As Object
        Dim vTemp As Object
        Dim vTemp2 As Object
        Dim iRight As Integer

        If (iMax - iMin) > iSplit Then

            ' CInt rounds halves to even, so iMin 0 and iMax 3 give 1.5, which becomes 2.
            iMid = CInt((iMax + iMin) / 2)

            ' These three compare-and-swaps order the values so that vArray(iMin) <= vArray(iMid)
            ' <= vArray(iMax), which keeps the inner scans below from running past either end.
            If vArray(iMin) > vArray(iMid) Then
                vTemp = vArray(iMin)
                vTemp2 = vArray(iMid)
                ' The values are swapped in locals and then written back to their array slots.
                Call Me.SwapAny(vTemp, vTemp2)
                vArray(iMid) = vTemp2
                vArray(iMin) = vTemp
            End If

            If vArray(iMin) > vArray(iMax) Then
                vTemp = vArray(iMin)
                vTemp2 = vArray(iMax)
                Call Me.SwapAny(vTemp, vTemp2)
                vArray(iMax) = vTemp2
                vArray(iMin) = vTemp
            End If

            If vArray(iMid) > vArray(iMax) Then
                vTemp = vArray(iMid)
                vTemp2 = vArray(iMax)
                Call Me.SwapAny(vTemp, vTemp2)
                vArray(iMax) = vTemp2
                vArray(iMid) = vTemp
            End If

            ' The median is parked at iMax-1 as the pivot vX, so partitioning only has to cover
            ' iMin+1 to iMax-2.
            iRight = iMax - 1

            vTemp = vArray(iMid)
            vTemp2 = vArray(iRight)
            Call Me.SwapAny(vTemp, vTemp2)
            vArray(iRight) = vTemp2
            vArray(iMid) = vTemp

            iMid = iMin
            vX = vArray(iRight)

            ' The left scan stops at an element >= pivot and the right scan at one <= pivot;
            ' out-of-place pairs are swapped until the indexes cross.
            Do
                Do
                    iMid = iMid + 1
                Loop While vArray(iMid) < vX

                Do
                    iRight = iRight - 1
                Loop While vArray(iRight) > vX

                If iRight < iMid Then Exit Do

                vTemp = vArray(iMid)
                vTemp2 = vArray(iRight)
                Call Me.SwapAny(vTemp, vTemp2)
                vArray(iRight) = vTemp2
                vArray(iMid) = vTemp

            Loop

            ' This puts the pivot back at iMid, its final position, so the two recursive calls
            ' leave it out.
            vTemp = vArray(iMid)
            vTemp2 = vArray(iMax - 1)
            Call Me.SwapAny(vTemp, vTemp2)
            vArray(iMax - 1) = vTemp2
            vArray(iMid) = vTemp

            Call Me.TriQuickSortAny2(vArray, iSplit, iMin, iRight)
            Call Me.TriQuickSortAny2(vArray, iSplit, iMid + 1, iMax)

        End If

    End Sub

    ''' <summary>
    ''' Shifts each larger element one slot right and drops vX into the gap; because the test is
    ''' &lt;=, equal values keep their order. For [3,1]: j=1, vX=1, 3 shifts to slot 1, the loop
    ''' ends with i=0, and slot 0 gets 1.
    ''' </summary>
    Private Sub InsertionSortAny(ByRef vArray As Object, ByVal iMin As Integer, ByVal iMax As Integer)
        Dim vX As Object
        Dim i As Integer
        Dim j As Integer

        For j = iMin + 1 To iMax
            vX = vArray(j)

            For i = j To iMin + 1 Step -1
                If vArray(i - 1) <= vX Then Exit For

                vArray(i) = vArray(i - 1)
            Next i
            vArray(i) = vX
        Next j
    End Sub

    Private Sub SwapAny(ByRef v1 As Object, ByRef v2 As Object)
        Dim Temp As Object

        Temp = v1
        v1 = v2
        v2 = Temp
    End Sub

#End Region

#Region "Public Procedures"

    ''' <summary>
    ''' Saves the whole workbook or only objWorksheet in format 44 (HTML), deleting any existing
    ''' file first; any error after activation returns -3.
    ''' </summary>
    Public Function CreateHTML(ByVal strHTMLFile As String, Optional ByVal blnWorkbook As Boolean = False) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            CreateHTML = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number Then
            CreateHTML = -2
            Exit Function
        End If

        On Error GoTo Failed

        If FileExists(strHTMLFile) Then Kill(strHTMLFile)

        If blnWorkbook Then
            objWorkbook.SaveAs(strHTMLFile, 44) 'xlHtml
        Else
            objWorksheet.SaveAs(strHTMLFile, 44) 'xlHtml
        End If

        CreateHTML = 1
        Exit Function

Failed:

        CreateHTML = -3

    End Function

    ''' <summary>
    ''' "used_range" and "print_range" select source types 1 and 2 with an empty range; any other
    ''' value uses type 4 and must be non-blank, or the function returns -3. Publish errors return
    ''' -4.
    ''' </summary>
    Public Function CreateHTMLfromSheet(ByVal strFile As String, ByVal strSheet As String, Optional ByVal strRange As String = "", Optional ByVal strTitle As String = "", Optional ByVal blnAddInteractivity As Boolean = False) As Short

        Dim intInteractivity As Integer

        On Error Resume Next

        If Not IsExcelUp() Then
            CreateHTMLfromSheet = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number Then
            CreateHTMLfromSheet = -2
            Exit Function
        End If

        On Error GoTo Failed

        Dim intType As Integer

        Select Case LCase(strRange)
            Case "used_range"
                strRange = ""
                intType = 1
            Case "print_range"
                strRange = ""
                intType = 2
            Case Else
                intType = 4
                If Trim(strRange) = "" Then
                    CreateHTMLfromSheet = -3
                    Exit Function
                End If
        End Select

        If blnAddInteractivity Then intInteractivity = 1

        ' UniqueFileName supplies the DivID argument, Publish(True) creates the output file, and
        ' AutoRepublish is turned off.
        With objWorkbook.PublishObjects.Add(intType, strFile, strSheet, strRange, intInteractivity, Me.UniqueFileName, strTitle)
            .Publish(True)
            .AutoRepublish = False
        End With

        CreateHTMLfromSheet = 1
        Exit Function

Failed:

        CreateHTMLfromSheet = -4

    End Function

    ''' <summary>
    ''' Draws a random whole number from 1 to 100,000,000, which fits in an Integer. It tries
    ''' another number while the Dir check on that name passes and returns the current number once
    ''' Err is set.
    ''' </summary>
    Private Function UniqueFileName() As String

        On Error Resume Next

        Dim l As Integer

TryNewone:

        Randomize()
        l = CInt(Int((100000000 * Rnd()) + 1))

        If Dir(l.ToString) Then

            If Err.Number Then GoTo Done Else GoTo TryNewone

        End If

Done:

        Return l.ToString

    End Function

#End Region

#Region " Pivot Table "

    ''' <summary>
    ''' Builds the table with PivotTableWizard using source type 1, then sets each named field's
    ''' orientation: 1 for rows, 2 for columns and 4 for data. A non-array field list returns -3,
    ''' and an unknown field name or wizard error returns -4.
    ''' </summary>
    Public Function CreatePivotTable(ByVal strSourceRange As String, ByVal strTargetRange As String, ByVal arrRowFields As Object, ByVal arrColumnFields As Object, ByVal arrPivotFields As Object, Optional ByVal strTableName As String = "MyPivotTable", Optional ByVal blnRowTotals As Boolean = True, Optional ByVal blnColumnTotals As Boolean = True, Optional ByVal blnSaveData As Boolean = True) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            CreatePivotTable = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number Then
            CreatePivotTable = -2
            Exit Function
        End If

        On Error GoTo Failed

        Dim i As Integer

        If Not IsArray(arrRowFields) Or Not IsArray(arrColumnFields) Or Not IsArray(arrPivotFields) Then
            CreatePivotTable = -3
            Exit Function
        End If

        With objExcel
            .ActiveSheet.PivotTableWizard(SourceType:=1, SourceData:=strSourceRange, TableDestination:=strTargetRange, TableName:=strTableName, RowGrand:=blnRowTotals, ColumnGrand:=blnColumnTotals, SaveData:=blnSaveData, HasAutoFormat:=True)

            'Row Fields

            For i = LBound(arrRowFields) To UBound(arrRowFields)
                ' The table is found by strTableName on the active sheet, so it must be the sheet
                ' the wizard placed it on.
                .ActiveSheet.PivotTables(strTableName).PivotFields(arrRowFields(i)).Orientation = 1
            Next i

            'Column Fields

            For i = LBound(arrColumnFields) To UBound(arrColumnFields)
                .ActiveSheet.PivotTables(strTableName).PivotFields(arrColumnFields(i)).Orientation = 2
            Next i

            For i = LBound(arrPivotFields) To UBound(arrPivotFields)
                .ActiveSheet.PivotTables(strTableName).PivotFields(arrPivotFields(i)).Orientation = 4
            Next i

        End With

        CreatePivotTable = 1
        Exit Function

Failed:

        CreatePivotTable = -4

    End Function

#End Region

End Class
