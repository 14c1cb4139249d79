' Forwards mail, FDF/XFDF export and bookmark calls to a late-bound scripting object held in jso,
' and searches that object's bookmark tree. The EmailForm and export overloads fill in or leave
' out the arguments they lack and then pass straight through. The ExecuteBookmark overloads read
' the bookmark root and hand it to a recursive depth-first search, which executes bookmarks whose
' names match. The search passes its found flag between nested calls through the shared field d.
' Option Strict Off allows the late-bound member calls on Object.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Document
	
	''' <summary>
	''' Empty strings fill the BCC, subject and body slots, so every overload calls MailForm with
	''' six arguments.
	''' </summary>
	Public Sub EmailForm(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String)
		jso.MailForm(blnShowWindow, strTo, strCC, "", "", "")
	End Sub
	
	Public Sub EmailForm(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String, ByVal strBCC As String)
		jso.MailForm(blnShowWindow, strTo, strCC, strBCC, "", "")
	End Sub
	
	Public Sub EmailForm(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String, ByVal strBCC As String, ByVal strSubject As String)
		jso.MailForm(blnShowWindow, strTo, strCC, strBCC, strSubject, "")
	End Sub
	
	
	Public Sub EmailForm(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String, ByVal strBCC As String, ByVal strSubject As String, ByVal strBody As String)
		jso.MailForm(blnShowWindow, strTo, strCC, strBCC, strSubject, strBody)
	End Sub
	
	Public Function ExecuteBookmark(ByVal strBookmark As String) As Boolean

		Dim bkm As Object
		Dim blnSuccess As Boolean

		' If BookMarkRoot cannot be read, bkm stays Nothing, reading its Children fails inside the
		' search, and the result is False.
		On Error Resume Next
		bkm = jso.BookMarkRoot
		blnSuccess = ExecuteBookmarks(bkm, strBookmark, False, False)
		ExecuteBookmark = blnSuccess
	End Function
	
	Public Function ExecuteBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Boolean

		Dim bkm As Object
		Dim blnSuccess As Boolean

		On Error Resume Next
		bkm = jso.BookMarkRoot
		blnSuccess = ExecuteBookmarks(bkm, strBookmark, blnCaseSensitive, False)
		ExecuteBookmark = blnSuccess
	End Function
	
	Public Function ExecuteBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Boolean

		Dim bkm As Object

		On Error Resume Next
		bkm = jso.BookMarkRoot
		ExecuteBookmark = ExecuteBookmarks(bkm, strBookmark, blnCaseSensitive, blnWholeWord)
	End Function
	
	''' <summary>
	''' Checks each child of bkm in order, executes the first match at this level and stops that
	''' loop, and otherwise recurses into the child.
	''' </summary>
	Private Function ExecuteBookmarks(ByRef bkm As Object, ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean) As Boolean
		Dim varChildren As Object
		On Error Resume Next
		varChildren = bkm.Children
		
		Dim i As Short
		' A node whose Children cannot be read counts as no match; clearing Err ends the recursion
		' on that branch.
		If Err.Number Then
			Err.Clear()
		Else
			For i = 0 To UBound(varChildren)
				If blnWholeWord Then
					' StrComp returns 0 only for equal names; Text comparison ignores case, so
					' "Print" matches "print" unless blnCaseSensitive is True.
					If StrComp(varChildren(i).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
						varChildren(i).Execute()
						d = True
						Exit For
					End If
				Else
					' InStr returns the 1-based position of the match or 0, and any nonzero value
					' counts as True; for example, "Sub" in "Submit Form" gives 1.
					If InStr(1, varChildren(i).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
						varChildren(i).Execute()
						d = True
						Exit For
					End If
				End If
				' The subtree's result is stored in d, which becomes this call's return value.
				d = ExecuteBookmarks(varChildren(i), strBookmark, blnCaseSensitive, blnWholeWord)
				If d Then Exit For
			Next 
		End If
		ExecuteBookmarks = d
		d = False
	End Function
	
End Class
