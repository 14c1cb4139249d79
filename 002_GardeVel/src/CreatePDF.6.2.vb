Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' The value in s is handed back to SetDefPrinter after every run in which v is below 10.
    ''' </summary>
    Private s As String
    Private v As Integer

#Region "Create postscript file from Access report G_CreatePSfromAccessReport"
    ''' --summary--
    ''' This function create the postscript file from the access report        
    ''' --summary--
    ''' Param name="strPSFile": strPSFile = path of the ps file of the report
    ''' Param name="strDatabase": strDatabase= path of the source access database
    ''' Param name="strReportName": strReportName= name of the access report without the extension .rpt
    Public Sub G_CreatePSfromAccessReport(ByVal strPSFile As String, ByVal strDatabase As String, ByVal strReportName As String)
        ' The database is checked before Access is started, so a missing file needs no printer
        ' restore or Access cleanup.
        If Not File.Exists(strDatabase) Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, BduSX.AAkp6AcYK.ACQKe1I("RgBpAGwAZQAgAA==") + strDatabase + BduSX.AAkp6AcYK.ACQKe1I("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Dim objAccess As Object
        Dim retVal As Integer

        Try
            objAccess = VB.CreateObject(BduSX.AAkp6AcYK.ACQKe1I("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"), "")
            ' Below 10 the system default printer is switched and later restored in Finally.
            ' Otherwise only the Access printer is set, and nothing needs restoring.
            If v < 10 Then
                SetDefPrinter(BduSX.AAkp6AcYK.ACQKe1I("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

            Else
                objAccess.Printer = objAccess.Printers(BduSX.AAkp6AcYK.ACQKe1I("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

            End If
            objAccess.OpenCurrentDatabase(filepath:=strDatabase)

            ' Any file already at strPSFile is deleted before the capture tool starts and the
            ' report is printed.
            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            ' The tool is looked for under u first and then under t. If neither has it, the raised
            ' error goes through Catch, and Finally still restores the printer and quits Access.
            If File.Exists(u + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                ' Shell starts the hidden tool and returns at once with its process ID. It does
                ' not wait, so the tool is already running when the report is sent.
                retVal = Shell(u + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & strPSFile & BduSX.AAkp6AcYK.ACQKe1I("fgA="), AppWinStyle.Hide)
            ElseIf File.Exists(t + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                retVal = Shell(t + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPSFile + BduSX.AAkp6AcYK.ACQKe1I("fgA="), AppWinStyle.Hide)
            Else
                Err.Raise(-2147467008, , BduSX.AAkp6AcYK.ACQKe1I("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATwAuAE8AQwBYACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAgAEQAaQByAGUAYwB0AG8AcgB5AC4A"))
            End If

            If v > 9 Then
                ' View 0 prints the report. The fifth argument, window mode 1, is passed only when
                ' v is above 9.
                objAccess.DoCmd.OpenReport(strReportName, 0, "", "", 1)
            Else
                objAccess.DoCmd.OpenReport(strReportName, 0, "", "")
            End If

            ' Object type 3 is a report, and save option 2 closes it without saving.
            objAccess.DoCmd.Close(3, strReportName, 2)

        Catch ex As Exception
            ' The new message carries the full text of the original, including its stack trace,
            ' and the original is kept as the inner exception.
            Throw New Exception(ex.ToString, ex)

        Finally
            If v < 10 Then
                SetDefPrinter(s)

            End If
            ' objAccess is still Nothing when CreateObject fails. Otherwise the database is
            ' closed, Access quits, and the COM reference is released so the process can end.
            If Not (objAccess Is Nothing) Then
                objAccess.CloseCurrentDatabase()

                objAccess.Quit()

                System.Runtime.InteropServices.Marshal.ReleaseComObject(objAccess)

                objAccess = Nothing

            End If
        End Try

    End Sub

#End Region

#Region "Create postscript file from Access report G_CreatePSfromAccessReport"
    ''' --summary--
    ''' This function create the postscript file from the access report        
    ''' --summary--
    ''' Param name="strPSFile": strPSFile = path of the ps file of the report
    ''' Param name="strDatabase": strDatabase= path of the source access database
    ''' Param name="strReportName": strReportName= name of the access report without the extension .rpt
    ''' Param name="strPassword": strPassword= password of the access database
    ''' Param name="strFilter": strFilter= string of the filter
    ''' Param name="strWhereCondition": strWhereCondition= string of the where condition
    Public Sub G_CreatePSfromAccessReport(ByVal strPSFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String)
        ' This works like the shorter overload, but it also passes a password, filter and where
        ' condition.
        If Not File.Exists(strDatabase) Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, BduSX.AAkp6AcYK.ACQKe1I("RgBpAGwAZQAgAA==") + strDatabase + BduSX.AAkp6AcYK.ACQKe1I("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Dim objAccess As Object
        Dim retVal As Integer

        Try
            objAccess = VB.CreateObject(BduSX.AAkp6AcYK.ACQKe1I("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"), "")
            If v < 10 Then
                SetDefPrinter(BduSX.AAkp6AcYK.ACQKe1I("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

            Else
                objAccess.Printer = objAccess.Printers(BduSX.AAkp6AcYK.ACQKe1I("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

            End If
            ' The password is used only when v is above 9. Otherwise the database is opened
            ' without it.
            If v > 9 Then
                objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAccess.OpenCurrentDatabase(strDatabase)
            End If

            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            If File.Exists(u + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                retVal = Shell(u + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPSFile + BduSX.AAkp6AcYK.ACQKe1I("fgA="), AppWinStyle.Hide)
            ElseIf File.Exists(t + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                retVal = Shell(t + BduSX.AAkp6AcYK.ACQKe1I("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPSFile + BduSX.AAkp6AcYK.ACQKe1I("fgA="), AppWinStyle.Hide)
            Else
                Err.Raise(-2147467008, , BduSX.AAkp6AcYK.ACQKe1I("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATwAuAE8AQwBYACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAgAEQAaQByAGUAYwB0AG8AcgB5AC4A"))
            End If


            If v > 9 Then
                objAccess.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                objAccess.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            objAccess.DoCmd.Close(3, strReportName, 2)

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)

        Finally
            If v < 10 Then
                SetDefPrinter(s)

            End If
            If Not (objAccess Is Nothing) Then
                objAccess.CloseCurrentDatabase()

                objAccess.Quit()

                System.Runtime.InteropServices.Marshal.ReleaseComObject(objAccess)

                objAccess = Nothing

            End If
        End Try

    End Sub

#End Region


End Class
