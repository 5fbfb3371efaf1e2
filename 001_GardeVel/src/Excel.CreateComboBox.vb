' Places a Forms combo box control on the worksheet over a chosen cell, links it to a cell, and
' fills its list from a sheet range or, failing that, from an array. It uses the shared
' objWorkbook and objWorksheet and needs IsExcelUp to pass first; otherwise it returns Nothing.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32.Registry

Partial Public Class Excel

    Public Function CreateComboBox(ByVal strListName As String, ByVal strLinkedCell As String, ByVal strPlacementCell As String, ByVal strListFillRange As String, Optional ByVal arrItems As System.Array = Nothing, Optional ByVal intPlacement As Excel.PlacementType = Excel.PlacementType.xloMoveAndSize, Optional ByVal intFontSize As Integer = 10, Optional ByVal strFont As String = "Arial", Optional ByVal blnFontBold As Boolean = False) As Object
        ' Errors after this point are skipped silently, so a partly configured control can still
        ' be returned.
        On Error Resume Next

        If IsExcelUp() = False Then Exit Function

        objWorkbook.Activate()
        If Err.Number Then Exit Function

        ' All four are Integer, so fractional point values from Excel are rounded.
        Dim intTop, intLeft, intWidth, intHeight As Integer

        ' The control is 2 points wider and 1 taller than the cell, e.g. a 48 by 15 cell gives 50
        ' by 16.
        intWidth = objWorksheet.range(strPlacementCell).width + 2
        intHeight = objWorksheet.range(strPlacementCell).height + 1
        intTop = objWorksheet.range(strPlacementCell).top
        intLeft = objWorksheet.range(strPlacementCell).left

        Dim objXl
        objXl = objWorksheet.OLEObjects.Add(ClassType:="Forms.ComboBox.1", Link:=False, DisplayAsIcon:=False, Left:=intLeft, Top:=intTop, Width:=intWidth, Height:=intHeight)

        ' The link, the fill range, the placement and the name belong to the control on the sheet
        ' (objXl); the rest to the combo box inside it.
        With objXl.object
            objXl.LinkedCell = strLinkedCell
            .AutoSize = False
            .ListRows = 12
            .SelectionMargin = False
            If Trim(strListFillRange) <> "" Then
                objXl.ListFillRange = strListFillRange
            End If
            objXl.Placement = intPlacement
            .ColumnCount = 1
            .ColumnWidths = 1
            With .Font
                .Name = strFont
                .Size = intFontSize
                .Bold = blnFontBold
            End With
        End With

        objXl.Name = strListName
        Dim i As Integer
        ' Array items are added only when no fill range was given.
        If Trim(strListFillRange) = "" And IsArray(arrItems) Then
            For i = LBound(arrItems) To UBound(arrItems)
                objXl.object.AddItem(CStr(arrItems(i)))
            Next
        End If


        Return objXl

    End Function


End Class
