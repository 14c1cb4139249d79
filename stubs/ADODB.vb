' Stand-in for ADO's Connection and Recordset, which are COM objects not available here: only
' the members that GardeVel and Form1 call, reading through System.Data.OleDb into a DataTable,
' or, for the XML provider (MSDAOSP), reading the XML file's rows: each child of the root is a
' row, each child element of a row a field, and the field "$Text" holds the row's whole text.
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Connection")>
    Public Class Connection
        Public CursorLocation As Integer
        Friend Inner As Common.DbConnection

        ' A "DSN=" string goes to the ODBC data source of that name (unixODBC here), a Jet one to the
        ' Jet stand-in (stubs/JetOleDb.vb), any other to OLE DB.
        Public Sub Open(ByVal ConnectionString As String, Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString.TrimStart().StartsWith("DSN=", StringComparison.OrdinalIgnoreCase) Then
                Inner = New Odbc.OdbcConnection(ConnectionString)
            ElseIf ConnectionString.IndexOf("Microsoft.Jet.OLEDB", StringComparison.OrdinalIgnoreCase) >= 0 Then
                Dim jet As New Project1.OleDb.OleDbConnection(ConnectionString)
                jet.Open()
                Inner = jet.Inner
                Return
            Else
                Inner = New OleDbConnection(ConnectionString)
            End If
            Inner.Open()
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub
    End Class

    <ProgId("ADODB.Recordset")>
    Public Class Recordset
        Public CursorType As Integer
        Public CursorLocation As Integer
        Public LockType As Integer
        Public CacheSize As Integer
        Public Source As String
        Public ActiveConnection As Object
        Private m_table As DataTable
        Private m_row As Integer

        ''' <summary>
        ''' Runs the SQL in Source (or the one given) on the connection and keeps every row, with
        ''' the cursor on the first one.
        ''' </summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As Integer = 0, Optional ByVal LockType As Integer = 1, Optional ByVal Options As Integer = -1)
            If Source IsNot Nothing Then Me.Source = CStr(Source)
            If ActiveConnection IsNot Nothing Then Me.ActiveConnection = ActiveConnection
            m_table = New DataTable()
            m_row = 0
            If TypeOf Me.ActiveConnection Is String AndAlso CStr(Me.ActiveConnection).Contains("MSDAOSP") Then
                ReadXml(Me.Source)
                Return
            End If
            Using command = CType(Me.ActiveConnection, Connection).Inner.CreateCommand()
                command.CommandText = Me.Source
                Using reader = command.ExecuteReader()
                    m_table.Load(reader)
                End Using
            End Using
        End Sub

        Private Sub ReadXml(ByVal strFile As String)
            Dim root = System.Xml.Linq.XDocument.Load(strFile).Root
            For Each row In root.Elements()
                For Each cell In row.Elements()
                    If Not m_table.Columns.Contains(cell.Name.LocalName) Then m_table.Columns.Add(cell.Name.LocalName)
                Next
            Next
            m_table.Columns.Add("$Text")
            For Each row In root.Elements()
                Dim values = m_table.NewRow()
                For Each cell In row.Elements()
                    values(cell.Name.LocalName) = cell.Value
                Next
                values("$Text") = row.Value
                m_table.Rows.Add(values)
            Next
        End Sub

        Public Sub Close()
            m_table = Nothing
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean
            Get
                Return m_row >= m_table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return m_table.Rows.Count
            End Get
        End Property

        Public Sub MoveFirst()
            m_row = 0
        End Sub

        Public Sub MoveNext()
            m_row += 1
        End Sub

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(m_table, m_row)
            End Get
        End Property

        ''' <summary>
        ''' Joins the rows from the cursor on, columns split by ColumnDelimiter and rows ended by
        ''' RowDelimiter, and leaves the cursor at the end; StringFormat 2 is the only format.
        ''' </summary>
        Public Function GetString(Optional ByVal StringFormat As Integer = 2, Optional ByVal NumRows As Integer = -1, Optional ByVal ColumnDelimiter As String = vbTab, Optional ByVal RowDelimiter As String = vbCr, Optional ByVal NullExpr As String = "") As String
            Dim sb As New System.Text.StringBuilder()
            Do While Not EOF AndAlso (NumRows < 0 OrElse NumRows > 0)
                Dim cells As New List(Of String)
                For Each value As Object In m_table.Rows(m_row).ItemArray
                    cells.Add(If(IsDBNull(value), NullExpr, CStr(value)))
                Next
                sb.Append(String.Join(ColumnDelimiter, cells)).Append(RowDelimiter)
                m_row += 1
                NumRows -= 1
            Loop
            Return sb.ToString()
        End Function
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly m_table As DataTable
        Private ReadOnly m_row As Integer

        Friend Sub New(ByVal table As DataTable, ByVal row As Integer)
            m_table = table
            m_row = row
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_table.Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim column As DataColumn = If(TypeOf Index Is String, m_table.Columns(CStr(Index)), m_table.Columns(CInt(Index)))
                Return New Field(m_table, m_row, column)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Field)
            For Each column As DataColumn In m_table.Columns
                list.Add(New Field(m_table, m_row, column))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly m_table As DataTable
        Private ReadOnly m_row As Integer
        Private ReadOnly m_column As DataColumn

        Friend Sub New(ByVal table As DataTable, ByVal row As Integer, ByVal column As DataColumn)
            m_table = table
            m_row = row
            m_column = column
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_column.ColumnName
            End Get
        End Property

        Public ReadOnly Property Value() As Object
            Get
                Return m_table.Rows(m_row)(m_column)
            End Get
        End Property

        ''' <summary>
        ''' The ADO type number; only adChapter (a nested recordset) matters to the callers, and a
        ''' DataTable column is never one, so every column reports adVarWChar (202).
        ''' </summary>
        Public ReadOnly Property Type() As Integer
            Get
                Return 202
            End Get
        End Property
    End Class

End Namespace
