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
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") + strDatabase + BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Dim objAccess As Object
        Dim retVal As Integer

        Try
            objAccess = VB.CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"), "")
            If v < 10 Then
                SetDefPrinter(BduSX.TextCodec.DecodeBase64Unicode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

            Else
                objAccess.Printer = objAccess.Printers(BduSX.TextCodec.DecodeBase64Unicode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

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

            If File.Exists(m_strWinSysDir + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                retVal = Shell(m_strWinSysDir + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPSFile + BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                retVal = Shell(m_strAppPath + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPSFile + BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
            Else
                Err.Raise(-2147467008, , BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATwAuAE8AQwBYACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAgAEQAaQByAGUAYwB0AG8AcgB5AC4A"))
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

                Marshal.ReleaseComObject(objAccess)

                objAccess = Nothing

            End If
        End Try

    End Sub

#End Region


End Class
