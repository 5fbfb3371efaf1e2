Option Compare Text

Partial Public Class Excel
#Region "Excel Manipulations"
    Public Function RemoveCharacters(ByVal strRange As String, _
                                    Optional ByVal intCharsToRemove As CharType = CharType.xloNonPrinting, _
                                    Optional ByVal blnTextOnly As Boolean = False) As Short
        'PURPOSE: Removes Characters from Each Cell within a Specified Range
        'INPUTS
        '   'intCharsToRemove:  Specifies what chars are removed from the cell
        '       1 - (xlNonPrinting) Remove any character on the range not printable
        '       2 - (xlAlpha) Remove alphabetical characters only
        '       3 - (xlNonAlphaNumeric) Remove symbols or symbols and alphabetical chars
        '       4 - (xlNumeric) Remove digits or digits and alphabetical chars
        '   'strRange:  Range in which to remove characters
        '       'Ex: RemoveCharacters "A1:B10", xlNumeric     Removes digits
        '           RemoveCharacters "A1:B10", xlAlpha        Removes alphabetical characters
        '           RemoveCharacters "A1:B10", xlNonAlphaNumeric        Removes symbols and alphabetical characters
        '           RemoveCharacters "A1:B10", xlNonPrinting    Removes characters no visible on Excel
        '   'blnTextOnly = True: fills only cells on the range that has a value

        'RETURN VALUE
        '   ' 1 = Success!
        '   '-1 = Excel Not Running
        '   '-2 = Workbook Could Not Be Activated
        '   '-3 = Specified Range Not Found

        On Error Resume Next

        'Attempt to Activate Excel or Exit

        If IsExcelUp() = False Then
            RemoveCharacters = -1
            Exit Function
        Else
            ' Under Resume Next, a failed Activate only sets Err. It is checked right away so the
            ' range work never runs against a workbook that could not be activated.
            objWorkbook.Activate()
            If Err.Number Then
                RemoveCharacters = -2
                Exit Function
            End If
        End If

        'Limit intCharsToRemove Values (1 - 4)
        If intCharsToRemove < 0 Or intCharsToRemove > 4 Then intCharsToRemove = CharType.xloNonPrinting

        'Does Specified Range exists? If not Exit
        On Error GoTo Invalid_Range
        ' From here on, any error jumps to Invalid_Range and returns -3. That includes an error
        ' partway through the loops, so cells already rewritten keep their new contents.
        Dim RemoveRange = objWorksheet.range(strRange)
        Dim WorkRange = CreateWorkRange(RemoveRange, blnTextOnly)
        ' A Nothing result from CreateWorkRange is reported the same way as a bad address.
        If WorkRange Is Nothing Then
            GoTo Invalid_Range
        Else
            If intCharsToRemove = CharType.xloNonPrinting Then
                Dim rng
                For Each rng In WorkRange
                    ' This works on Formula, so a formula cell has its formula text cleaned rather
                    ' than its result.
                    rng.Formula = objExcel.Clean(rng.Formula)
                Next rng
            Else
                Dim Rng2
                For Each Rng2 In WorkRange
                    Select Case intCharsToRemove
                        Case CharType.xloAlpha
                            ' Writing through Value stores the stripped result as a constant. A
                            ' cell that held a formula loses that formula, and a numeric cell is
                            ' converted to text before stripping.
                            Rng2.Value = RemoveAlpha(Rng2.Value)
                        Case CharType.xloNonNumeric
                            Rng2.Value = RemoveNonNumeric(Rng2.Value)
                        Case CharType.xloAlphaAndNonNumeric
                            Rng2.Value = RemoveNonNumericNonAlpha(Rng2.Value)
                        Case CharType.xloNumeric
                            Rng2.Value = RemoveNumeric(Rng2.Value)
                    End Select
                Next Rng2
            End If
        End If
        RemoveCharacters = 1
        Exit Function
' Reached by any error after the On Error GoTo, not only by an unknown address.
Invalid_Range:
        RemoveCharacters = -3
        Exit Function
    End Function
        ''' <summary>
        ''' Builds a new string from every character that is not a letter. An empty or zero-length
        ''' input returns "".
        ''' </summary>
        Private Function RemoveAlpha(ByRef Str As String) As Object
        'Remove Alpha Characters from range
        Dim intCount As Integer
        Dim strEval As String
        Dim MyLen As Integer
        MyLen = Len(Str)
        RemoveAlpha = ""
        For intCount = 1 To MyLen
            strEval = Mid(Str, intCount, 1)
            ' Option Compare Text makes this Like test case-insensitive, so lowercase letters
            ' match "[A-Z]" as well and are removed too.
            If Not strEval Like "[A-Z]" Then
                RemoveAlpha = RemoveAlpha & strEval
            End If
        Next intCount
    End Function
    Private Function RemoveNonNumeric(ByRef Str As String) As Object
        'Remove Non-Numeric Characters from range
        Dim intCount As Integer
        Dim strEval As String
        Dim MyLen As Integer
        MyLen = Len(Str)
        RemoveNonNumeric = ""
        For intCount = 1 To MyLen
            strEval = Mid(Str, intCount, 1)
            ' "#" matches exactly one digit, so only 0-9 survive. "A1-B2" becomes "12".
            If strEval Like "#" Then
                RemoveNonNumeric = RemoveNonNumeric & strEval
            End If
        Next intCount
    End Function
    Private Function RemoveNonNumericNonAlpha(ByRef Str As String) As Object
        'Remove Non-Numeric Non-Alphabetical Characters from range
        Dim intCount As Integer
        Dim strEval As String
        Dim MyLen As Integer
        MyLen = Len(Str)
        RemoveNonNumericNonAlpha = ""
        For intCount = 1 To MyLen
            strEval = Mid(Str, intCount, 1)
            ' Keeps letters in either case and digits, and drops the rest. "A1-b2!" becomes
            ' "A1b2".
            If strEval Like "#" Or strEval Like "[A-Z]" Then
                RemoveNonNumericNonAlpha = RemoveNonNumericNonAlpha & strEval
            End If
        Next intCount
    End Function
    Private Function RemoveNumeric(ByRef Str As String) As Object
        'Remove Numeric Characters from range
        Dim intCount As Integer
        Dim strEval As String
        Dim MyLen As Integer
        MyLen = Len(Str)
        RemoveNumeric = ""
        For intCount = 1 To MyLen
            strEval = Mid(Str, intCount, 1)
            ' Drops each single digit. "AB12C" becomes "ABC".
            If Not strEval Like "#" Then
                RemoveNumeric = RemoveNumeric & strEval
            End If
        Next intCount
    End Function
    Public Function RemoveText(ByVal strRange As String, _
                                    ByVal intChars As Integer, _
                                    Optional ByVal intRemoveText As RemoveTextType = RemoveTextType.xloRemoveFromLeft, _
                                    Optional ByVal intPos As Integer = 1, _
                                    Optional ByVal blnTextOnly As Boolean = False) As Short
        'PURPOSE: Removes Text from Each Cell within a Specified Range
        'INPUTS
        '   'intRemoveText - The text to be removed
        '               1 - xlRemoveFromLeft Removes text starting from the left cell
        '               2 - xlRemoveFromRight Removes text specified characters from the right
        '               3 - xlRemoveFromPos Removes text from a specified position
        '   'intPos: Only is used when intRemoveText = xlRemoveFromPos - Otherwise it is ignored
        '   'intChars:  Number of chars to remove from the cell
        '   'strRange:  Range in which to remove characters
        '       'Ex: RemoveChars "A1:B10", 3, xlRemoveFromLeft     Deletes the first 3 chars at left side of the cell
        '       'Ex: RemoveChars "A1:B10", 3, xlRemoveFromRight    Deletes the first 3 chars at right side of the cell
        '       'Ex: RemoveChars "A1:B10", 3, xlRemoveFromPos, 2   Deletes the 3 Chars starting at the 2nd position
        '   'blnTextOnly = True: fills only cells on the range that has a value

        'RETURN VALUE
        '   ' 1 = Success!
        '   '-1 = Excel Not Running
        '   '-2 = Workbook Could Not Be Activated
        '   '-3 = Specified Range Not Found

        On Error Resume Next

        'Attempt to Activate Excel or Exit

        If IsExcelUp() = False Then
            RemoveText = -1
            Exit Function
        Else
            objWorkbook.Activate()
            If Err.Number Then
                RemoveText = -2
                Exit Function
            End If
        End If

        'Limit intRemovetext (1 - 3)
        If intRemoveText < 0 Or intRemoveText > 2 Then intRemoveText = RemoveTextType.xloRemoveFromLeft
        'Does Specified Range exists? If not Exit
        On Error GoTo Invalid_Range
        Dim RemoveRange = objWorksheet.range(strRange)
        Dim WorkRange = CreateWorkRange(RemoveRange, blnTextOnly)
        If WorkRange Is Nothing Then
            GoTo Invalid_Range
        Else
            Select Case intRemoveText
                Case RemoveTextType.xloRemoveFromLeft   'Remove chars from the left side of the Cell
                    Dim rng
                    For Each rng In WorkRange
                        ' Replace with start 1 drops the first intChars characters. "ABCDEF" with
                        ' 3 becomes "DEF".
                        rng.Formula = objExcel.Replace(rng.Formula, 1, intChars, "")
                    Next rng
                Case RemoveTextType.xloRemoveFromRight  'Remove chars from the right side of the cell
                    Dim Rng2
                    For Each Rng2 In WorkRange
                        ' Guards Left against a negative length. Without it, Left would raise an
                        ' error and the call would return -3 instead of emptying the cell.
                        If intChars > Len(Rng2.Value) Then
                            Rng2.Value = ""
                        Else
                            ' "ABCDEF" with intChars 2 keeps Left(...,4), giving "ABCD".
                            Rng2.Value = Left(Rng2.Value, Len(Rng2.Value) - intChars)
                        End If
                    Next Rng2
                Case Else    'Remove chars from specified position
                    Dim Rng3
                    For Each Rng3 In WorkRange
                        ' "ABCDEF" with intPos 2 and intChars 3 becomes "AEF".
                        Rng3.Formula = objExcel.Replace(Rng3.Formula, intPos, intChars, "")
                    Next Rng3
            End Select
        End If
        RemoveText = 1
        Exit Function
Invalid_Range:
        RemoveText = -3
        Exit Function
    End Function
    Public Function RemoveTextSpaces(ByVal strRange As String, _
                                    Optional ByVal intSpacesToRemove As SpaceType = SpaceType.xloExcess, _
                                    Optional ByVal blnTextOnly As Boolean = False) As Short
        'PURPOSE: Removes Spaces from Each Cell within a Specified Range
        'INPUTS
        '   'intSpacesToRemove:  Specifies what spaces are removed from the cell
        '       1 - (xlExcess) Removes all spaces except single between words
        '       2 - (xlLeading) Removes all preceding spaces of a Cell
        '       3 - (xlTrailing) Removes all the trailing spaces of a Cell
        '       4 - (xlAll) Removes all Spaces
        '   'strRange:  Range in which to remove characters
        '       'Ex: RemoveTextSpaces "A1:B10", xlExcess   Removes all extra spaces between words on A1:B10
        '           RemoveTextSpaces "A1:B10", xlLeading    Removes preceding spaces.
        '           RemoveTextSpaces "A1:B10", xlTrailing   Removes trailing spaces
        '           RemoveTextSpaces "A1:B10", xlAll    Removes all spaces
        '   'blnTextOnly = True: fills only cells on the range that has a value

        'RETURN VALUE
        '   ' 1 = Success!
        '   '-1 = Excel Not Running
        '   '-2 = Workbook Could Not Be Activated
        '   '-3 = Specified Range Not Found

        On Error Resume Next

        'Attempt to Activate Excel or Exit

        If IsExcelUp() = False Then
            RemoveTextSpaces = -1
            Exit Function
        Else
            objWorkbook.Activate()
            If Err.Number Then
                RemoveTextSpaces = -2
                Exit Function
            End If
        End If

        'Limit intSpacesToRemove Values (1 - 4)
        If intSpacesToRemove < 0 Or intSpacesToRemove > 3 Then intSpacesToRemove = SpaceType.xloExcess

        'Does Specified Range exists? If not Exit
        On Error GoTo Invalid_Range
        Dim RemoveRange = objWorksheet.range(strRange)
        Dim WorkRange = CreateWorkRange(RemoveRange, blnTextOnly)

        If WorkRange Is Nothing Then
            GoTo Invalid_Range
        Else
            Select Case intSpacesToRemove
                Case SpaceType.xloExcess
                    Dim rngArea
                    ' Trim is applied once per contiguous area rather than per cell. Excel's TRIM
                    ' also collapses inner runs of spaces to a single space.
                    For Each rngArea In WorkRange.Areas
                        rngArea.Formula = objExcel.Trim(rngArea.Formula)
                    Next rngArea
                Case SpaceType.xloLeading
                    Dim Rng2
                    For Each Rng2 In WorkRange
                        ' VB LTrim removes only space characters. Tabs and other whitespace stay.
                        Rng2.Formula = LTrim(Rng2.Formula)
                    Next Rng2
                Case SpaceType.xloTrailing
                    Dim Rng3
                    For Each Rng3 In WorkRange
                        Rng3.Formula = RTrim(Rng3.Formula)
                    Next Rng3
                Case SpaceType.xloAll
                    Dim rngArea2
                    For Each rngArea2 In WorkRange.Areas
                        ' Only the plain space character " " is substituted, so tabs and other
                        ' space-like characters remain.
                        rngArea2.Formula = objExcel.Substitute(rngArea2.Formula, " ", "")
                    Next rngArea2
            End Select
        End If

        RemoveTextSpaces = 1
        Exit Function
Invalid_Range:
        RemoveTextSpaces = -3
        Exit Function
    End Function
    Public Function SaveWorkbookAs(ByVal strFileName As String, _
                                    ByVal intFileFormat As FileFormatType, _
                                    Optional ByVal strPassword As String = "", _
                                    Optional ByVal strWriteResPassword As String = "", _
                                    Optional ByVal blnOveriteWithoutWarning As Boolean = False) As Short
        'PURPOSE: Save the Active Workbook with the specified Name

        'INPUTS
        '   'strFileName:=File to be Created (must include full path)
        '   'BnlOverWriteWith Warning if file exists if the file exists app creates a error
        '   'For a full list of input options, see the Excel help files on the SaveAs command

        'RETURN VALUE
        '   ' 1 = Success!
        '   '-1 = Excel Not Running
        '   '-2 = Excel is busy
        '   '-3 = Workbook was not saved

        On Error Resume Next

        'Attempt to Activate Excel or Exit

        If IsExcelUp() = False Then
            SaveWorkbookAs = -1
            Exit Function
        Else
            objWorkbook.Activate()
            If Err.Number Then
                SaveWorkbookAs = -2
                Exit Function
            End If
        End If

        ' The existing file is deleted before SaveAs, so Excel finds no file to prompt about. If
        ' SaveAs then fails, the earlier file is already gone.
        If blnOveriteWithoutWarning Then
            If FileExists(strFileName) Then Kill(strFileName)
        End If
        ' Still under Resume Next, so a SaveAs failure only sets Err, which the next check turns
        ' into -3.
        Err.Clear()
        objWorkbook.SaveAs(fileName:=strFileName, FileFormat:=intFileFormat, Password:=strPassword, WriteResPassword:=strWriteResPassword)
        If Err.Number Then
            SaveWorkbookAs = -3
        Else
            SaveWorkbookAs = 1
        End If
    End Function
#End Region
End Class
