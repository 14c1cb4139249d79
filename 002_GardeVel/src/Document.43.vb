' Each public method takes the bookmark root from the late-bound jso object and passes it to a
' private recursive walker. The walker reads Children, changes the bookmarks that qualify and
' recurses into the children. Option Strict Off is what lets these late-bound member calls
' compile. The walkers keep their totals in the instance fields h, j, k and l, and keep the depth
' in avance, rather than passing them as arguments, so one walk must finish before another starts
' on the same instance. Errors inside a walker are absorbed by On Error Resume Next, while each
' public wrapper raises errors again with this assembly's name as the source.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Document
	''' <summary>
	''' Running count for SetBookmarkNames; j, k and l play the same role for SetBookmarkStyles,
	''' SetBookmarkExpands and SetBookmarkProperties.
	''' </summary>
	Private h As Integer
	Private j As Integer
	Private k As Integer
	Private l As Integer
	
	''' <summary>
	''' Renames bookmarks below bkm and returns how many were renamed in the whole subtree. Each
	''' call adds to h, returns h and then zeroes it; the caller stores that return back into h
	''' after each recursive call, so the total keeps growing and h is 0 when the outermost call
	''' ends. Example with blnSearchAll True: the root's first child matches (h = 1), and one of its
	''' children matches (the nested call raises h to 2, returns 2, zeroes h, and the caller sets h
	''' = 2), so the result is 2.
	''' </summary>
	Private Function SetBookmarkNames(ByRef bkm As Object, ByRef strName As String, ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean, ByRef blnSearchAll As Boolean) As Integer
		On Error Resume Next
		Dim varBookmarks As Object = bkm.Children
		' A bookmark whose Children cannot be read raises here; the error is cleared and its
		' subtree adds nothing to the count.
		If Err.Number <> 0 Then
			Err.Clear()
		Else
			Dim intLoop As Short
			For intLoop = 0 To UBound(varBookmarks)
				' A blank or whitespace-only search text matches every bookmark visited.
				If Trim(strBookmark) = "" Then
					varBookmarks(intLoop).Name = strName
					h = h + 1
					' Exit For leaves only this sibling loop and also skips recursing into the
					' bookmark just changed. The caller keeps walking its own remaining siblings,
					' so with blnSearchAll False at most one bookmark changes per sibling list
					' reached.
					If blnSearchAll = False Then Exit For
				Else
					' Whole word means the entire name equals strBookmark; Binary compares exactly
					' and Text ignores case.
					If blnWholeWord = True Then
						If StrComp(varBookmarks(intLoop).Name, strBookmark, IIf(blnCaseSensitive = True, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
							varBookmarks(intLoop).Name = strName
							h = h + 1
							If blnSearchAll = False Then Exit For
						End If
					Else
						' Otherwise any occurrence inside the name counts; for example, searching
						' "intro" with case ignored matches "Introduction".
						If InStr(1, varBookmarks(intLoop).Name, strBookmark, IIf(blnCaseSensitive = True, CompareMethod.Binary, CompareMethod.Text)) <> 0 Then
							varBookmarks(intLoop).Name = strName
							h = h + 1
							If blnSearchAll = False Then Exit For
						End If
					End If
				End If
				'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				h = SetBookmarkNames(varBookmarks(intLoop), strName, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
			Next intLoop
		End If
		' Return the running total, then zero h so the next top-level call starts from 0; a
		' recursive caller restores h from this return value at once.
		SetBookmarkNames = h
		h = 0
	End Function
	
	''' <summary>
	''' Styles only the first top-level bookmark. The omitted search text defaults to blank and
	''' blnSearchAll to False, so SetBookmarkStyles stops after the root's first child and returns
	''' 1, or 0 when there are no bookmarks.
	''' </summary>
	Public Function SetBookmarkStyle(ByVal lngStyle As GardeVel.BookmarkStyleType) As Integer
		
		On Error GoTo PROC_ERR
		
		' Values outside 0 to 3, the range of the Acrobat bookmark style property, fall back to
		' normal.
		If lngStyle < 0 Or lngStyle > 3 Then lngStyle = GardeVel.BookmarkStyleType.pdoBookmarkNormal
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		'UPGRADE_WARNING: Call was upgraded to <Object>.SetBookmarkStyles. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		SetBookmarkStyle = SetBookmarkStyles(objRoot, CShort(lngStyle))
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		' On failure the return is set to -1, and the same error number and description are then
		' raised again with this assembly's name as the source.
		SetBookmarkStyle = -1
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' With a search text and blnSearchAll defaulting to False, each sibling list reached stops at
	''' its first case-insensitive substring match.
	''' </summary>
	Public Function SetBookmarkStyle(ByVal lngStyle As GardeVel.BookmarkStyleType, ByVal strBookmark As String) As Integer
		
		On Error GoTo PROC_ERR
		
		If lngStyle < 0 Or lngStyle > 3 Then lngStyle = GardeVel.BookmarkStyleType.pdoBookmarkNormal
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		'UPGRADE_WARNING: Call was upgraded to <Object>.SetBookmarkStyles. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		SetBookmarkStyle = SetBookmarkStyles(objRoot, CShort(lngStyle), strBookmark)
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		SetBookmarkStyle = -1
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' As above, with blnCaseSensitive choosing between an exact and a case-insensitive comparison.
	''' </summary>
	Public Function SetBookmarkStyle(ByVal lngStyle As GardeVel.BookmarkStyleType, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Integer
		
		On Error GoTo PROC_ERR
		
		If lngStyle < 0 Or lngStyle > 3 Then lngStyle = GardeVel.BookmarkStyleType.pdoBookmarkNormal
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		'UPGRADE_WARNING: Call was upgraded to <Object>.SetBookmarkStyles. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		SetBookmarkStyle = SetBookmarkStyles(objRoot, CShort(lngStyle), strBookmark, blnCaseSensitive)
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		SetBookmarkStyle = -1
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' Adds the choice of whole-name equality instead of substring matching.
	''' </summary>
	Public Function SetBookmarkStyle(ByVal lngStyle As GardeVel.BookmarkStyleType, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Integer
		
		On Error GoTo PROC_ERR
		
		If lngStyle < 0 Or lngStyle > 3 Then lngStyle = GardeVel.BookmarkStyleType.pdoBookmarkNormal
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		'UPGRADE_WARNING: Call was upgraded to <Object>.SetBookmarkStyles. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		SetBookmarkStyle = SetBookmarkStyles(objRoot, CShort(lngStyle), strBookmark, blnCaseSensitive, blnWholeWord)
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		SetBookmarkStyle = -1
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' With blnSearchAll True, every matching bookmark anywhere in the tree is styled.
	''' </summary>
	Public Function SetBookmarkStyle(ByVal lngStyle As GardeVel.BookmarkStyleType, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal blnSearchAll As Boolean) As Integer
		
		On Error GoTo PROC_ERR
		
		If lngStyle < 0 Or lngStyle > 3 Then lngStyle = GardeVel.BookmarkStyleType.pdoBookmarkNormal
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		SetBookmarkStyle = SetBookmarkStyles(objRoot, CShort(lngStyle), strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		SetBookmarkStyle = -1
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' Sets Style on matching bookmarks below bkm, using j as the running count with the same
	''' return, zero and restore pattern as SetBookmarkNames. The optional arguments default to a
	''' blank search, case-insensitive substring matching and stopping at the first change per
	''' sibling list.
	''' </summary>
	Private Function SetBookmarkStyles(ByRef bkm As Object, ByVal lngStyle As Short, Optional ByRef strBookmark As String = "", Optional ByRef blnCaseSensitive As Boolean = False, Optional ByRef blnWholeWord As Boolean = False, Optional ByRef blnSearchAll As Boolean = False) As Integer
		On Error Resume Next
		'UPGRADE_WARNING: Couldn't resolve default property of object bkm.Children. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim varBookmarks As Object = bkm.Children
		If Err.Number <> 0 Then
			Err.Clear()
		Else
			Dim intLoop As Short
			For intLoop = 0 To UBound(varBookmarks)
				' A blank search text styles each bookmark visited.
				If Trim(strBookmark) = "" Then
					'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Style. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					varBookmarks(intLoop).Style = lngStyle
					j = j + 1
					' As in SetBookmarkNames, leaving the loop also skips the children of the
					' bookmark just changed.
					If blnSearchAll = False Then Exit For
				Else
					If blnWholeWord = True Then
						'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						If StrComp(varBookmarks(intLoop).Name, strBookmark, IIf(blnCaseSensitive = True, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
							'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Style. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							varBookmarks(intLoop).Style = lngStyle
							j = j + 1
							If blnSearchAll = False Then Exit For
						End If
					Else
						'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						If InStr(1, varBookmarks(intLoop).Name, strBookmark, IIf(blnCaseSensitive = True, CompareMethod.Binary, CompareMethod.Text)) <> 0 Then
							'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Style. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							varBookmarks(intLoop).Style = lngStyle
							j = j + 1
							If blnSearchAll = False Then Exit For
						End If
					End If
				End If
				'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				j = SetBookmarkStyles(varBookmarks(intLoop), lngStyle, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
			Next intLoop
		End If
		' Return the total and zero j for the next top-level call.
		SetBookmarkStyles = j
		j = 0
	End Function
	
	''' <summary>
	''' Opens or closes every bookmark in the tree and returns how many were set.
	''' </summary>
	Public Function SetBookmarkExpanded(ByVal blnExpand As Boolean) As Integer
		
		On Error GoTo PROC_ERR
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		'UPGRADE_WARNING: Call was upgraded to <Object>.SetBookmarkExpands. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		SetBookmarkExpanded = SetBookmarkExpands(objRoot, blnExpand)
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		SetBookmarkExpanded = -1
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' Sets Open on every child at each level, with no name filter and no early exit, and recurses
	''' into each one; k carries the count the same way h does.
	''' </summary>
	Private Function SetBookmarkExpands(ByRef bkm As Object, ByRef blnExpand As Boolean) As Integer
		
		On Error Resume Next
		'UPGRADE_WARNING: Couldn't resolve default property of object bkm.Children. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim varBookmarks As Object = bkm.Children
		If Err.Number <> 0 Then
			Err.Clear()
		Else
			Dim intLoop As Short
			For intLoop = 0 To UBound(varBookmarks)
				If blnExpand = True Then
					'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					varBookmarks(intLoop).Open = True
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					varBookmarks(intLoop).Open = False
				End If
				' Each bookmark counts whether or not its Open value changed, so the result equals
				' the number of bookmarks reached. Example: two top-level bookmarks, the first
				' with three children, gives 5.
				k = k + 1
				'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				k = SetBookmarkExpands(varBookmarks(intLoop), blnExpand)
			Next intLoop
		End If
		' Return the total and zero k for the next call.
		SetBookmarkExpands = k
		k = 0
		
	End Function
	
	''' <summary>
	''' Sets Color and Style on every bookmark at depth intLevel, where 1 means the root's direct
	''' children and 2 their children. Returns the number changed, -1 when no colour array is given,
	''' and -2 on a later error before that error is raised again.
	''' </summary>
	Public Function SetBookmarkProperty(ByVal varColor As System.Array, ByVal lngStyle As GardeVel.BookmarkStyleType, ByVal intLevel As Short) As Integer
		
		' A Nothing array fails IsArray, so the method returns -1 before any bookmark is touched.
		If IsArray(varColor) = False Then
			SetBookmarkProperty = -1
			Exit Function
		End If
		
		On Error GoTo PROC_ERR
		
		'UPGRADE_WARNING: Couldn't resolve default property of object jso.BookMarkRoot(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim objRoot As Object = jso.BookMarkRoot
		SetBookmarkProperty = SetBookmarkProperties(objRoot, varColor, lngStyle, intLevel)
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		SetBookmarkProperty = -2
		'UPGRADE_WARNING: Reflection.Assembly.GetExecutingAssembly() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
	
	''' <summary>
	''' Depth-first walk that tracks levels in avance and assigns the colour array as it is to each
	''' matching bookmark's Color property; l carries the count with the same return, zero and
	''' restore pattern as h.
	''' </summary>
	Private Function SetBookmarkProperties(ByRef bkm As Object, ByRef varColor As System.Array, ByRef lngStyle As Integer, ByRef intLevel As Short) As Integer
		
		On Error Resume Next
		'UPGRADE_WARNING: Couldn't resolve default property of object bkm.Children. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim varBookmarks As Object = bkm.Children
		Dim blnQuit As Boolean
		If Err.Number <> 0 Then
			Err.Clear()
			blnQuit = True
		Else
			' blnQuit is a fresh local set True only when Children cannot be read, so in this
			' branch the increment always runs.
			If blnQuit = False Then avance = avance + 1
			Dim intLoop As Short
			For intLoop = 0 To UBound(varBookmarks)
				' Example: with intLevel 2, avance is 1 for the root's children, which are
				' skipped, and 2 inside each of them, so only the root's grandchildren change. An
				' intLevel of 0 or below, or deeper than the tree, never matches and returns 0.
				If avance = intLevel Then
					'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Color. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					varBookmarks(intLoop).Color = varColor
					'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks().Style. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					varBookmarks(intLoop).Style = lngStyle
					l = l + 1
				End If
				'UPGRADE_WARNING: Couldn't resolve default property of object varBookmarks(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				l = SetBookmarkProperties(varBookmarks(intLoop), varColor, lngStyle, intLevel)
			Next intLoop
			' Undo this level's increment so the siblings of bkm are compared at the same depth
			' and avance is back to 0 after the outermost call.
			avance = avance - 1
		End If
		' Return the total and zero l for the next call.
		SetBookmarkProperties = l
		l = 0
		
	End Function
End Class
