' Copies the bookmark tree of one PDF into another and reads a PDF's bookmarks into a
' two-dimensional table, driving Acrobat through late-bound COM objects and its JavaScript object.
' Both public methods make two passes over the top-level bookmarks. The first pass takes a count
' from the dochildbis helpers to size the table. The second executes each bookmark so Acrobat
' navigates to it, then records the current page number and, for Acrobat 7 or later, the
' mouseX/mouseY values. BookmarksToPDF then rebuilds the tree under the target's bookmark root,
' nesting rows by their level, and saves the target; the shared field avance means two calls
' running at once on one instance would interfere.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports System.Drawing.Imaging
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Public NotInheritable Class CreatePDF

#Region "Declarations"

    ''' <summary>
    ''' Error number raised to the caller when an input file does not exist.
    ''' </summary>

#End Region

#Region "Bookmarks"

    '*******************************************************************************
    'Purpose:  Copies the bookmarks of the source PDF Document into the
    '          target PDF Document.
    'Inputs:   strSourcePDF, strTargetPDF
    'Returns:  The number of bookmarks, or -1 on error
    '*******************************************************************************
    Public Function BookmarksToPDF(ByVal strSourcePDF As String, ByVal strTargetPDF As String) As Integer

        ' No error handler is active yet, so Err.Raise reaches the caller as an exception and the
        ' return value set just before is never seen.
        If IO.File.Exists(strSourcePDF) = False Then
            BookmarksToPDF = 0
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strSourcePDF & " does not exist.")
            Exit Function
        End If

        If IO.File.Exists(strTargetPDF) = False Then
            BookmarksToPDF = 0
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strTargetPDF & " does not exist.")
            Exit Function
        End If

        ' Until the handler switch below, failing COM calls are skipped silently; if the source
        ' cannot be opened the method returns 0 and the target is untouched.
        On Error Resume Next

        avance = 0

        Dim temp As Object
        Dim varBMTemp As Object
        Dim i As Short
        Dim j As Short
        Dim um As Short
        Dim dm As Short
        Dim k As Short
        Dim l As Short
        Dim m As Object
        Dim k1 As Object
        Dim k2 As Object
        Dim k3 As Object
        Dim k4 As Object
        Dim k5 As Object
        Dim avDoc As Object
        Dim pdDoc As Object
        Dim pdDoc1 As Object
        Dim jsObj As Object
        Dim enreg As Object
        Dim enreg1 As Object
        Dim akk As Short
        Dim recoit1 As Short
        Dim recoit2 As Short
        Dim retour As Integer
        Dim page As Object
        Dim Title As Object

        pdDoc1 = CreateObject("AcroExch.PDDoc")
        avDoc = CreateObject("AcroExch.AVDoc")

        If avDoc.Open(strSourcePDF, "temp") Then

            page = avDoc.GetAVPageView()
            pdDoc1 = page.GetDoc()
            jsObj = pdDoc1.GetJSObject()
            k5 = jsObj.BookMarkRoot

            ' Set the Layout into SinglePage Mode and count the bookmarks
            jsObj.Layout = "SinglePage"
            enreg = jsObj.BookMarkRoot.Children
            avance = 1

            ' Put the Bookmarks in a temporary Table 
            'To reset the bookmars in the file, the execute method is needed to be used that's to say we need to put the 
            'bookmarks in a temp Array before to start


            recoit1 = -1
            recoit1 = UBound(enreg)
            ' Counting pass: each top-level bookmark adds one and the helper's return becomes the
            ' running total that sizes the table below; varBMTemp is still unallocated here.
            For akk = 0 To recoit1
                k = k + 1
                k = dochildbis(akk, enreg, k, page, varBMTemp)
            Next akk

            ' Setting our Array varBookmark
            If Val(AcrobatVersion) >= 7.0 Then
                ' Columns: 0 name, 1 page number, 2 nesting level, and for Acrobat 7 or later 3
                ' and 4 the mouseX and mouseY values read after navigation.
                ReDim varBMTemp(k - 1, 4)
            Else
                ReDim varBMTemp(k - 1, 2)
            End If
            k = 0
            For akk = 0 To recoit1
                varBMTemp(k, 0) = enreg(akk).Name
                ' Executing the bookmark moves the page view to its destination, which is how its
                ' page number and position are obtained here.
                enreg(akk).Execute()
                Title = page.GetPage()
                varBMTemp(k, 1) = Title.GetNumber()
                varBMTemp(k, 2) = avance

                If Val(AcrobatVersion) >= 7.0 Then
                    varBMTemp(k, 3) = jsObj.mouseX
                    varBMTemp(k, 4) = jsObj.mouseY
                End If
                k = k + 1
                ' k restarts from 0 in this pass, so each helper call continues filling rows right
                ' after the one just written.
                k = dochildbis(akk, enreg, k, page, varBMTemp)
            Next akk
            avance = 0

            ' Save the Bookmarks from the temporary table to the target file
            pdDoc1.Close()
            avDoc.Close(0)

            pdDoc = CreateObject("AcroExch.PDDoc")

            avDoc.Open(strTargetPDF, "tmp")

            avDoc.BringToFront()
            page = avDoc.GetAVPageView()
            pdDoc = page.GetDoc()

            ' From here any error while writing the target jumps to err888, which closes the
            ' documents and returns -1.
            On Error GoTo err888

            jsObj = pdDoc.GetJSObject()

            ' enreg is the current parent in the target, starting at the root; the loop below
            ' moves it down and up the tree.
            enreg = jsObj.BookMarkRoot

            Dim n As Short
            n = 0
            avance = 0
            Dim recup As Boolean
            recup = False
            For dm = 0 To k - 1
                page.GoTo(varBMTemp(dm, 1))
                If Val(AcrobatVersion) >= 7.0 Then
                    ' The action is JavaScript that sets the page and scrolls, e.g. row ("Intro",
                    ' 3, 1, 0, 500) gives "this.pageNum = 3;this.scroll(0,500);".
                    enreg.createChild(varBMTemp(dm, 0), "this.pageNum = " & varBMTemp(dm, 1) & ";this.scroll(" & varBMTemp(dm, 3) & "," & varBMTemp(dm, 4) & ");", avance)
                Else
                    enreg.createChild(varBMTemp(dm, 0), "this.pageNum = " & varBMTemp(dm, 1), avance)
                End If
                avance = avance + 1
                If dm < k - 1 Then
                    ' Next row is deeper: descend into the bookmark just created (the last child)
                    ' and insert from index 0. With levels 1,2,2,1, row 0 goes to root index 0,
                    ' enreg becomes that bookmark, and rows 1 and 2 go to indexes 0 and 1 under
                    ' it.
                    If varBMTemp(dm + 1, 2) > varBMTemp(dm, 2) Then
                        enreg1 = enreg.Children
                        n = UBound(enreg1)
                        enreg = enreg1(n)
                        avance = 0
                    End If
                    ' Next row is shallower: climb one parent per level of difference and append
                    ' after existing children. In the example, row 2 (level 2) to row 3 (level 1)
                    ' climbs once to the root, avance = UBound + 1 = 1, so row 3 becomes the
                    ' root's second child.
                    If varBMTemp(dm + 1, 2) < varBMTemp(dm, 2) Then
                        akk = varBMTemp(dm + 1, 2)
                        recoit2 = varBMTemp(dm, 2)
                        Do While akk < recoit2
                            enreg = enreg.Parent
                            avance = UBound(enreg.Children) + 1
                            akk = akk + 1
                        Loop
                    End If
                End If
            Next dm

            pdDoc.SetPageMode(1)
            ' The target is written back to its own path.
            pdDoc.Save(1, strTargetPDF)

            jsObj.CloseDoc()
            pdDoc.Close()

            avDoc.Close(0)
            pdDoc1 = Nothing
            avDoc = Nothing
            jsObj = Nothing

        End If
        ' k is the number of rows copied, or 0 if the source did not open.
        BookmarksToPDF = k
        Exit Function

' Cleanup runs under Resume Next because any of these objects may already be closed or unset.
err888:
        On Error Resume Next
        jsObj.CloseDoc()
        pdDoc.Close()
        pdDoc1.Close()
        avDoc.Close(0)
        pdDoc1 = Nothing
        avDoc = Nothing
        jsObj = Nothing
        BookmarksToPDF = -1
    End Function
    '*******************************************************************************
    'Purpose:  Returns the bookmarks into an array 
    'Inputs:   strPDFFile
    'Returns:  The number of bookmarks; the bookmarks are returned in varBookmarks
    '*******************************************************************************
    Public Function BookmarksToArray(ByVal strPDFFile As String, ByRef varBookmarks As System.Array) As Integer

        ' As in BookmarksToPDF, a missing file raises the error straight to the caller.
        If IO.File.Exists(strPDFFile) = False Then
            BookmarksToArray = 0
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Function
        End If

        On Error Resume Next

        avance = 0

        Dim enreg As Object
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim l As Short
        Dim m As Object
        Dim n As Object
        Dim o As Object
        Dim p As Object
        Dim q As Object
        Dim r As Object
        Dim pdDoc As Object
        Dim avDoc As Object
        Dim jsObj As Object
        Dim enreg1 As Object
        Dim akk As Short
        Dim varBMTemp(,) As Object
        Dim recoit1 As Short
        Dim recoit2 As Short
        Dim retour As Integer
        Dim page As Object
        Dim pageNum As Object

        pdDoc = CreateObject("AcroExch.PDDoc")
        avDoc = CreateObject("AcroExch.AVDoc")

        If avDoc.Open(strPDFFile, "temp") Then

            page = avDoc.GetAVPageView()
            pdDoc = page.GetDoc()
            jsObj = pdDoc.GetJSObject()
            q = jsObj.BookMarkRoot

            ' Set the Layout into SinglePage Mode and count the bookmarks
            jsObj.Layout = "SinglePage"
            enreg = jsObj.BookMarkRoot.Children
            avance = 1

            ' Store bookmarks in a temporary table
            recoit1 = -1
            recoit1 = UBound(enreg)
            For akk = 0 To recoit1
                k = k + 1
                ' Counting pass as in BookmarksToPDF; here the caller's varBookmarks is handed to
                ' the helper, and it is replaced by the filled table at the end.
                k = dochildbis2(akk, enreg, k, page, varBookmarks, jsObj)
            Next akk

            ' Set our Array varBookmark
            If Val(AcrobatVersion) >= 7.0 Then
                ReDim varBMTemp(k - 1, 4)
            Else
                ReDim varBMTemp(k - 1, 2)
            End If
            k = 0
            For akk = 0 To recoit1
                varBMTemp(k, 0) = enreg(akk).Name
                enreg(akk).Execute()
                pageNum = page.GetPage()
                ' Column order differs from BookmarksToPDF: here 1 is the nesting level and 2 the
                ' page number.
                varBMTemp(k, 1) = avance
                varBMTemp(k, 2) = pageNum.GetNumber()

                If Val(AcrobatVersion) >= 7.0 Then
                    varBMTemp(k, 3) = jsObj.mouseX
                    varBMTemp(k, 4) = jsObj.mouseY
                End If
                k = k + 1
                k = dochildbis2(akk, enreg, k, page, varBMTemp, jsObj)
            Next akk
            avance = 0

            ' Closing runs under Resume Next, so a failure here does not stop the table from being
            ' returned.
            pdDoc.Close()
            avDoc.Close(0)
            jsObj.CloseDoc()
            pdDoc = Nothing
            avDoc = Nothing
            jsObj = Nothing

        End If

        ' If the file did not open, varBMTemp was never allocated, so the caller gets an unset
        ' array and 0.
        varBookmarks = varBMTemp
        BookmarksToArray = k

    End Function

#End Region

End Class
