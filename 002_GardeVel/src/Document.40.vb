' Wraps two late-bound handles on an open PDF: m_objDoc supplies the identifiers, keywords and
' page mode, and jso, the Acrobat JavaScript object, handles page operations, printing, metadata
' and annotation removal. Callers pass 1-based page numbers, and most methods subtract one to get
' the 0-based indexes jso expects. A value of 0 usually means a default, such as the last page or
' the whole document. Option Strict Off is what allows members to be called on these Object
' fields. After an error, the NewPage handlers set jso to Nothing, so every member that uses jso
' fails until jso is assigned again.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class Document
    
    ''' <summary>
    ''' With lngInsertAfterPage 0 the target index is NumPages - 1, so a 5-page target inserts after
    ''' index 4, its last page. A source start or end page of 0 leaves that argument out, so jso
    ''' falls back to the source's first or last page; otherwise both are converted to 0-based, e.g.
    ''' pages 2 to 4 become 1 and 3.
    ''' </summary>
    Public Sub InsertPages(ByVal strSourcePDF As String, ByVal lngInsertAfterPage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)

        If lngInsertAfterPage = 0 Then
            If lngStartPage = 0 And lngEndPage = 0 Then
                ' No start page specified, no end page specified.
                ' Insert the entire pdf at the end of the target.
                jso.InsertPages(jso.NumPages - 1, strSourcePDF)
            ElseIf lngStartPage = 0 Then
                ' No start page specified, but an end page is specified.
                ' Insert from the start of the pdf to the end page at the end of the target.
                jso.InsertPages(jso.NumPages - 1, strSourcePDF, , lngEndPage - 1)
            ElseIf lngEndPage = 0 Then
                ' A start page is specified but no end page is specified.
                ' Insert from the start in the source to the end of the pdf at the end of the target.
                jso.InsertPages(jso.NumPages - 1, strSourcePDF, lngStartPage - 1)
            Else
                ' Insert pages from the start page in the source to the end page at the end of the target.
                jso.InsertPages(jso.NumPages - 1, strSourcePDF, lngStartPage - 1, lngEndPage - 1)
            End If
        Else
            ' A positive lngInsertAfterPage N becomes index N - 1, so 3 inserts after the third
            ' page; a negative value is passed through unchanged.
            If lngStartPage = 0 And lngEndPage = 0 Then
                ' No start page specified, no end page specified.
                ' Insert the entire pdf at the specified page in the target.
                jso.InsertPages(IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF)
            ElseIf lngStartPage = 0 Then
                ' No start page specified, but an end page is specified.
                ' Insert from the start of the pdf to the end page after the specified page in the target.
                jso.InsertPages(IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF, , lngEndPage - 1)
            ElseIf lngEndPage = 0 Then
                ' A start page is specified but no end page is specified.
                ' Insert from the start page in the source to the end of the pdf after the specified page in the target.
                jso.InsertPages(IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF, lngStartPage - 1)
            Else
                ' Insert pages from the start page in the source to the end page at the after the specified page in the target.
                jso.InsertPages(IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF, lngStartPage - 1, lngEndPage - 1)
            End If
        End If

    End Sub
    
    Public ReadOnly Property InstanceID() As String
        Get
            InstanceID = m_objDoc.GetInstanceID
        End Get
    End Property
    Public ReadOnly Property PermanentID() As String
        Get
            PermanentID = m_objDoc.GetPermanentID
        End Get
    End Property
    
    Public Property Keywords() As String
        Get
            ' The getter and the setter both use the "Keywords" key, so they read and write the
            ' same entry.
            Keywords = m_objDoc.GetInfo("Keywords")
        End Get
        Set(value As String)
            m_objDoc.SetInfo("Keywords", value)
        End Set
    End Property
    
    Public ReadOnly Property ModDate() As Date
        Get
            ModDate = jso.ModDate
        End Get
    End Property
    
    Public Sub MovePage()
        ' Moves the first page (index 0) after the last page.
        jso.MovePage(0, jso.NumPages - 1)
    End Sub

    Public Sub MovePage(ByVal lngPage As Integer)
        ' A page of 0 or less maps to index 0; e.g. page 2 of a 4-page document gives MovePage(1,
        ' 3), making it the last page.
        jso.MovePage(IIf(lngPage > 0, lngPage - 1, 0), jso.NumPages - 1)
    End Sub

    Public Sub MovePage(ByVal lngPage As Integer, ByVal lngMoveAfterPage As Integer)
        ' A destination of 0 means after the last page, a positive N becomes N - 1, and a negative
        ' value is passed unchanged.
        jso.MovePage(IIf(lngPage > 0, lngPage - 1, 0), IIf(lngMoveAfterPage > 0, lngMoveAfterPage - 1, IIf(lngMoveAfterPage = 0, jso.NumPages - 1, lngMoveAfterPage)))
    End Sub
    
    Public Sub NewPage()

        On Error GoTo ErrHandler

        Dim sng As Object
        ' getPageBox with no page argument reads the first page's crop box, an array of left, top,
        ' right and bottom.
        sng = jso.getPageBox("Crop")
        ' The right edge (index 2) and top edge (index 1) are passed as width and height, which
        ' matches the first page's size when its crop box starts at the origin.
        jso.NewPage(0, sng(2), sng(1))


        Exit Sub

ErrHandler:

        ' Err.Raise keeps the original error number and description but sets the source to this
        ' assembly's name.
        jso = Nothing

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Sub

    Public Sub NewPage(ByVal lngInsertAfterPage As Integer)

        On Error GoTo ErrHandler

        Dim sng As Object
        sng = jso.getPageBox("Crop")

        ' -1 passes 0 to jso.NewPage; 0 passes NumPages, which places the new page at the end.
        If lngInsertAfterPage = -1 Then
            jso.NewPage(0, sng(2), sng(1))
        Else
            ' Unlike the other page arguments in this class, a positive lngInsertAfterPage is
            ' passed without subtracting one.
            jso.NewPage(IIf(lngInsertAfterPage > 0, lngInsertAfterPage, jso.NumPages), sng(2), sng(1))
        End If

        Exit Sub

ErrHandler:

        jso = Nothing

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Sub
    
    Public Property NoAutoComplete() As Boolean
        Get
            NoAutoComplete = jso.NoAutoComplete
        End Get
        Set(value As Boolean)
            jso.NoAutoComplete = value
        End Set
    End Property
    
    Public Property NoCache() As Boolean
        Get
            NoCache = jso.NoCache
        End Get
        Set(value As Boolean)
            jso.NoCache = value
        End Set
    End Property
    
    Public ReadOnly Property NumFields() As Integer
        Get
            NumFields = jso.NumFields
        End Get
    End Property
    
    Public ReadOnly Property NumPages() As Integer
        Get
            'Returns the number of pages in a document.
            NumPages = jso.NumPages
        End Get
    End Property
    
    Public ReadOnly Property NumTemplates() As Integer
        Get
            NumTemplates = jso.NumTemplates
        End Get
    End Property
    
    Public ReadOnly Property PageMode() As String
        Get
            PageMode = m_objDoc.GetPageMode
        End Get
    End Property
    
    Public ReadOnly Property PermStatusReady() As Boolean
        Get
            '   Gets the permission status flag.
            '	Returns the permanent status flag, which is true if all the permanent data
            '	is successfully loaded, and false otherwise.
            PermStatusReady = jso.PermStatusReady
        End Get
    End Property
    
    Public Function RemoveAnnotations() As Integer

        Dim lngDeletedAnnots As Integer
        Dim oAnnots As Object

        On Error GoTo ErrHandler

        ' Rescanning first lets getAnnots return the annotations currently in the document.
        jso.syncAnnotScan() 'Re-scans the document for all annotations.

        'Retrieves an array of all annotations in the document.
        oAnnots = jso.getAnnots()
        If Not IsArray(oAnnots) Then Exit Function

        ' When the loop finishes, the counter equals UBound + 1, which is the number destroyed;
        ' three annotations use indexes 0 to 2 and leave 3.
        For lngDeletedAnnots = 0 To UBound(oAnnots)
            oAnnots(lngDeletedAnnots).destroy()
        Next lngDeletedAnnots

        RemoveAnnotations = lngDeletedAnnots

        Exit Function

ErrHandler:

        RemoveAnnotations = -1

        ' The -1 result is set before Err.Raise throws, and the error is raised again with this
        ' assembly as its source.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)


    End Function

    Public Function RemoveAnnotations(ByVal lngPage As Integer) As Integer

        Dim lngDeletedAnnots As Integer
        Dim oAnnots As Object

        On Error GoTo ErrHandler

        jso.syncAnnotScan() 'Re-scans the document for all annotations.

        'Retrieves an array of annotations on the specified page.
        'If lngPage equals 0, retrieves all annotations in the document.
        'If lngPage is greater than 0, retrieves only the annotations on the specified page.
        If lngPage > 0 Then
            ' Page N maps to index N - 1, so only that page's annotations are removed; a page of 0
            ' or less takes the whole-document branch.
            oAnnots = jso.getAnnots(lngPage - 1)
        Else
            oAnnots = jso.getAnnots()
        End If
        If Not IsArray(oAnnots) Then Exit Function

        For lngDeletedAnnots = 0 To UBound(oAnnots)
            oAnnots(lngDeletedAnnots).destroy()
        Next lngDeletedAnnots

        ' As in the parameterless overload, the counter's value after the loop is the count of
        ' destroyed annotations.
        RemoveAnnotations = lngDeletedAnnots

        Exit Function

ErrHandler:

        RemoveAnnotations = -1

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)


    End Function
    
End Class
