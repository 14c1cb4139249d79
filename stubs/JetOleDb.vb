' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), which is not to be had here
' and which Mono's System.Data.OleDb does not implement. The database that "Data Source" names
' is SQL text (CREATE TABLE and INSERT statements, each ending with ";" at the end of a line);
' Open loads it into an in-memory SQLite database through the SQLite ODBC driver, where the
' program's own SQL runs. The types carry the names Form1 uses ("OleDb.OleDbConnection" and the
' rest), in Project1's namespace so that those names reach them; the ADODB stand-in opens Jet
' connection strings through OleDbConnection too.
Imports System.Data
Imports System.Data.Odbc
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Project1.OleDb

    Public Class OleDbConnection
        Public ConnectionString As String
        Friend Inner As OdbcConnection

        Public Sub New(ByVal strConnection As String)
            ConnectionString = strConnection
        End Sub

        Public Sub Open()
            Dim source = Regex.Match(ConnectionString, "Data Source=([^;]+)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            If Not File.Exists(source) Then Throw New FileNotFoundException("Could not find file '" & source & "'.", source)
            Inner = New OdbcConnection("Driver=SQLite3;Database=:memory:")
            Inner.Open()
            For Each statement In Regex.Split(File.ReadAllText(source), ";[ \t]*\r?\n")
                If statement.Trim().TrimEnd(";"c) = "" Then Continue For
                Using command = Inner.CreateCommand()
                    command.CommandText = statement.Trim().TrimEnd(";"c)
                    command.ExecuteNonQuery()
                End Using
            Next
        End Sub

        Public ReadOnly Property State() As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, Inner.State)
            End Get
        End Property

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection

        Public Sub New(ByVal strSQL As String, ByVal objConnection As OleDbConnection)
            CommandText = strSQL
            Connection = objConnection
        End Sub

        Friend Function Inner() As OdbcCommand
            Dim command = Connection.Inner.CreateCommand()
            command.CommandText = CommandText
            Return command
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Inner().ExecuteReader())
        End Function

        Public Function ExecuteScalar() As Object
            Return Inner().ExecuteScalar()
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly m_reader As OdbcDataReader

        Friend Sub New(ByVal reader As OdbcDataReader)
            m_reader = reader
        End Sub

        Public Function Read() As Boolean
            Return m_reader.Read()
        End Function

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return m_reader.FieldCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return m_reader(strName)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
            Get
                Return m_reader(intIndex)
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return m_reader.IsClosed
            End Get
        End Property

        Public Sub Close()
            m_reader.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly m_command As OleDbCommand

        Public Sub New(ByVal strSQL As String, ByVal objConnection As OleDbConnection)
            m_command = New OleDbCommand(strSQL, objConnection)
        End Sub

        Public Function Fill(ByVal objDataSet As DataSet, ByVal strTable As String) As Integer
            Using adapter As New OdbcDataAdapter(m_command.Inner())
                Return adapter.Fill(objDataSet, strTable)
            End Using
        End Function
    End Class

End Namespace
