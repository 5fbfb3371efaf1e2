' Builds Excel charts from a range on the class's current worksheet and adds two small helpers.
' CreateChart adds a chart sheet after the last worksheet and runs the chart wizard on that range.
' When asked, it places the chart on the worksheet and positions and sizes its shape there. It
' reports the outcome as a short code rather than raising errors.
Option Compare Text
Imports VB = Microsoft.VisualBasic

Partial Public Class Excel

    ''' <summary>
    ''' Returns 1 on success, -1 when Excel is not up, -2 when the workbook cannot be activated, and
    ''' -3 when a step after the On Error GoTo fails.
    ''' </summary>
    Function CreateChart(ByVal strRange As String, Optional ByVal intChartType As ChartType = ChartType.xloLine, Optional ByVal intSeriesType As SeriesType = SeriesType.xloColumns, Optional ByVal intLocationType As LocationType = LocationType.xloLocationAsNewSheet, Optional ByVal intTopRow As Integer = 0, Optional ByVal intLeftCol As Integer = 0, Optional ByVal strSheet As String = "", Optional ByVal strTitle As String = "", Optional ByVal strCategoryTitle As String = "", Optional ByVal strValueTitle As String = "", Optional ByVal strExtraTitle As String = "", Optional ByVal intWidth As Integer = 0, Optional ByVal intHeight As Integer = 0) As Short
        Dim appChart As Object
        Dim objRange As Object
        Dim objChart As Object
        Dim strTemp As String
        ' Errors up to the chart's placement are ignored, except for the Err check right after
        ' activation.
        On Error Resume Next
        If Not IsExcelUp() Then
            CreateChart = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            CreateChart = -2
            Exit Function
        End If
        ' Out-of-range options fall back to defaults, so a top row or left column of 0 becomes 1
        ' and the later position checks see a nonzero value.
        If (intSeriesType < 1 Or intSeriesType > 2) Then intSeriesType = SeriesType.xloColumns
        If (intLocationType < 1 Or intLocationType > 2) Then intLocationType = LocationType.xloLocationAsNewSheet
        If (intTopRow < 1 Or intTopRow > MAX_ROWS) Then intTopRow = 1
        If (intLeftCol < 1 Or intLeftCol > MAX_COLS) Then intLeftCol = 1
        objRange = objWorksheet.Range(strRange)
        ' Moving the new chart after the last worksheet leaves it as the active chart read on the
        ' next line.
        objWorksheet.Parent.Charts.Add.Move(After:=objWorkbook.Worksheets(objWorkbook.Worksheets.Count))
        objChart = objWorkbook.ActiveChart
        appChart = objWorkbook.Sheets(objWorkbook.Worksheets.Count)
        With objChart
            .ChartWizard(objRange, intChartType, , intSeriesType, 1, 1, 1, strTitle, strCategoryTitle, strValueTitle, strExtraTitle)
            If intLocationType = LocationType.xloLocationAsObject Then
                .location(intLocationType, objWorksheet.Name)
            Else
                .location(intLocationType)
                If appChart Is Nothing Then .Name = appChart
            End If
        End With
        ' From here any error jumps to the cleanup label and yields -3.
        On Error GoTo Error_label
        If intLocationType = LocationType.xloLocationAsObject Then
            strTemp = objWorkbook.ActiveChart.Name
            ' Keeps the chart's name from the text "chart " onward, matched regardless of case, to
            ' find its shape; if that text is absent, Mid$ gets a start of 0 and fails.
            strTemp = VB.Mid$(strTemp, InStr(1, strTemp, "chart ", vbTextCompare))
            If appChart Is Nothing Then
                appChart.Shapes(strTemp).Copy()
                appChart.Shapes(strTemp).Delete()
                objWorksheet = objWorkbook.Sheets(appChart)
                objWorksheet.Activate()
                objWorksheet.Paste()
            End If
            strTemp = objWorkbook.ActiveChart.Name
            strTemp = VB.Mid$(strTemp, InStr(1, strTemp, "chart ", vbTextCompare))
            With objWorksheet.Shapes(strTemp)
                ' Nothing compares as 0 for an Integer, so each setting applies only when the
                ' value is nonzero.
                If intTopRow <> Nothing Then .top = objWorksheet.Rows(intTopRow).top
                If intLeftCol <> Nothing Then .left = objWorksheet.Columns(intLeftCol).left
                If intWidth <> Nothing Then .width = intWidth
                If intHeight <> Nothing Then .height = intHeight
            End With
        End If
        objChart = Nothing
        objRange = Nothing
        appChart = Nothing
        CreateChart = 1
        Exit Function
Error_label:
        objChart = Nothing
        objRange = Nothing
        appChart = Nothing
        CreateChart = -3
    End Function

    Private Function FileExists(ByVal FullPathAndFile As String) As Boolean
        Dim intTemp As Integer
        On Error Resume Next
        ' FileLen raises an error for a path it cannot read, and the Err check turns that into
        ' False.
        intTemp = VB.FileLen(FullPathAndFile)
        If Err.Number = 0 Then
            FileExists = True
        Else
            FileExists = False
        End If
    End Function

    Private Sub ReverseAnyArray(ByRef vArray As Object)
        Dim i As Integer
        Dim j As Integer
        If Not IsArray(vArray) Then Exit Sub
        i = LBound(vArray)
        j = UBound(vArray)
        ' Pairs the ends moving inward; bounds 0 to 4 pair 0 with 4 and 1 with 3 and leave 2,
        ' while one-element arrays are unchanged.
        Do While i < j
            SwapAny(vArray(i), vArray(j))
            i = i + 1
            j = j - 1
        Loop
    End Sub
End Class
