Option Compare Text

Partial Public Class Excel
#Region "Private Declarations and Win32 API Imports"
#Region "Win32 Constant Declarations"
#End Region
#End Region

#Region "Member Variables"
#End Region


#Region "3D Cell Shading Functions"

    ''' <summary>
    ''' Adds 3D Cell Shading to the specified range.  If no range is specified, the currently 
    ''' selected cell will be used.
    ''' </summary>
    ''' <param name="strRange">The range to add shading to (ex: "A1:D4", "A13")</param>
    ''' <param name="intEdge">MSExcel.Application.Border edge style</param>
    ''' <param name="lngWeight">MSExcel.Application.Border weight style</param>
    ''' <param name="blnEraseExistingBorders">Flag to denote if existing borders should be removed 
    ''' from the range</param>
    ''' <param name="intColor">Cell background color</param>
    ''' <returns>An Integer signifying success or failure:
    ''' <para>Negative One (-1): Excel is not running.</para>
    ''' <para>Negative Two (-2): The specified workbook name is not open.</para> 
    ''' <para>Negative Three (-3): A Microsoft Excel error occured.</para> 
    ''' <para>One (1): Success.</para>
    ''' </returns>
    Public Function Set3DCellShading(ByVal strRange As String, _
                                     Optional ByVal intEdge As EdgeType = EdgeType.xloRaised, _
                                     Optional ByVal lngWeight As WeightType = WeightType.xloMedium, _
                                     Optional ByVal blnEraseExistingBorders As Boolean = True, _
                                     Optional ByVal intColor As Integer = 12632256) As Short

        Dim objCell As Object
        Dim lngHighlight As Long
        Dim lngShadow As Long
        Dim row As Double, row2 As Double
        Dim col As Integer, col2 As Integer

        ' Errors are resumed here so a failed Activate can be read from Err.Number and
        ' reported as -2 instead of jumping to the -3 handler.
        On Error Resume Next

        ' If we can't find MS Excel in our MTS, return a -1.
        If Not IsExcelUp() Then
            Set3DCellShading = -1
            Exit Function
        End If

        ' Activate the specified workbook.
        objWorkbook.Activate()
        ' Any error from Activate, including an unset objWorkbook, is reported as -2.
        If Err.Number <> 0 Then
            Set3DCellShading = -2
            Exit Function
        End If

        ' From here on, any failure, such as an invalid range string, returns -3. Areas
        ' already shaded are not undone.
        On Error GoTo Set3DCellShading_Error

        ' Setup the line shading based on the intEdge parameter.  The "Highlight" color is used
        '   for the top and left borders, the "Shadow" color for the right and bottom borders.
        If intEdge <> EdgeType.xloRaised Then
            ' ColorIndex 16 is grey and 2 is white.
            lngHighlight = 16
            lngShadow = 2
        Else
            lngHighlight = 2
            lngShadow = 16
        End If

        ' Loop through the cells in the specified range.
        For Each objCell In objWorksheet.range(strRange).Areas
            ' Only the four outer edges of each area are cleared. Inner borders remain.
            If blnEraseExistingBorders = True Then
                ' Erase any existing cell borders.
                With objCell
                    .Borders(Excel.BorderEdges.xlEdgeLeft).LineStyle = EdgeStyle.xlNoLine
                    .Borders(Excel.BorderEdges.xlEdgeRight).LineStyle = EdgeStyle.xlNoLine
                    .Borders(Excel.BorderEdges.xlEdgeTop).LineStyle = EdgeStyle.xlNoLine
                    .Borders(Excel.BorderEdges.xlEdgeBottom).LineStyle = EdgeStyle.xlNoLine
                End With
            End If

            ' Store the left side corrdidate of the cell in the col variable.
            col = objCell.column
            ' Store the top corrdidate of the cell in the row variable.
            row = objCell.row
            ' Store the right side corrdidate of the cell in the col2 variable.
            col2 = col + objCell.Columns.Count - 1
            ' Store the bottom side corrdidate of the cell in the row2 variable.
            row2 = row + objCell.Rows.Count - 1

            '''''''''''''''''''''''' Left Border '''''''''''''''''''''''''''''''''
            ' Set the left border.
            With objWorksheet.range(objWorksheet.Cells(row, col), objWorksheet.Cells(row2, col)).Borders(Excel.BorderEdges.xlEdgeLeft)
                .Weight = lngWeight
                .ColorIndex = lngHighlight
            End With
            '''''''''''''''''''''''' End Left Border ''''''''''''''''''''''''''

            '''''''''''''''''''''''' Top Border '''''''''''''''''''''''''''''''''
            ' Set the top border.
            With objWorksheet.range(objWorksheet.Cells(row, col), objWorksheet.Cells(row, col2)).Borders(Excel.BorderEdges.xlEdgeTop)
                .Weight = lngWeight
                .ColorIndex = lngHighlight
            End With
            '''''''''''''''''''''''' End Top Border ''''''''''''''''''''''''''''

            '''''''''''''''''''''''' Right Border '''''''''''''''''''''''''''''''
            ' Set the right border.
            With objWorksheet.range(objWorksheet.Cells(row, col2), objWorksheet.Cells(row2, col2)).Borders(Excel.BorderEdges.xlEdgeRight)
                .Weight = lngWeight
                .ColorIndex = lngShadow
            End With
            '''''''''''''''''''''''' End Right Border ''''''''''''''''''''''''''

            '''''''''''''''''''''''' Bottom Border ''''''''''''''''''''''''''''''
            ' Set the bottom border.
            With objWorksheet.range(objWorksheet.Cells(row2, col), objWorksheet.Cells(row2, col2)).Borders(Excel.BorderEdges.xlEdgeBottom)
                .Weight = lngWeight
                .ColorIndex = lngShadow
            End With
            '''''''''''''''''''''''' End Bottom Border ''''''''''''''''''''''''

            ' Set the color of the cell.
            objCell.Interior.Color = intColor
        Next

        ' Success is returned only after every area has been framed and filled.
        Set3DCellShading = 1
        Exit Function

Set3DCellShading_Error:
        Set3DCellShading = -3
        Exit Function

    End Function

#End Region

End Class
