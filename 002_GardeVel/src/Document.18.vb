' Both functions build a nested bookmark tree under the BookMarkRoot of the object held in jso,
' from a two-dimensional table whose first column holds titles indented with leading spaces. They
' walk the rows in order, with nBM as the current parent and i as the insert position. When the
' next row is deeper, they step into the last child created; when it is shallower, they climb
' Parent links. The last row is added after the loop, because each pass compares a row with the
' one after it.
Option Strict Off
Option Explicit On

Partial Public Class Document
	
	''' <summary>
	''' Column 1 holds a one-based page number, and columns 2 and 3 hold scroll coordinates when the
	''' second dimension's upper bound is 3. When blnExpand is False, the current parent is closed
	''' after each insert.
	''' </summary>
	Public Function CreateBookmarksFromArray2(ByVal varArray As Array, ByVal blnExpand As Boolean) As Integer
		'示例1：创建标记
		'
		'创建有嵌套结构、并跳转到指定页面的书签
		'
		'使用CreateBookmarksFromArray的第一个版本注意事项：
		'1. 改变参数时，需调整本函数里的下标False
		'2. 调用了扩展函数CountLeadingSpaces()，该函数的定义见类模块 Document-basicExtend.cls.
		'
		'（相关介绍请参考 Internet上 "Adobe Acrobat JavaScript Bible Chapter 9 Examples" 一文！）
		
		On Error GoTo ErrHandler
		
		Dim nBM As Object
		Dim Children As Object 'Variable to reference a bookmark's Children collection
		Dim i As Short
		Dim lngBmCount As Integer
		Dim intCurrLvl As Short 'bookmark level of current line in loop
		Dim intPrevLvl As Short 'bookmark level of previous line in loop
		Dim j As Short
		Dim k As Short 'loop counter
		Dim stkParentLevels As New Stack(Of Short)
		
		nBM = jso.BookMarkRoot
		
		'最好先处理缩进，否则会增加代码的复杂性，导致出现许多错误，当然也可以在开始算好一级书签
		
		For k = 0 To UBound(varArray, 1) - 1
			'Level 1：
			'If upper bound of array is 3 then bookmark entry has extra column for order of bookmark
			If UBound(varArray, 2) = 3 Then
				'you must set the level parent firstly
				nBM.createChild(LTrim(varArray(k, 0)), "this.pageNum = " & varArray(k, 1) - 1 & ";this.scroll(" & varArray(k, 2) & ", " & varArray(k, 3) & ");", i)
			Else
				' The subtraction binds tighter than the concatenation, so page 5 gives the script
				' "this.pageNum = 4;".
				nBM.createChild(LTrim(varArray(k, 0)), "this.pageNum = " & varArray(k, 1) - 1 & ";", i)
			End If
			
			'默认是打开的，全部收起
			If Not blnExpand Then
				nBM.Open = False
			End If
			
			i = i + 1 'keep track of child sequence
			lngBmCount = lngBmCount + 1
			
			'Level 2+:
			If CountLeadingSpaces(varArray(k + 1, 0)) > CountLeadingSpaces(varArray(k, 0)) Then
				'Enter the baseline procedure;
				Children = nBM.Children
				j = UBound(Children, 1)
				' The child at the upper bound is the bookmark just created; i resets so that its
				' first child goes at position 0.
				nBM = Children(j)
				stkParentLevels.Push(CountLeadingSpaces(varArray(k, 0)))
				i = 0
			End If
			
			intCurrLvl = CountLeadingSpaces(varArray(k + 1, 0)) 'get # leading spaces from next bookmark
			intPrevLvl = CountLeadingSpaces(varArray(k, 0)) 'get number of leading spaces from previously created bookmark
			
			If intCurrLvl < intPrevLvl Then
				' Each pass leaves one parent indented at least as far as the next row, so a level
				' may be any number of spaces wide.
				While stkParentLevels.Count > 0 AndAlso intCurrLvl <= stkParentLevels.Peek()
					nBM = nBM.Parent
					' Setting i to the parent's child count makes the next sibling go after the
					' existing children.
					i = UBound(nBM.Children, 1) + 1
					stkParentLevels.Pop() '直到和前面相匹配
				End While
			End If
		Next k
		' After the loop, k equals the table's last row index, a row that had no following row to
		' compare with.
		If UBound(varArray, 2) = 3 Then
			nBM.createChild(LTrim(varArray(k, 0)), "this.pageNum = " & varArray(k, 1) - 1 & ";this.scroll(" & varArray(k, 2) & ", " & varArray(k, 3) & ");", i)
		Else
			nBM.createChild(LTrim(varArray(k, 0)), "this.pageNum = " & varArray(k, 1) - 1 & ";", i)
		End If
		
		If Not blnExpand Then
			nBM.Open = False
		End If
		lngBmCount = lngBmCount + 1
		
		nBM = Nothing
		
		'Return the number of bookmarks created
		CreateBookmarksFromArray2 = lngBmCount
		Exit Function
		
ErrHandler: 
		' The result is set to -1, but Err.Raise then passes the error on to the caller, tagged
		' with the assembly name.
		CreateBookmarksFromArray2 = -1
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' Column 1 is passed unchanged as the bookmark's action script, and the current parent is
	''' always closed after each insert.
	''' </summary>
	Public Function CreateBookmarksFromArray3(ByVal varArray As Object) As Integer
		'Purpose: Uses an associative array to create bookmarks.
		'Input: array with indented bookmark name and bookmark action.
		'Output: number of bookmarks created or -1 on error.
		On Error GoTo ErrHandler
		Dim nBM As Object
		Dim Children As Object 'Variable to reference a bookmark's Children collection
		Dim i As Short 'bookmark title index
		Dim lngBmCount As Integer
		Dim intCurrLvl As Short 'bookmark level of current line in loop
		Dim intPrevLvl As Short 'bookmark level of previous line in loop
		Dim j As Short
		Dim k As Short 'loop counter
		Dim stkParentLevels As New Stack(Of Short)
		
		nBM = jso.BookMarkRoot
		
		'最好先处理缩进，否则会增加代码的复杂性，导致出现许多错误，当然也可以在开始算好一级书签
		
		For k = 0 To UBound(varArray, 1) - 1
			'Level 1：
			nBM.createChild(LTrim(varArray(k, 0)), varArray(k, 1), i)
			'默认是打开的，全部收起
			nBM.Open = False
			
			i = i + 1 'keep track of child sequence
			lngBmCount = lngBmCount + 1
			
			'Level 2+:
			If CountLeadingSpaces(varArray(k + 1, 0)) > CountLeadingSpaces(varArray(k, 0)) Then
				'Enter the baseline procedure;
				Children = nBM.Children
				j = UBound(Children, 1)
				nBM = Children(j)
				stkParentLevels.Push(CountLeadingSpaces(varArray(k, 0)))
				i = 0
			End If
			
			intCurrLvl = CountLeadingSpaces(varArray(k + 1, 0)) 'get # leading spaces from next bookmark
			intPrevLvl = CountLeadingSpaces(varArray(k, 0)) 'get number of leading spaces from previously created bookmark
			
			If intCurrLvl < intPrevLvl Then
				While stkParentLevels.Count > 0 AndAlso intCurrLvl <= stkParentLevels.Peek()
					nBM = nBM.Parent
					' This keeps the same insert position rule as the first function.
					i = UBound(nBM.Children, 1) + 1
					stkParentLevels.Pop() '直到和前面相匹配
				End While
			End If
		Next k
		' This adds the final row, where k is now the table's last index.
		nBM.createChild(LTrim(varArray(k, 0)), varArray(k, 1), i)
		
		'默认是打开的，全部收起
		nBM.Open = False
		
		lngBmCount = lngBmCount + 1
		
		nBM = Nothing
		'Return the number of bookmarks created
		CreateBookmarksFromArray3 = lngBmCount
		Exit Function
		
ErrHandler: 
		CreateBookmarksFromArray3 = -1
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
End Class
