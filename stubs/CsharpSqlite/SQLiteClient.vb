' Stand-in for the outside library Community.CsharpSqlite.SQLiteClient: SQLite files through Mono.Data.Sqlite and the machine's libsqlite3.
Imports System.Collections
Imports System.Data
Imports System.Data.Common

Namespace Community.CsharpSqlite.SQLiteClient

  ''' <summary>The served provider, Mono.Data.Sqlite from Mono's global assembly cache.</summary>
  Friend Module Provider

    Private Const FactoryType As String = "Mono.Data.Sqlite.SqliteFactory, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756"
    Private _Factory As DbProviderFactory

    ''' <summary>
    ''' The real library is a managed port of SQLite and needs no other provider, whereas this stub
    ''' loads the factory by reflection on first use, keeps it for all later connections, and throws
    ''' InvalidOperationException from every constructor call while Mono.Data.Sqlite cannot be
    ''' loaded.
    ''' </summary>
    Friend ReadOnly Property Factory As DbProviderFactory
      Get
        If _Factory Is Nothing Then
          Dim Typ As Type = Type.GetType(FactoryType, False)
          If Typ Is Nothing Then Throw New InvalidOperationException("Mono.Data.Sqlite is not installed (Debian package libmono-sqlite4.0-cil)")
          _Factory = CType(Typ.GetField("Instance").GetValue(Nothing), DbProviderFactory)
        End If
        Return _Factory
      End Get
    End Property

  End Module

  Public Class SqliteConnection
    Implements IDisposable

    Friend ReadOnly Inner As DbConnection
    Friend ActiveTransaction As SqliteTransaction

    ''' <summary>ConnectionString as "Data Source=file name".</summary>
    Public Sub New(ByVal ConnectionString As String)
      Inner = Factory.CreateConnection()
      Inner.ConnectionString = ConnectionString
    End Sub

    Public Sub Open()
      Inner.Open()
    End Sub

    Public Sub Close()
      Inner.Close()
    End Sub

    ''' <summary>"Tables" gives a row a table, its name in column 2 (TABLE_NAME).</summary>
    Public Function GetSchema(ByVal CollectionName As String) As DataTable
      Return Inner.GetSchema(CollectionName)
    End Function

    Public Function BeginTransaction() As SqliteTransaction
      ActiveTransaction = New SqliteTransaction(Me, Inner.BeginTransaction())
      Return ActiveTransaction
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      Inner.Dispose()
    End Sub

  End Class

  Public Class SqliteTransaction
    Implements IDisposable

    Private ReadOnly _Connection As SqliteConnection
    Friend ReadOnly Inner As DbTransaction

    Friend Sub New(ByVal Connection As SqliteConnection, ByVal Inner As DbTransaction)
      _Connection = Connection
      Me.Inner = Inner
    End Sub

    Public Sub Commit()
      Inner.Commit()
      _Connection.ActiveTransaction = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' A transaction not committed is rolled back.
      Inner.Dispose()
      If _Connection.ActiveTransaction Is Me Then _Connection.ActiveTransaction = Nothing
    End Sub

  End Class

  Public Class SqliteCommand
    Implements IDisposable

    Private ReadOnly _Connection As SqliteConnection
    Private ReadOnly _Inner As DbCommand

    Public Sub New(ByVal CommandText As String, ByVal Connection As SqliteConnection)
      _Connection = Connection
      _Inner = Connection.Inner.CreateCommand()
      _Inner.CommandText = CommandText
    End Sub

    Public Property CommandText As String
      Get
        Return _Inner.CommandText
      End Get
      Set(ByVal value As String)
        _Inner.CommandText = value
      End Set
    End Property

    ' As in the library, a command runs inside the transaction open on its connection.
    Private Sub Attach()
      _Inner.Transaction = If(_Connection.ActiveTransaction Is Nothing, Nothing, _Connection.ActiveTransaction.Inner)
    End Sub

    Public Function ExecuteNonQuery() As Integer
      Attach()
      Return _Inner.ExecuteNonQuery()
    End Function

    Public Function ExecuteReader() As SqliteDataReader
      Attach()
      Return New SqliteDataReader(_Inner.ExecuteReader())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      _Inner.Dispose()
    End Sub

  End Class

  ''' <summary>The rows a command gives; a data reader, so DataTable.Load takes it.</summary>
  Public Class SqliteDataReader
    Inherits DbDataReader

    Private ReadOnly _Inner As DbDataReader

    Friend Sub New(ByVal Inner As DbDataReader)
      _Inner = Inner
    End Sub

    Public Overrides ReadOnly Property Depth As Integer
      Get
        Return _Inner.Depth
      End Get
    End Property
    Public Overrides ReadOnly Property FieldCount As Integer
      Get
        Return _Inner.FieldCount
      End Get
    End Property
    Public Overrides ReadOnly Property HasRows As Boolean
      Get
        Return _Inner.HasRows
      End Get
    End Property
    Public Overrides ReadOnly Property IsClosed As Boolean
      Get
        Return _Inner.IsClosed
      End Get
    End Property
    Public Overrides ReadOnly Property RecordsAffected As Integer
      Get
        Return _Inner.RecordsAffected
      End Get
    End Property
    Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
      Get
        Return _Inner(ordinal)
      End Get
    End Property
    Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
      Get
        Return _Inner(name)
      End Get
    End Property

    Public Overrides Function Read() As Boolean
      Return _Inner.Read()
    End Function
    Public Overrides Function NextResult() As Boolean
      Return _Inner.NextResult()
    End Function
    Public Overrides Sub Close()
      _Inner.Close()
    End Sub
    Public Overrides Function GetSchemaTable() As DataTable
      Return _Inner.GetSchemaTable()
    End Function
    Public Overrides Function GetOrdinal(ByVal name As String) As Integer
      Return _Inner.GetOrdinal(name)
    End Function
    Public Overrides Function GetName(ByVal ordinal As Integer) As String
      Return _Inner.GetName(ordinal)
    End Function
    Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
      Return _Inner.GetDataTypeName(ordinal)
    End Function
    Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
      Return _Inner.GetFieldType(ordinal)
    End Function
    Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
      Return _Inner.GetValue(ordinal)
    End Function
    Public Overrides Function GetValues(ByVal values As Object()) As Integer
      Return _Inner.GetValues(values)
    End Function
    Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
      Return _Inner.IsDBNull(ordinal)
    End Function
    Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
      Return _Inner.GetBoolean(ordinal)
    End Function
    Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
      Return _Inner.GetByte(ordinal)
    End Function
    Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Byte(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
      Return _Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function
    Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
      Return _Inner.GetChar(ordinal)
    End Function
    Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Char(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
      Return _Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function
    Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
      Return _Inner.GetDateTime(ordinal)
    End Function
    Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
      Return _Inner.GetDecimal(ordinal)
    End Function
    Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
      Return _Inner.GetDouble(ordinal)
    End Function
    Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
      Return _Inner.GetFloat(ordinal)
    End Function
    Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
      Return _Inner.GetGuid(ordinal)
    End Function
    Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
      Return _Inner.GetInt16(ordinal)
    End Function
    Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
      Return _Inner.GetInt32(ordinal)
    End Function
    Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
      Return _Inner.GetInt64(ordinal)
    End Function
    Public Overrides Function GetString(ByVal ordinal As Integer) As String
      Return _Inner.GetString(ordinal)
    End Function
    Public Overrides Function GetEnumerator() As IEnumerator
      Return CType(_Inner, IEnumerable).GetEnumerator()
    End Function

  End Class

End Namespace
