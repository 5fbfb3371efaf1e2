Option Compare Text

Partial Public Class Excel

    ''' <summary>
    ''' Builds an organisation chart from the outline of a Word document: each paragraph is one
    ''' box and its outline level its depth. See DrawOrgChart for the chart and the return codes.
    ''' </summary>
    Public Function CreateOrgChartFromOutline(ByVal strCell As String, ByVal strDocument As String, ByVal strTitle As String, _
        ByVal sngWidth As Single, ByVal sngLevelHeight As Single, ByVal intLineWeight As Integer, _
        ByVal strFont As String, ByVal intColor As Integer, Optional ByVal blnSwitchToExcel As Boolean = False) As Short

        Dim objWord As Object
        Dim objDoc As Object
        Dim blnWordUp As Boolean = True
        Dim sText() As String
        Dim iLevel() As Integer
        Dim i, n As Integer

        On Error Resume Next
        If Not IsExcelUp() Then Return -1
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If Dir(strDocument) = "" Then Return -3

        objWord = GetObject(, "Word.Application")
        If objWord Is Nothing Then
            Err.Clear()
            blnWordUp = False
            objWord = CreateObject("Word.Application")
        End If
        objDoc = objWord.Documents.Open(strDocument)
        If Err.Number <> 0 Then Return -3
        ReDim sText(objDoc.Paragraphs.Count)
        ReDim iLevel(objDoc.Paragraphs.Count)
        For i = 1 To objDoc.Paragraphs.Count
            sText(n) = Trim(Replace(objDoc.Paragraphs(i).Range.Text, vbCr, ""))
            iLevel(n) = objDoc.Paragraphs(i).OutlineLevel
            If sText(n) <> "" And iLevel(n) < 10 Then n += 1
        Next i
        objDoc.Close(False)
        If Not blnWordUp Then objWord.Quit(False)
        objDoc = Nothing
        objWord = Nothing
        If Err.Number <> 0 Then Return -4

        Return DrawOrgChart(strCell, strTitle, sText, iLevel, n, sngWidth, sngLevelHeight, intLineWeight, strFont, intColor, blnSwitchToExcel)
    End Function

    ''' <summary>
    ''' Builds an organisation chart from a text file: one entry a line, its fields split on
    ''' strDelimiter; the empty fields before the name give its depth (as TextFileToTreeView reads).
    ''' See DrawOrgChart for the chart and the return codes.
    ''' </summary>
    Public Function CreateOrgChartFromTextFile(ByVal strCell As String, ByVal strTextFile As String, ByVal strTitle As String, _
        ByVal sngWidth As Single, ByVal sngLevelHeight As Single, ByVal intLineWeight As Integer, _
        ByVal strFont As String, ByVal intColor As Integer, Optional ByVal blnSwitchToExcel As Boolean = False, _
        Optional ByVal strDelimiter As String = vbTab) As Short

        Dim sLines() As String
        Dim sFields() As String
        Dim sText() As String
        Dim iLevel() As Integer
        Dim i, j, n As Integer

        On Error Resume Next
        If Not IsExcelUp() Then Return -1
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If Len(strDelimiter) = 0 Or Dir(strTextFile) = "" Then Return -3

        sLines = IO.File.ReadAllLines(strTextFile)
        If Err.Number <> 0 Then Return -3
        ReDim sText(UBound(sLines))
        ReDim iLevel(UBound(sLines))
        For i = 0 To UBound(sLines)
            sFields = Split(sLines(i), strDelimiter)
            For j = 0 To UBound(sFields)
                If Trim(sFields(j)) <> "" Then
                    sText(n) = Trim(sFields(j))
                    iLevel(n) = j
                    n += 1
                    Exit For
                End If
            Next j
        Next i

        Return DrawOrgChart(strCell, strTitle, sText, iLevel, n, sngWidth, sngLevelHeight, intLineWeight, strFont, intColor, blnSwitchToExcel)
    End Function

    ''' <summary>
    ''' Draws the chart on a new worksheet, which becomes current: the title in strCell, then one
    ''' box a level below it for each entry, leaves side by side across sngWidth points and each
    ''' parent centred over its children, every box joined to its parent by a line of weight
    ''' intLineWeight in intColor. Returns 1 on success, -3 when no entry was read or strCell is
    ''' no cell, -4 on an error while drawing.
    ''' </summary>
    Private Function DrawOrgChart(ByVal strCell As String, ByVal strTitle As String, ByVal sText() As String, ByVal iLevel() As Integer, _
        ByVal n As Integer, ByVal sngWidth As Single, ByVal sngLevelHeight As Single, ByVal intLineWeight As Integer, _
        ByVal strFont As String, ByVal intColor As Integer, ByVal blnSwitchToExcel As Boolean) As Short

        Dim iParent(n) As Integer
        Dim sngX(n) As Single
        Dim iFirst(n) As Integer
        Dim iLast(n) As Integer
        Dim objBox(n) As Object
        Dim objCell As Object
        Dim sngSlot, sngTop, sngLeft As Single
        Dim i, j, intLeaves As Integer

        On Error Resume Next
        If n = 0 Or sngWidth <= 0 Or sngLevelHeight <= 0 Then Return -3

        'the parent of an entry is the nearest entry above it with a lower level
        For i = 0 To n - 1
            iParent(i) = -1
            iFirst(i) = -1
            For j = i - 1 To 0 Step -1
                If iLevel(j) < iLevel(i) Then iParent(i) = j : Exit For
            Next j
            If iParent(i) >= 0 Then
                If iFirst(iParent(i)) < 0 Then iFirst(iParent(i)) = i
                iLast(iParent(i)) = i
            End If
        Next i
        'leaves take the slots in order; a parent sits over the middle of its children
        For i = 0 To n - 1
            If iFirst(i) < 0 Then sngX(i) = intLeaves : intLeaves += 1
        Next i
        For i = n - 1 To 0 Step -1
            If iFirst(i) >= 0 Then sngX(i) = (sngX(iFirst(i)) + sngX(iLast(i))) / 2
        Next i

        objWorkbook.Worksheets.Add()
        objWorksheet = objWorkbook.ActiveSheet
        objCell = objWorksheet.Range(strCell)
        If Err.Number <> 0 Then Return -3

        On Error GoTo Error_label
        objCell.Value = strTitle
        objCell.Font.Name = strFont
        objCell.Font.Bold = True
        objCell.Font.Color = intColor
        sngSlot = sngWidth / intLeaves
        sngLeft = objCell.Left
        sngTop = objCell.Top + objCell.Height * 2
        For i = 0 To n - 1
            objBox(i) = objWorksheet.Shapes.AddShape(1, sngLeft + sngX(i) * sngSlot + sngSlot / 10, _
                sngTop + iLevel(i) * sngLevelHeight - iLevel(0) * sngLevelHeight, sngSlot * 0.8, sngLevelHeight / 2)
            objBox(i).TextFrame.Characters.Text = sText(i)
            objBox(i).TextFrame.Characters.Font.Name = strFont
            objBox(i).Line.ForeColor.RGB = intColor
            objBox(i).Line.Weight = intLineWeight
            If iParent(i) >= 0 Then
                With objWorksheet.Shapes.AddLine(objBox(iParent(i)).Left + objBox(iParent(i)).Width / 2, _
                    objBox(iParent(i)).Top + objBox(iParent(i)).Height, objBox(i).Left + objBox(i).Width / 2, objBox(i).Top)
                    .Line.ForeColor.RGB = intColor
                    .Line.Weight = intLineWeight
                End With
            End If
        Next i
        If blnSwitchToExcel Then SwitchToExcel()
        Return 1

Error_label:
        Return -4
    End Function

End Class
