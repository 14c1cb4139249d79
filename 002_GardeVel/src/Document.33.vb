' Forwards form-data export, data-object export, page extraction and file-size queries to the
' late-bound scripting document object in jso, which every member uses and which must refer to a
' document before any call. Option Strict Off is what allows these calls on a plain Object.
' Overloads differ only in which optional arguments they pass. Callers give 1-based page numbers,
' which are converted to 0-based, with 0 meaning an open bound.
Option Strict Off
Option Explicit On

Partial Public Class Document
	
	'Cached Javscript document object
	
	Public Sub ExportAsXFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array)
		' When varFields is Nothing, IsArray returns False, so the field list is left out of the
		' call instead of being passed.
		If Not IsArray(varFields) Then
			jso.ExportAsXFDF(blnAllFields, blnNoPassword)
		Else
			jso.ExportAsXFDF(blnAllFields, blnNoPassword, varFields)
		End If
	End Sub
	
	Public Sub ExportAsXFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array, ByVal strPath As String)
		If Not IsArray(varFields) Then
			' The empty argument slot skips the optional field list while still passing the path
			' in its position.
			jso.ExportAsXFDF(blnAllFields, blnNoPassword, , strPath)
		Else
			jso.ExportAsXFDF(blnAllFields, blnNoPassword, varFields, strPath)
		End If
	End Sub
	
	Public Sub ExportAsXFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array, ByVal strPath As String, ByVal blnAnnotations As Boolean)
		If Not IsArray(varFields) Then
			jso.ExportAsXFDF(blnAllFields, blnNoPassword, , strPath, blnAnnotations)
		Else
			jso.ExportAsXFDF(blnAllFields, blnNoPassword, varFields, strPath, blnAnnotations)
		End If
	End Sub
	
	Public Sub ExportAsText(ByVal blnNoPassword As Boolean, ByVal varFields As System.Array)
		If Not IsArray(varFields) Then
			jso.ExportAsText(blnNoPassword)
		Else
			jso.ExportAsText(blnNoPassword, varFields)
		End If
	End Sub
	
	Public Sub ExportAsText(ByVal blnNoPassword As Boolean, ByVal varFields As System.Array, ByVal strPath As String)
		If Not IsArray(varFields) Then
			jso.ExportAsText(blnNoPassword, , strPath)
		Else
			jso.ExportAsText(blnNoPassword, varFields, strPath)
		End If
	End Sub
	
	Public Sub ExtractPages(ByVal strPath As String)
		' The scripting object counts pages from 0, so NumPages - 1 is the last page; for 10 pages
		' the range is 0 to 9.
		jso.ExtractPages(0, jso.NumPages - 1, strPath)
	End Sub
	
	Public Sub ExtractPages(ByVal strPath As String, ByVal lngStartPage As Integer)
		' A start of 0 means the first page; otherwise the 1-based number is shifted down, so 3
		' becomes index 2.
		If lngStartPage = 0 Then
			jso.ExtractPages(0, jso.NumPages - 1, strPath)
		Else
			jso.ExtractPages(lngStartPage - 1, jso.NumPages - 1, strPath)
		End If
	End Sub
	
End Class
