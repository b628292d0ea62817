' Stand-in for the DevExpress WinForms controls (not served by any registry): SQL data sources. A select query
' is kept as its tables, columns and sort order; when a report asks for its rows it is run against the SQLite
' file of its connection (through Mono.Data.Sqlite). Only the members 002_TaggingApp and 004_PriraVan use.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.DataAccess.ConnectionParameters
Imports Mono.Data.Sqlite

Namespace DevExpress.DataAccess

    ''' <summary>An expression (kept as text) and the type of the value it gives.</summary>
    Public Class Expression
        Public Sub New()
        End Sub
        Public Sub New(expressionString As String, resultType As Type)
            Me.ExpressionString = expressionString
            Me.ResultType = resultType
        End Sub
        Public Sub New(expressionString As String)
            Me.New(expressionString, GetType(Object))
        End Sub
        Public Property ExpressionString As String = ""
        Public Property ResultType As Type = GetType(Object)
        Public Overrides Function ToString() As String
            Return ExpressionString
        End Function
    End Class
End Namespace

Namespace DevExpress.DataAccess.ConnectionParameters

    Public MustInherit Class DataConnectionParametersBase
    End Class

    Public Class SQLiteConnectionParameters
        Inherits DataConnectionParametersBase
        Public Sub New()
        End Sub
        Public Sub New(fileName As String, password As String)
            Me.FileName = fileName
            Me.Password = password
        End Sub
        Public Property FileName As String = ""
        Public Property Password As String = ""
    End Class
End Namespace

Namespace DevExpress.DataAccess.Sql

    Public Enum SortingDirection
        Ascending
        Descending
    End Enum

    Public Class Table
        Public Property Name As String = ""
        Public Property [Alias] As String = ""
        Public Property MetaSerializable As String = ""
        Public ReadOnly Property ActualName As String
            Get
                Return If(String.IsNullOrEmpty([Alias]), Name, [Alias])
            End Get
        End Property
    End Class

    Public Class ColumnExpression
        Public Sub New()
        End Sub
        Public Sub New(table As Table, columnName As String)
            Me.Table = table
            Me.ColumnName = columnName
        End Sub
        Public Property ColumnName As String = ""
        Public Property Table As Table
    End Class

    Public Class Column
        Public Property Expression As ColumnExpression
        Public Property [Alias] As String = ""
    End Class

    ''' <summary>All columns of a table ("table".*).</summary>
    Public Class AllColumns
        Inherits Column
        Public Property Table As Table
    End Class

    Public Class Sorting
        Public Property Expression As ColumnExpression
        Public Property Direction As SortingDirection = SortingDirection.Ascending
    End Class

    Public Class QueryParameter
        Public Sub New()
        End Sub
        Public Sub New(name As String, type As Type, value As Object)
            Me.Name = name
            Me.Type = type
            Me.Value = value
        End Sub
        Public Property Name As String = ""
        Public Property Type As Type = GetType(Object)
        Public Property Value As Object
    End Class

    Public MustInherit Class SqlQuery
        Public Property Name As String = ""
        Public ReadOnly Property Parameters As New List(Of QueryParameter)
        Friend MustOverride Function GetSql() As String
    End Class

    ''' <summary>A SELECT over tables and columns, with a filter and sort order.</summary>
    Public Class SelectQuery
        Inherits SqlQuery
        Public ReadOnly Property Tables As New List(Of Table)
        Public ReadOnly Property Columns As New List(Of Column)
        Public ReadOnly Property Sorting As New List(Of Sorting)
        Public Property FilterString As String = ""
        Public Property Distinct As Boolean
        Public Property Top As Integer

        Private Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        Private Shared Function Ref(e As ColumnExpression) As String
            Return If(e.Table Is Nothing, "", Quote(e.Table.ActualName) & ".") & Quote(e.ColumnName)
        End Function

        Friend Overrides Function GetSql() As String
            Dim sb As New StringBuilder("SELECT ")
            If Distinct Then sb.Append("DISTINCT ")
            If Columns.Count = 0 Then
                sb.Append("*")
            Else
                sb.Append(String.Join(", ", Columns.Select(Function(c)
                                                               Dim all = TryCast(c, AllColumns)
                                                               If all IsNot Nothing Then Return If(all.Table Is Nothing, "*", Quote(all.Table.ActualName) & ".*")
                                                               Return Ref(c.Expression) & If(String.IsNullOrEmpty(c.Alias), "", " AS " & Quote(c.Alias))
                                                           End Function)))
            End If
            sb.Append(" FROM ").Append(String.Join(", ", Tables.Select(Function(t) Quote(t.Name) & If(String.IsNullOrEmpty(t.Alias), "", " AS " & Quote(t.Alias)))))
            ' The filter is criteria text: [Field] references become quoted column names.
            If Not String.IsNullOrWhiteSpace(FilterString) Then sb.Append(" WHERE ").Append(Regex.Replace(FilterString, "\[([^\]]+)\]", Function(m) Quote(m.Groups(1).Value)))
            If Sorting.Count > 0 Then sb.Append(" ORDER BY ").Append(String.Join(", ", Sorting.Select(Function(s) Ref(s.Expression) & If(s.Direction = SortingDirection.Descending, " DESC", " ASC"))))
            If Top > 0 Then sb.Append(" LIMIT ").Append(Top)
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>Builds a select query: SelectQueryFluentBuilder.AddTable("T").SelectColumns("A", "B").Build("Name").</summary>
    Public Class SelectQueryFluentBuilder
        Private ReadOnly _query As New SelectQuery
        Private ReadOnly _table As Table

        Private Sub New(tableName As String)
            _table = New Table With {.Name = tableName}
            _query.Tables.Add(_table)
        End Sub

        Public Shared Function AddTable(tableName As String) As SelectQueryFluentBuilder
            Return New SelectQueryFluentBuilder(tableName)
        End Function

        Public Function SelectColumns(ParamArray columnNames As String()) As SelectQueryFluentBuilder
            For Each n In columnNames
                _query.Columns.Add(New Column With {.Expression = New ColumnExpression(_table, n)})
            Next
            Return Me
        End Function

        Public Function SelectColumn(columnName As String) As SelectQueryFluentBuilder
            Return SelectColumns(columnName)
        End Function

        Public Function SelectAllColumns() As SelectQueryFluentBuilder
            _query.Columns.Add(New AllColumns With {.Table = _table})
            Return Me
        End Function

        Public Function Filter(filterString As String) As SelectQueryFluentBuilder
            _query.FilterString = filterString
            Return Me
        End Function

        Public Function SortBy(columnName As String) As SelectQueryFluentBuilder
            Return SortBy(columnName, SortingDirection.Ascending)
        End Function

        Public Function SortBy(columnName As String, direction As SortingDirection) As SelectQueryFluentBuilder
            _query.Sorting.Add(New Sorting With {.Expression = New ColumnExpression(_table, columnName), .Direction = direction})
            Return Me
        End Function

        Public Function Build(queryName As String) As SelectQuery
            _query.Name = queryName
            Return _query
        End Function
    End Class

    Public Class SqlQueryCollection
        Inherits List(Of SqlQuery)

        Default Public Overloads ReadOnly Property Item(name As String) As SqlQuery
            Get
                Return Me.FirstOrDefault(Function(q) q.Name = name)
            End Get
        End Property
    End Class

    ''' <summary>A data source of named queries over one connection; each query's rows are read when asked for.</summary>
    Public Class SqlDataSource
        Inherits Component

        Private ReadOnly _results As New Dictionary(Of String, DataTable)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Sub New(connectionParameters As DataConnectionParametersBase)
            Me.ConnectionParameters = connectionParameters
        End Sub

        Public Sub New(connectionName As String)
            Me.ConnectionName = connectionName
        End Sub

        Public Property Name As String = ""
        Public Property ConnectionName As String = ""
        Public Property ConnectionParameters As DataConnectionParametersBase
        Public ReadOnly Property Queries As New SqlQueryCollection
        Public Property ResultSchemaSerializable As String = ""

        ''' <summary>Runs every query now.</summary>
        Public Sub Fill()
            _results.Clear()
            For Each q In Queries
                GetTable(q.Name)
            Next
        End Sub

        ''' <summary>The rows of the named query (the first query when no name is given), read once.</summary>
        Friend Function GetTable(queryName As String) As DataTable
            Dim q = If(String.IsNullOrEmpty(queryName), Queries.FirstOrDefault(), Queries(queryName))
            If q Is Nothing Then Return New DataTable(queryName)
            Dim table As DataTable = Nothing
            If _results.TryGetValue(q.Name, table) Then Return table
            Dim p = TryCast(ConnectionParameters, SQLiteConnectionParameters)
            If p Is Nothing OrElse String.IsNullOrEmpty(p.FileName) Then Throw New InvalidOperationException("The data source has no SQLite file to read.")
            table = New DataTable(q.Name)
            Dim cs As New SqliteConnectionStringBuilder With {.DataSource = p.FileName, .FailIfMissing = True}
            If Not String.IsNullOrEmpty(p.Password) Then cs.Password = p.Password
            Using cn As New SqliteConnection(cs.ToString())
                cn.Open()
                Using da As New SqliteDataAdapter(q.GetSql(), cn)
                    da.Fill(table)
                End Using
            End Using
            _results(q.Name) = table
            Return table
        End Function
    End Class
End Namespace
