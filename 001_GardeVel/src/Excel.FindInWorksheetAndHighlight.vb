Option Compare Text

Imports ADODB

Partial Public Class Excel


    ''' <summary>
    ''' Высвечивает все ячейки (используются разные палитры), 
    ''' содержащие искомый текст на текущем активном листе
    ''' </summary>
    ''' <param name="strTextToFind">Искомая строка</param>
    ''' <param name="objCells">Массив адресов ячеек, в которых была найдена искомая строка</param>
    ''' <param name="blnCaseSensitive">Регистро-зависимый поиск</param>
    ''' <param name="intPattern">Шаблон палитры фона области</param>
    ''' <returns>Количество найденных ячеек ИЛИ -1, если Excel не запущен, -5 - ошибка</returns>
    Public Function FindInWorksheetAndHighlight(ByVal strTextToFind As String, ByRef objCells As Object,
                                                Optional ByVal blnCaseSensitive As Boolean = False,
                                                Optional ByVal intPattern As PatternType = PatternType.xloPatternGray50,
                                                Optional ByVal intCellData As CellDataType = CellDataType.xloValues,
                                                Optional ByVal intCellPart As CellPartType = CellPartType.xloPart) As Integer

        ' Errors are ignored here only so that Err.Number can be checked and turned into the
        ' status codes -2 and -3.
        On Error Resume Next

        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If

        ' objCells must be an unset object or an object array (VarType 8201 is Array plus Object);
        ' anything else returns -3 and objCells is left unchanged.
        If VarType(objCells).ToString = "Object" Or VarType(objCells).ToString = "8201" Then
        Else
            Return -3
        End If

        ' From here on, any runtime error jumps to L1 and returns -5.
        On Error GoTo L1

        Dim strCurrAddress As String, intQtyFound As Integer = 0

        With objWorksheet.UsedRange

            objRange = .Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)

            ' Если первая ячейка найдена
            If objRange IsNot Nothing Then

                ' Запоминаем адрес первой найденной ячейки для дальнейшего определения конца цикла поиска
                strCurrAddress = objRange.Address

                ' Добавляем её в массив найденных значений
                ReDim Preserve objCells(intQtyFound)
                ' The first address is also the marker that ends the loop.
                objCells(intQtyFound) = strCurrAddress

                ' Увеличиваем счетчик найденных ячеек
                intQtyFound += 1

                ' А теперь ищем все остальные ячейки
                Do
                    ' Закрашиваем найденную ячейку
                    objRange.Interior.Pattern = intPattern

                    ' FindNext wraps around to the first match, so the loop ends when that first
                    ' address comes back; without this check the search would never end.
                    objRange = .FindNext(objRange)

                    ' Если поиск вернулся к первой ячейке, то заканчиваем
                    If objRange Is Nothing Or strCurrAddress = objRange.Address Then
                        objRange = Nothing
                        Exit Do
                    End If

                    ' Добавляем её в массив найденных значений
                    ReDim Preserve objCells(intQtyFound)
                    objCells(intQtyFound) = objRange.Address

                    ' Увеличиваем счетчик найденных ячеек
                    intQtyFound += 1

                Loop

            Else
                ' Ячейки не найдены
                Return -4

            End If

        End With

        ' Возвращаем количество найденных совпадений
        Return intQtyFound

' When -5 is returned, objCells may already hold some addresses and some cells may already be
' patterned.
L1:
        Return -5

    End Function


End Class
