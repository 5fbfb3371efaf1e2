Option Compare Text

Imports ADODB
Imports System.Data.SqlClient


Partial Public Class Excel

    '*********************************************************************************
    Public Function AddText(ByVal strRange As String, ByVal strText As String, Optional ByVal intAddText As AddTextType = 0, Optional ByVal intPos As Int32 = 1, Optional ByVal blnTextOnly As Boolean = False) As Int16
        'Aggiunge del testo alle formule di tutte le celle che soddisfano alcune condizioni.
        'Parametri:
        '  strRange    : range in cui cercare le formule.
        '  strText     : stringa di testo da aggiungere.
        '  intAddText  : tipo di aggiunta:
        '   xloBeforeFirstCharacter   0 - prima del primo carattere della formula;
        '   xloAfterLastCharacter     1 - dopo l'ultimo carattere della stessa;
        '   xloAfterNthCharacter      2 - oppure dopo l'n-esimo carattere della stessa.
        '  intPos      : posizione dopo la quale aggiungere il testo.
        '  blnTextOnly : variabile che se assume il valore True considera solo i testi.
        'Restituisce:
        ' 1 se il testo è stato aggiunto;
        ' < 0 un valore di errore.
        Dim objArea As Object
        On Error Resume Next

        'Vede se Excel è visibile o meno
        If Not IsExcelUp() Then
            'Non visibile
            AddText = -1
            Exit Function
        End If

        objWorkbook.Activate()
        ' Works only because Resume Next is still active. A failing Activate leaves Err set and
        ' gives -2.
        If Err.Number <> 0 Then
            'Workbook sconosciuto
            AddText = -2
            Exit Function
        Else
            ' A type outside 0 to 2 falls back to inserting before the first character.
            If intAddText < 0 Or intAddText > 2 Then intAddText = AddTextType.xloBeforeFirstCharacter

            Dim oRange As Object
            Dim lFormulas As String
            ' From here on, any error ends the call with -3.
            On Error GoTo Catch_Error

            oRange = objWorksheet.range(strRange)
            oRange = CreateWorkRange(oRange, blnTextOnly)

            ' A Nothing range falls through to Catch_Error, so the result is -3.
            If oRange Is Nothing Then
            Else
                Select Case intAddText

                    Case AddTextType.xloBeforeFirstCharacter

                        For Each objArea In oRange.Areas
                            objArea.Formula = objExcel.Replace(objArea.Formula, 1, 0, strText)
                        Next

                    Case AddTextType.xloAfterLastCharacter

                        ' For the text kg and the area $A$1 this evaluates $A$1&"kg". The area's
                        ' value plus kg is then written back as the new contents.
                        ' A quote in the text is doubled inside the string literal.
                        lFormulas = "tttt&""" & Replace(strText, """", """""") & """"

                        For Each objArea In oRange.Areas
                            objArea.Formula = objExcel.Evaluate(Replace(lFormulas, "tttt", objArea.Address))
                        Next

                    Case AddTextType.xloAfterNthCharacter

                        For Each objArea In oRange.Areas
                            ' REPLACE with a length of 0 inserts at the intPos-th character. With
                            ' the formula =A1, intPos 2 and the text x, the result is =xA1. An
                            ' intPos of 1 gives the same result as xloBeforeFirstCharacter.
                            objArea.Formula = objExcel.Replace(objArea.Formula, intPos, 0, strText)
                        Next
                End Select

                AddText = 1
                Exit Function
            End If
        End If

Catch_Error:
        AddText = -3
    End Function

    '*********************************************************************************
    Private Function CreateWorkRange(ByRef r As Object, ByVal TextOnly As Boolean) As Object
        Dim Result As Object
        On Error Resume Next


        ' A single cell that holds a formula yields Nothing, so AddText then returns -3 and
        ' changes no cell. HasFormula is read only for one cell: on a range that mixes formulas
        ' and constants it is Null.
        If r.Count = 1 AndAlso r.HasFormula Then Exit Function

        ' A single or merged cell is returned whole, without SpecialCells. With TextOnly it is
        ' kept only when its first value is not numeric. Otherwise it is kept when its first cell
        ' is not empty, and an empty one falls through to the used-range filter.
        If r.Count = 1 Or r.MergeCells = True Then
            If TextOnly Then
                ' Take only texts
                If Not IsNumeric(r(1).Value) Then
                    ' The first was not a numeric
                    CreateWorkRange = r
                Else
                    ' The first was a numeric
                    CreateWorkRange = Nothing
                End If
                Exit Function
            Else
                ' Take only numerics
                If Not (r(1) = Nothing) Then
                    ' The first was not empty
                    CreateWorkRange = r
                    Exit Function
                End If
            End If
        End If
        ' Limits the work to the sheet's used range.
        r = objExcel.Intersect(r, r.Parent.UsedRange)	' Take the real used range

        ' SpecialCells type 2 selects constants, not formulas. The second argument is a value
        ' mask: 2 is text, and 3 is numbers plus text. When no cell matches, the error is skipped,
        ' Result stays Nothing, and the caller returns -3.
        If TextOnly Then
            ' Take only texts
            Result = r.SpecialCells(2, 2)
        Else
            ' Take only numerics
            Result = r.SpecialCells(2, 3)
        End If

        CreateWorkRange = Result
    End Function

    '*********************************************************************************
    Public Function ChangeCommentUser(ByVal strUser As String, ByVal arrSheets As Array, ByRef objCells As Object, Optional ByVal intCommentChange As CommentChangeType = 0, Optional ByVal blnBoldUser As Boolean = False) As Int16
        'Aggiunge il nome dell'utente ai commenti.
        'Parametri:
        '  strUser         : stringa contenente il nome da aggiungere.
        '  arrSheets       : riferimento alle pagine da esaminare
        '  objCells        : collection che alla fine della funzione contiene gli
        '                    indirizzi delle celle contenenti i commenti con
        '                    l'utente aggiunto.
        '  blnBoldUser     : variabile che se True evidenzia il nome dell'utente in
        '                    grassetto.
        'Restituisce:
        ' > 0 il numero di commenti trovati;
        ' < 0 un valore di errore.
        Dim intCell As Int32
        Dim blnFirst As Boolean
        Dim objCell As Object
        Dim objSheet As Object
        Dim strSearch As String
        Dim lSheet As Int32
        Dim cellComments As Object
        On Error Resume Next

        'Vede se Excel è visibile o meno
        If Not IsExcelUp() Then
            'Non visibile
            ChangeCommentUser = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            'Workbook sconosciuto
            ChangeCommentUser = -2
            Exit Function
        Else
            If intCommentChange < 0 Or intCommentChange > 1 Then intCommentChange = CommentChangeType.xloCommentAdd
            On Error GoTo Catch_Error
            blnFirst = True
            ' The prefix is normalised: Rossi becomes Rossi: plus a line feed, and Rossi: gets no
            ' second colon.
            If Microsoft.VisualBasic.Right(strUser, 1) <> ":" Then strUser = strUser & ":"
            strUser = strUser & vbLf
            If intCommentChange = CommentChangeType.xloCommentRemove Then
                strSearch = ""
                intCell = 0
                Dim newComment As String
                Dim oldComment As String

                For lSheet = LBound(arrSheets) To UBound(arrSheets)
                    objSheet = objWorkbook.Sheets(arrSheets(lSheet))
                    If objSheet.Comments.Count <> 0 Then
                        objSheet.Activate()
                        cellComments = GetCommentCells(objSheet)
                        For Each objCell In cellComments
                            oldComment = objCell.Comment.Text
                            ' Removes every occurrence of the prefix in the comment, not only a
                            ' leading one.
                            newComment = Replace(oldComment, strUser, strSearch)
                            If oldComment <> newComment Then
                                If blnFirst Then
                                    ' objCells grows by one for each changed comment, so its
                                    ' indexes run from 0 to intCell - 1.
                                    ReDim Preserve objCells(intCell)
                                    objCells(intCell) = objSheet.Name & "!" & objCell.Address
                                End If
                                intCell = intCell + 1
                                objCell.Comment.Text(newComment)
                                ' If writing the text left the comment unchanged, a single line
                                ' feed is written in its place.
                                If objCell.Comment.Text = oldComment Then objCell.Comment.Text(ControlChars.Lf)
                                ' Sets or clears bold on the whole comment text.
                                objCell.Comment.Shape.TextFrame.Characters.Font.Bold = blnBoldUser
                            End If
                        Next
                    End If
                Next
            Else
                For lSheet = LBound(arrSheets) To UBound(arrSheets)
                    objSheet = objWorkbook.Sheets(arrSheets(lSheet))
                    If objSheet.Comments.Count <> 0 Then
                        cellComments = GetCommentCells(objSheet)
                        For Each objCell In cellComments
                            ' Every comment gets the prefix, even one that already starts with it.
                            objCell.Comment.Text(strUser & objCell.Comment.Text)
                            If blnFirst Then
                                ReDim Preserve objCells(intCell)
                                objCells(intCell) = objSheet.Name & "!" & objCell.Address
                            End If
                            intCell = intCell + 1
                            If blnBoldUser Then
                                objCell.Comment.Shape.TextFrame.Characters.Font.Bold = False
                                ' Len - 1 makes the name and colon bold but not the line feed. For
                                ' Rossi:, characters 1 to 6 are bold.
                                objCell.Comment.Shape.TextFrame.Characters(1, Len(strUser) - 1).Font.Bold = True
                            End If
                        Next

                    End If
                Next
            End If
            ' Brings the stored worksheet back to the front after sheets were activated in the
            ' loop.
            objWorksheet.Activate()
            ' Is 0 when no comment was changed.
            ChangeCommentUser = intCell
            Exit Function
        End If

Catch_Error:

        ChangeCommentUser = -3

    End Function

End Class
