' Applies one chosen operation in place to every element of a two- or three-dimensional array, and
' copies a worksheet range into a target range with paste-special options. Both array functions
' check their input, visit every element and pick the operation per element from intCompute. They
' return 1 on success, -1 if the input is not an array, -2 if a selector is out of range, and -3
' on any runtime error. CopyRange works through the class's shared objWorkbook and objWorksheet
' and reports each failing stage with its own negative code.
Option Compare Text
Imports System.Runtime.InteropServices.Marshal
Partial Public Class Excel

    Public Function ComputeThreeDArray( _
        ByRef objArray As Object, _
        ByVal intCompute As ComputeType, _
        ByVal dblNumber As Object, _
        Optional ByVal intFunction As FunctionType = FunctionType.xloABS _
        ) As Short

        ' Any failure, such as a non-numeric element or an out-of-range Round precision, jumps to
        ' PROC_ERR. Elements already processed keep their new values, so the array can be left
        ' partly updated.
        On Error GoTo PROC_ERR

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim lngLBound1 As Integer
        Dim lngUBound1 As Integer
        Dim lngLBound2 As Integer
        Dim lngUBound2 As Integer

        If IsArray(objArray) = False Then
            Return -1
        End If

        ' Valid ComputeType values are 0 to 7, one for each Case below. FunctionType values run
        ' from 0 to 34.
        If intCompute < 0 Or intCompute > 7 Or _
            intFunction < 0 Or intFunction > 34 Then
            Return -2
        End If

        lngLBound2 = LBound(objArray, 2)
        lngUBound2 = UBound(objArray, 2)
        lngLBound1 = LBound(objArray, 1)
        lngUBound1 = UBound(objArray, 1)
        ' The third dimension is the outer loop, so each layer is finished before the next starts.
        ' Elements are indexed (dim1, dim2, dim3), so j and k walk the first two dimensions within
        ' layer i.
        For i = LBound(objArray, 3) To UBound(objArray, 3)
            For j = lngLBound1 To lngUBound1
                For k = lngLBound2 To lngUBound2

                    Select Case intCompute

                        Case ComputeType.xloAdd
                            objArray(j, k, i) = objArray(j, k, i) + dblNumber

                        Case ComputeType.xloSubtract
                            objArray(j, k, i) = objArray(j, k, i) - dblNumber

                        Case ComputeType.xloMultiply
                            objArray(j, k, i) = objArray(j, k, i) * dblNumber

                        Case ComputeType.xloDivide
                            objArray(j, k, i) = objArray(j, k, i) / dblNumber

                        Case ComputeType.xloExponent
                            objArray(j, k, i) = objArray(j, k, i) ^ dblNumber

                        Case ComputeType.xloRound
                            ' dblNumber gives the number of decimal places. For example, 2.567
                            ' rounded to 2 places gives 2.57.
                            objArray(j, k, i) = Math.Round(objArray(j, k, i), CInt(dblNumber))

                        Case ComputeType.xloRunFunction
                            objArray(j, k, i) = RunFunction(objArray(j, k, i), intFunction, dblNumber)

                        Case ComputeType.xloCustom
                            ' dblNumber is a text template in which every "?" is replaced by the
                            ' element's value. For example, "?*2" with element 5 gives "5*2". The
                            ' element becomes a string, so a later arithmetic pass may fail and
                            ' return -3.
                            objArray(j, k, i) = Replace(dblNumber, "?", objArray(j, k, i))

                    End Select

                Next k
            Next j
        Next i


        Return 1

PROC_ERR:

        Return -3

    End Function
    Public Function ComputeTwoDArray( _
        ByRef objArray As Object, _
        ByVal intCompute As ComputeType, _
        ByVal dblNumber As Object, _
        Optional ByVal intFunction As FunctionType = FunctionType.xloABS _
        ) As Short

        On Error GoTo PROC_ERR

        Dim i As Integer
        Dim j As Integer
        Dim lngLBound1 As Integer
        Dim lngUBound1 As Integer
        Dim lngLBound2 As Integer
        Dim lngUBound2 As Integer

        If IsArray(objArray) = False Then
            Return -1
        End If

        ' Same range checks as ComputeThreeDArray. Every operand is evaluated, so both selectors
        ' are always checked.
        If intCompute < 0 Or intCompute > 7 Or _
            intFunction < 0 Or intFunction > 34 Then
            Return -2
        End If

        lngLBound2 = LBound(objArray, 2)
        lngUBound2 = UBound(objArray, 2)
        lngLBound1 = LBound(objArray, 1)
        lngUBound1 = UBound(objArray, 1)
        ' Rows are the outer loop and columns the inner loop. Each element is rewritten in place,
        ' so the caller's array holds the results.
        For i = lngLBound1 To lngUBound1
            For j = lngLBound2 To lngUBound2

                Select Case intCompute

                    Case ComputeType.xloAdd
                        objArray(i, j) = objArray(i, j) + dblNumber

                    Case ComputeType.xloSubtract
                        objArray(i, j) = objArray(i, j) - dblNumber

                    Case ComputeType.xloMultiply
                        objArray(i, j) = objArray(i, j) * dblNumber

                    Case ComputeType.xloDivide
                        objArray(i, j) = objArray(i, j) / dblNumber

                    Case ComputeType.xloExponent
                        objArray(i, j) = objArray(i, j) ^ dblNumber

                    Case ComputeType.xloRound
                        objArray(i, j) = Math.Round(objArray(i, j), CInt(dblNumber))

                    Case ComputeType.xloRunFunction
                        objArray(i, j) = RunFunction(objArray(i, j), intFunction, dblNumber)

                    Case ComputeType.xloCustom
                        ' Same template rule as the three-dimensional version: each "?" in
                        ' dblNumber becomes the element's value.
                        objArray(i, j) = Replace(dblNumber, "?", objArray(i, j))

                End Select

            Next j
        Next i


        Return 1

PROC_ERR:

        Return -3

    End Function
    Public Function CopyRange( _
        ByVal strSourceRange As String, _
        ByVal strTargetRange As String, _
        Optional ByVal intPasteType As PasteType = PasteType.xloPasteAll, _
        Optional ByVal intPasteSpecialOperation As _
            PasteSpecialOperation = PasteSpecialOperation.xloPasteSpecialOperationNone, _
        Optional ByVal blnSkipBlanks As Boolean = False, _
        Optional ByVal blnTranspose As Boolean = False, _
        Optional ByVal objPasteToWorksheet As Object = Nothing _
        ) As Short

        ' Errors do not stop execution here. Err.Number is read after the activate step and after
        ' the paste step, so a failure in either is reported by its code.
        On Error Resume Next

        If IsExcelUp() = False Then
            Return -1
        End If

        ' If the workbook cannot be activated, the function returns -2 before anything is copied.
        objWorkbook.Activate()

        If Err.Number Then
            Return -2
        End If

        objWorksheet.Range(strSourceRange).Copy()
        ' With no target sheet given, the paste goes to the source sheet. Otherwise the target is
        ' looked up in objWorkbook.Sheets using the value passed in.
        If objPasteToWorksheet = Nothing Then
            objWorksheet.Range(strTargetRange).PasteSpecial( _
                intPasteType, intPasteSpecialOperation, _
                blnSkipBlanks, blnTranspose)
        Else
            objWorkbook.Sheets(objPasteToWorksheet).range(strTargetRange).PasteSpecial( _
                intPasteType, intPasteSpecialOperation, _
                blnSkipBlanks, blnTranspose)
        End If

        ' Any error raised by the copy or by either paste branch ends up here and returns -3.
        If Err.Number Then
            Return -3
        End If

        Return 1

    End Function
End Class
