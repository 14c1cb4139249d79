' Holds four project-wide String settings; Module members are shared without qualification, and
' each stays Nothing until some code assigns it.
Imports System
Imports System.Windows.Forms
Imports System.Environment
Imports Microsoft.VisualBasic.Compatibility.VB6

Module Module1

    '-- Description: 
    '-- Globally declared variables for use.

    Public m_strVersion As String
    Public m_strPath As String
    Public m_strPrinter As String
    Public m_strDistillerPath As String

End Module
