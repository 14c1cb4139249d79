' Sorts two-dimensional arrays of rows by one or more chosen columns, and drives the Acrobat
' window and documents. SortOrderValidate reports, by a numeric code, whether a sort-order array
' of column/direction pairs is well formed. MultiSortRecur quicksorts rows in place, using
' SortCompare to order two rows by those pairs and RowCopy to move whole rows; it does no
' validation of its own. The CloseAcrobat overloads and IsAcrobatHidden share the same lookup,
' trying two window classes and then two lowercase titles. SetPageZoom opens a PDF through Acrobat
' COM objects, sets the zoom of the page view, saves the file over itself and closes both
' documents.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed unchanged to Err.Raise by SetPageZoom when the input file does not
    ''' exist.
    ''' </summary>

    '***********************************************************************************
    '* Procedure Name: SortOrderValidate()
    '* Purpose:  Validates the sort array
    '* Parameters: intLB: Lower bounds of the array to be sorted
    '*             intUB: Upper bounds of the array to be sorted
    '*             arrSortOrder: 2 part array that defines sorting order.
    '*                  Element 1 is the element to sort on
    '*                  Element 2 is either "asc" or "dec" for the sort order
    '*  Example array:
    '*         1, "asc",
    '*         3, "dec"
    '* Notes: None
    '***********************************************************************************
    Private Function SortOrderValidate(ByRef intLB As Short, ByRef intUB As Short, ByRef arrSortOrder As Object) As Short
        ' Conversion failures below do not throw; each check tests Err.Number instead. The
        ' function returns at the first bad pair: 0 when every pair passes, 1 when a column entry
        ' is not an integer, 2 when it lies outside intLB..intUB, and 3 when the direction is not
        ' "asc" or "dec".
        On Error Resume Next
        Dim intElement As Short
        Dim lngTemp As Integer
        Dim strTemp As String
        ' Steps by 2 because the order array is flat pairs: the column number, then its direction
        ' in the next element.
        For intElement = LBound(arrSortOrder) To UBound(arrSortOrder) Step 2

            ' First check to see that the element is numeric
            lngTemp = CInt(arrSortOrder(intElement))
            ' CInt rounds, so a column entry of "2.6" passes as column 3, while a non-numeric
            ' entry sets Err and gives code 1.
            If Err.Number <> 0 Then
                SortOrderValidate = 1
                Err.Clear()
                Exit Function
            End If

            ' Check to make sure that the element is within the lower bounds and upper bounds of the element
            If lngTemp > intUB Or lngTemp < intLB Then
                ' Example: with intLB 0 and intUB 4, the pair 5, "asc" returns 2.
                SortOrderValidate = 2
                Err.Clear()
                Exit Function
            End If

            ' Check to make sure that the element is either "asc" or "dec"
            strTemp = arrSortOrder(intElement + 1)
            ' Only "asc" and "dec" pass. Any other text gives code 3, and so does a read past the
            ' end of an odd-length array, which is caught through Err.Number.
            If Err.Number <> 0 Or (strTemp <> "asc" And strTemp <> "dec") Then
                SortOrderValidate = 3
                Err.Clear()
                Exit Function
            End If
        Next intElement

        SortOrderValidate = 0

    End Function

    '***********************************************************************************
    '* Procedure Name: SortCompare()
    '* Purpose:  Compares two array elements according to the sort order
    '* Parameters: intFirst: Index of the element in array arrFirst
    '*             arrFirst: Array holding the first element to be compared
    '*             intSecond: Index of the element in array arrSecond
    '*             arrSecond: Array holding the second element to be compared
    '*             arrSortOrder: 2 part array that defines sorting order.
    '*                  Element 1 is the element to sort on
    '*                  Element 2 is either "asc" or "dec" for the sort order
    '*  Example array:
    '*         1, "asc",
    '*         3, "dec"
    '* Notes: None
    '*
    '* Note that arrFirst and arrSecond (and the sort order) may be any indexed object
    '*  that Visual Basic can use, but all must be the same type.  For instance, if
    '*  arrFirst is a one dimensional array, this function can only be used to sort
    '*  another one dimensional array.  It also means that if arrFirst is a two
    '*  dimensional array, this function can only be used to sort a two dimensional
    '*  array, etc.
    '*
    '* This function may be easily used to sort any dimensioned or collection object.
    '***********************************************************************************
    Private Function SortCompare(ByRef intFirst As Short, ByRef arrFirst As Object, ByRef intSecond As Short, ByRef arrSecond As Object, ByRef arrSortOrder As Object) As Short
        Dim intElement As Short
        Dim intReturn As Short
        intReturn = 0

        ' Pairs are tried in their listed order. The first column where the two rows differ
        ' decides the result, so later pairs only break ties. Cells are compared late-bound with <
        ' and >, so the result follows the runtime types of the values.
        For intElement = LBound(arrSortOrder) To UBound(arrSortOrder) Step 2

            ' First check to see if arrFirst is less than arrSecond in regard to this
            ' element
            If arrFirst(intFirst, arrSortOrder(intElement)) < arrSecond(intSecond, arrSortOrder(intElement)) Then
                intReturn = -1
                Exit For
            Else 'Sort order is such that arrFirst >= arrSecond

                If arrFirst(intFirst, arrSortOrder(intElement)) > arrSecond(intSecond, arrSortOrder(intElement)) Then
                    intReturn = 1
                    Exit For
                End If
            End If
        Next intElement

        ' If we exited the loop normally, then this tells us that the two elemnts are
        ' equal in value.  In this case, we exit with a zero value.
        If intReturn <> 0 Then
            ' Only the deciding pair's direction can flip the sign, because intElement still
            ' points at it. Example: rows (2, 9) and (2, 4) with order 0,"asc",1,"dec" tie on
            ' column 0 and give 1 on column 1; "dec" turns that into -1, so the 9 row sorts first.
            If CStr(arrSortOrder(intElement + 1)) = "dec" Then
                intReturn = -intReturn
            End If
        End If

        SortCompare = intReturn
    End Function

    '***********************************************************************************
    '* Procedure Name: RowCopy()
    '* Purpose:  Copys a row from one array to another
    '* Parameters: intTo: First index of arrTo to copy values to
    '*             arrTo: Array to copy to
    '*             intFrom: First index of ArrFrom to copy value from
    '*             arrFrom: Array to copy from
    '* Notes: The arrays may be different dimensions.
    '***********************************************************************************
    Private Sub RowCopy(ByRef intTo As Short, ByRef arrTo As Object, ByRef intFrom As Short, ByRef arrFrom As Object)
        Dim intColumn As Short
        ' Walks the destination's second-dimension range, so arrFrom must have at least those
        ' columns or the indexing fails.
        For intColumn = LBound(arrTo, 2) To UBound(arrTo, 2)
            arrTo(intTo, intColumn) = arrFrom(intFrom, intColumn)
        Next intColumn

    End Sub

    '***********************************************************************************
    '* Procedure Name: MultiSortRecur()
    '* Purpose:  Quick sorts an array
    '* Parameters: intBottom: Lower bounds of the array to be sorted
    '*             intTop: Upper bounds of the array to be sorted
    '*             arrArray: Array to be sorted
    '*             arrSortOrder: 2 part array that defines sorting order.
    '*                  Element 1 is the element to sort on
    '*                  Element 2 is either "asc" or "dec" for the sort order
    '*  Example array:
    '*         1, "asc",
    '*         3, "dec"
    '* Notes: This is a recursive subroutine
    '*
    '* Note that arrArray (and the sort order) may be any indexed object
    '*  that Visual Basic can use.  For instance, for a multi-dimensioned array, one
    '*  indexer combination is used as the array location.  Array index combination
    '*  is what is sorted.
    '*
    '* This function may be easily used to sort any dimensioned or collection object.
    '*  For a collection, the "index combination" would be equivalent to the collection
    '*  key.
    '*
    '* Note also that if the respective ranges of intBottom to intTop for arrArray and
    '*  arrSortOrder do not contain numeric values, the behavior of this function is
    '*  undetermined
    '***********************************************************************************
    Private Sub MultiSortRecur(ByVal intBottom As Short, ByVal intTop As Short, ByRef arrArray As Object, ByRef arrSortOrder As Object)
        Dim arrTempConst As Object
        Dim intLast As Short
        Dim intFirst As Short

        ' If there is only one element, then the array is sorted
        If intBottom >= intTop Then Exit Sub

        ' Row 1 of this two-row buffer holds the pivot, a copy of the range's first row; row 0 is
        ' never used.
        ReDim arrTempConst(1, UBound(arrArray, 2))

        intFirst = intBottom
        intLast = intTop
        RowCopy((1), arrTempConst, intBottom, arrArray)

        ' Set the temp array to the first element of the array.

        ' The Do Until below will place the array into the order that it need
        ' be in about the constant value that is thus far at the element that is
        ' first or last in the array
        Do
' Trace on one asc column [5,3,8,1] at rows 0..3 with pivot 5. Row 3 (1) stops the right scan and
' fills row 0, giving [1,3,8,1]. The left scan passes 3 and stops at 8, which fills row 3, giving
' [1,3,8,8]. The right scan then drops to row 2, the pointers meet, and the pivot lands there:
' [1,3,5,8].
Decelerate:
            ' Rows greater than or equal to the pivot are already on the correct side, so the top
            ' pointer just moves past them.
            Do Until intLast <= intFirst
                If SortCompare(intLast, arrArray, (1), arrTempConst, arrSortOrder) > -1 Then
                    intLast = intLast - 1
                Else
                    Exit Do
                End If
            Loop

            ' If we exited the Do Until with the first and last pointers overlapping
            ' the we will move the constant into the array at the first/last pointer
            ' location.
            If intLast <= intFirst Then
                ' The pointers have met, so the hole at intFirst is the pivot's final position.
                RowCopy(intFirst, arrArray, (1), arrTempConst)
                Exit Do
            End If

            ' Copy the value at the "last" point into the first location of the array
            RowCopy(intFirst, arrArray, intLast, arrArray)
            ' The row just moved into the hole is below the pivot, so the left scan starts after
            ' it, and its old slot at intLast becomes the new hole.
            intFirst = intFirst + 1

Creep:
            ' Advances only on strictly smaller rows, so rows equal to the pivot stop here and are
            ' moved to the upper side.
            Do Until intFirst >= intLast
                If SortCompare(intFirst, arrArray, (1), arrTempConst, arrSortOrder) = -1 Then
                    intFirst = intFirst + 1
                Else
                    Exit Do
                End If
            Loop

            ' If we exited the Do Until with the first and last pointers overlapping
            ' the we will move the constant into the array at the first/last pointer
            ' location.
            If intFirst >= intLast Then
                ' Keeps intFirst on the pivot's index so the recursive calls split around it.
                intFirst = intLast
                RowCopy(intLast, arrArray, (1), arrTempConst)
                Exit Do
            Else

                ' Copy the value at the "last" point into the first location of the array
                RowCopy(intLast, arrArray, intFirst, arrArray)
                ' The row just moved to intLast is not less than the pivot, so the right scan
                ' steps past it first.
                GoTo Decelerate
            End If
        Loop

        ' Divide the list into 2 sublists, above the array "pivot compare" element and
        ' below it.  Sort each of these sublists and the list is sorted.  Note that this is
        ' a recursive procedure.  If the two lists passed in are still each more than one
        ' record, they themselves will get "divided" and each of those sublists will be
        ' sorted.  (Each sublist sort is schedule with a call to this function)
        MultiSortRecur(intBottom, CShort(intFirst - 1), arrArray, arrSortOrder)
        ' The pivot row is left out of both halves. A half of zero or one row returns at once,
        ' including the case where intFirst - 1 is below intBottom. Depth grows with unbalanced
        ' splits, such as already sorted input, where each call removes only one row.
        MultiSortRecur(CShort(intFirst + 1), intTop, arrArray, arrSortOrder)

    End Sub

    Public Function CloseAcrobat() As Boolean 'Revised 3.1
        ' Failing calls are skipped rather than raised. The function returns False when no lookup
        ' finds a window.
        On Error Resume Next
        Dim chWindow, Res
        chWindow = FindWindow("AdobeAcrobat", Nothing)
        If chWindow = 0 Then
            chWindow = FindWindow("AcrobatSDIWindow", Nothing)
        End If
        If chWindow = 0 Then
            chWindow = FindWindow(Nothing, LCase("adobe acrobat professional"))
        End If
        If chWindow = 0 Then
            chWindow = FindWindow(Nothing, LCase("adobe acrobat standard"))
        End If
        If chWindow = 0 Then
            Return False
        End If
        ' Message 16 goes out first only when Val of AcrobatVersion exceeds 7, so "8.0" sends both
        ' messages and "7.0" sends only message 2.
        If Val(AcrobatVersion) > 7 Then Res = SendMessage(chWindow, 16, 0, 0)
        Res = SendMessage(chWindow, 2, 0, 0&)
        ' Success depends only on the last SendMessage returning 0; the first message's result is
        ' overwritten.
        If Res = 0 Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Uses the same lookup as the parameterless overload, but the caller's blnClose, rather than
    ''' the version, decides whether message 16 precedes message 2.
    ''' </summary>
    Public Function CloseAcrobat(ByVal blnClose As Boolean) As Boolean 'Revised 3.1
        On Error Resume Next
        Dim chWindow, Res
        chWindow = FindWindow("AdobeAcrobat", Nothing)
        If chWindow = 0 Then
            chWindow = FindWindow("AcrobatSDIWindow", Nothing)
        End If
        If chWindow = 0 Then
            chWindow = FindWindow(Nothing, LCase("adobe acrobat professional"))
        End If
        If chWindow = 0 Then
            chWindow = FindWindow(Nothing, LCase("adobe acrobat standard"))
        End If
        If chWindow = 0 Then
            Return False
        End If
        If blnClose Then
            Res = SendMessage(chWindow, 16, 0, 0)
        End If
        Res = SendMessage(chWindow, 2, 0, 0)
        If Res = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsAcrobatHidden() As Boolean
        On Error Resume Next
        Dim chWindow
        chWindow = FindWindow("AdobeAcrobat", Nothing)
        If chWindow = 0 Then
            chWindow = FindWindow("AcrobatSDIWindow", Nothing)
        End If
        If chWindow = 0 Then
            chWindow = FindWindow(Nothing, LCase("adobe acrobat professional"))
        End If
        If chWindow = 0 Then
            chWindow = FindWindow(Nothing, LCase("adobe acrobat standard"))
        End If
        ' True whenever any lookup found a window, whatever its visibility, because a nonzero
        ' handle converts to True.
        If chWindow Then Return True
        Return False
    End Function

    ''' <summary>
    ''' By default, zooms with pdoNoVary at scale 100. Returns ZoomTo's result on success and False
    ''' after any failure in the COM steps.
    ''' </summary>
    Public Function SetPageZoom(ByVal strPDF As String, Optional ByVal lngType As ZoomType = ZoomType.pdoNoVary, Optional ByVal sngScale As Single = 100) As Boolean
        Dim AVDoc As Object, PDDoc As Object, PageView As Object
        Dim strPreviewPDF As String

        ' A missing file is raised as APP_ERROR, with the executing assembly's name as source,
        ' before any COM object is created.
        If File.Exists(strPDF) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDF & " does not exist.")
            Return False
        End If

        On Error GoTo ErrTrap
        PDDoc = CreateObject("AcroExch.PDDoc")
        AVDoc = CreateObject("AcroExch.AVDoc")
        PDDoc.Open(strPDF)
        ' The view is opened with only the text after the last backslash as its title; a path
        ' without a backslash makes InStrRev return 0, so the whole string is kept.
        strPreviewPDF = Mid(strPDF, InStrRev(strPDF, "\") + 1)
        AVDoc = PDDoc.OpenAVDoc(strPreviewPDF)
        PageView = AVDoc.GetAVPageView
        SetPageZoom = PageView.ZoomTo(lngType, sngScale)
        ' Saves to the input path, so the zoom change overwrites the original file.
        PDDoc.Save(0, strPDF)
        AVDoc.Close(True) 'Close without prompts
        PDDoc.Close
        Exit Function
ErrTrap:
        ' Cleanup mirrors the success path, then reports False instead of passing the error on.
        AVDoc.Close(True) 'Close without prompts
        PDDoc.Close
        Return False
    End Function

End Class
