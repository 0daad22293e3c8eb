' Stand-in for the IBMDA400 OLE DB provider and the IBM i system behind it, neither of which can be
' had here (Mono's System.Data.OleDb is not implemented). Form1's OleDb names bind to these classes,
' which hand the work on to SQLite through Mono.Data.Sqlite: the library <Default Collection> of the
' system <Data Source> is the SQLite file <Default Collection>.db in the folder <Data Source>.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace OleDb

    Public Enum OleDbType
        [Integer] = 3
        [Double] = 5
        VarChar = 200
    End Enum

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As New SqliteConnection()

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        ''' <summary>
        ''' Opens the library that "Provider=IBMDA400;Data Source=system;Default Collection=library"
        ''' names; a system folder or library file that does not exist fails here and creates nothing.
        ''' </summary>
        Public Sub Open()
            Dim given As New DbConnectionStringBuilder() With {.ConnectionString = ConnectionString}
            Dim library As String = Path.Combine(given("Data Source"), given("Default Collection") & ".db")
            Sqlite.ConnectionString = New SqliteConnectionStringBuilder() With {.DataSource = library, .FailIfMissing = True}.ToString()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    ''' <summary>
    ''' Each Execute makes a new SQLite command from the text and the parameters, so the command can
    ''' be used again after Dispose, as Form1 does.
    ''' </summary>
    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal connection As OleDbConnection)
            CommandText = text
            Me.Connection = connection
        End Sub

        ''' <summary>
        ''' SQLite prepares each statement when it runs.
        ''' </summary>
        Public Sub Prepare()
        End Sub

        Private Function Build() As SqliteCommand
            Dim command As New SqliteCommand(CommandText, Connection.Sqlite)
            ' The ? markers are bound in the order in which the parameters were added.
            For Each parameter As OleDbParameter In Parameters
                command.Parameters.Add(New SqliteParameter() With {.Value = parameter.Value})
            Next
            Return command
        End Function

        Public Function ExecuteScalar() As Object
            Using command As SqliteCommand = Build()
                Return command.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = Build()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Build().ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType, Optional ByVal size As Integer = 0) As OleDbParameter
            Dim parameter As New OleDbParameter()
            Add(parameter)
            Return parameter
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return reader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Public Sub Close()
            reader.Close()
        End Sub
    End Class
End Namespace
