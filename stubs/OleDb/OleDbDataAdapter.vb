' Stand-in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder (the Jet 4.0 OLE DB
' provider), working on SQLite through Mono.Data.Sqlite: Fill and FillSchema build columns typed
' as Jet gave them, keys come from the table definition, and Update runs the builder's INSERT and
' UPDATE for each added or changed row. Only the members the program calls exist.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand
        Public Property InsertCommand As OleDbCommand
        Public Property UpdateCommand As OleDbCommand

        Public Sub New(ByVal Sql As String, ByVal Conn As OleDbConnection)
            SelectCommand = New OleDbCommand(Sql, Conn)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' Adds the rows of the select to the table (made when missing, a column added for each
        ''' result column it lacks). Returns the number of rows.
        ''' </summary>
        Public Function Fill(ByVal Ds As DataSet, ByVal TableName As String) As Integer
            Dim Count As Integer = 0
            Using Cmd As SqliteCommand = SelectCommand.Prepare(), Rdr As SqliteDataReader = Cmd.ExecuteReader()
                Dim Types(Rdr.FieldCount - 1) As Type
                Dim HasRow As Boolean = Rdr.Read()
                Dim Table As DataTable = MakeColumns(Ds, TableName, Rdr, Types, HasRow)
                Dim Values(Table.Columns.Count - 1) As Object
                Table.BeginLoadData()
                Do While HasRow
                    For i As Integer = 0 To Rdr.FieldCount - 1
                        Values(Table.Columns(Rdr.GetName(i)).Ordinal) = OleDbCommand.JetValue(Rdr, i, Types(i))
                    Next
                    Table.LoadDataRow(Values, True)
                    Count += 1
                    HasRow = Rdr.Read()
                Loop
                Table.EndLoadData()
            End Using
            Return Count
        End Function

        ''' <summary>
        ''' Makes the table's columns without rows, with the key, autoincrement and text lengths of
        ''' the table the select reads (FROM's first table).
        ''' </summary>
        Public Sub FillSchema(ByVal Ds As DataSet, ByVal Kind As SchemaType, ByVal TableName As String)
            Dim Table As DataTable
            Using Cmd As SqliteCommand = SelectCommand.Prepare(), Rdr As SqliteDataReader = Cmd.ExecuteReader()
                Dim Types(Rdr.FieldCount - 1) As Type
                Table = MakeColumns(Ds, TableName, Rdr, Types, False)
            End Using
            Dim Keys As New Collections.Generic.SortedList(Of Long, DataColumn)
            Dim Col As DataColumn
            Dim Len As Match
            For Each Info As DataRow In TableInfo().Rows
                If Table.Columns.Contains(CStr(Info("name"))) Then
                    Col = Table.Columns(CStr(Info("name")))
                    Len = Regex.Match(CStr(Info("type")), "^VARCHAR\((\d+)\)", RegexOptions.IgnoreCase)
                    If Len.Success Then Col.MaxLength = CInt(Len.Groups(1).Value)
                    If CLng(Info("pk")) > 0 Then
                        Keys.Add(CLng(Info("pk")), Col)
                        If String.Compare(CStr(Info("type")), "INTEGER", True) = 0 Then Col.AutoIncrement = True
                    End If
                End If
            Next
            If Keys.Count > 0 Then
                Dim KeyCols(Keys.Count - 1) As DataColumn
                Keys.Values.CopyTo(KeyCols, 0)
                Table.PrimaryKey = KeyCols
            End If
        End Sub

        ''' <summary>
        ''' Runs InsertCommand for each added row and UpdateCommand for each changed row, with the
        ''' values of the row, and accepts the row. An UPDATE that finds no row is a concurrency
        ''' error, as with Jet.
        ''' </summary>
        Public Function Update(ByVal Ds As DataSet, ByVal TableName As String) As Integer
            Dim Count As Integer = 0
            Dim Cmd As OleDbCommand
            For Each Row As DataRow In Ds.Tables(TableName).Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
                If Row.RowState = DataRowState.Added Then
                    Cmd = InsertCommand
                Else
                    Cmd = UpdateCommand
                End If
                For Each P As OleDbParameter In Cmd.Parameters
                    If P.SourceColumn IsNot Nothing Then P.Value = Row(P.SourceColumn, P.SourceVersion)
                Next
                If Cmd.ExecuteNonQuery() = 0 Then
                    Throw New DBConcurrencyException("Concurrency violation: the UpdateCommand affected 0 of the expected 1 records.")
                End If
                Row.AcceptChanges()
                Count += 1
            Next
            Return Count
        End Function

        ''' <summary>The columns of the select's table: name, declared type, place in the key (pk).</summary>
        Friend Function TableInfo() As DataTable
            Dim Info As New DataTable
            Using Adapter As New SqliteDataAdapter("PRAGMA table_info([" & BaseTable() & "])", SelectCommand.Connection.Sqlite)
                Adapter.Fill(Info)
            End Using
            Return Info
        End Function

        ''' <summary>The first table after FROM in the select.</summary>
        Friend Function BaseTable() As String
            Return Regex.Match(SelectCommand.CommandText, "\bFROM\s+\[?(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        End Function

        ''' <summary>
        ''' The DataSet's table (made when missing) with a column for each result column it lacks,
        ''' typed as Jet typed it; Types receives the Jet type of each result column. A computed
        ''' column takes the type of its value on the current row (HasRow), else Object.
        ''' </summary>
        Private Shared Function MakeColumns(ByVal Ds As DataSet, ByVal TableName As String, ByVal Rdr As SqliteDataReader, ByVal Types() As Type, ByVal HasRow As Boolean) As DataTable
            If Not Ds.Tables.Contains(TableName) Then Ds.Tables.Add(TableName)
            Dim Table As DataTable = Ds.Tables(TableName)
            For i As Integer = 0 To Rdr.FieldCount - 1
                Types(i) = OleDbCommand.JetType(Rdr, i)
                If Not Table.Columns.Contains(Rdr.GetName(i)) Then
                    Dim T As Type = Types(i)
                    If T Is Nothing AndAlso HasRow AndAlso Not Rdr.IsDBNull(i) Then T = OleDbCommand.JetValue(Rdr, i, Nothing).GetType()
                    Table.Columns.Add(Rdr.GetName(i), If(T, GetType(Object)))
                End If
            Next
            Return Table
        End Function

    End Class

    ''' <summary>
    ''' Makes the INSERT and UPDATE of an adapter whose select reads one table: the select's columns
    ''' that the table has, "?" bound from the row; UPDATE finds the row by its primary key.
    ''' </summary>
    Public Class OleDbCommandBuilder
        Implements IDisposable

        Private ReadOnly m_Adapter As OleDbDataAdapter

        Public Sub New(ByVal Adapter As OleDbDataAdapter)
            m_Adapter = Adapter
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Function GetInsertCommand() As OleDbCommand
            Dim Cmd As New OleDbCommand("", m_Adapter.SelectCommand.Connection)
            Dim Names As New Collections.Generic.List(Of String)
            For Each Col As DataColumn In Schema().Columns
                If Not Col.AutoIncrement Then
                    Names.Add("[" & Col.ColumnName & "]")
                    Cmd.Parameters.Add(New OleDbParameter("?", Nothing) With {.SourceColumn = Col.ColumnName})
                End If
            Next
            Cmd.CommandText = "INSERT INTO [" & m_Adapter.BaseTable() & "] (" & String.Join(", ", Names) &
                ") VALUES (" & String.Join(", ", Enumerable.Repeat("?", Names.Count)) & ")"
            Return Cmd
        End Function

        Public Function GetUpdateCommand() As OleDbCommand
            Dim Table As DataTable = Schema()
            If Table.PrimaryKey.Length = 0 Then
                Throw New InvalidOperationException("Dynamic SQL generation for the UpdateCommand is not supported against a SelectCommand that does not return any key column information.")
            End If
            Dim Cmd As New OleDbCommand("", m_Adapter.SelectCommand.Connection)
            Dim Sets As New Collections.Generic.List(Of String)
            Dim Keys As New Collections.Generic.List(Of String)
            For Each Col As DataColumn In Table.Columns
                If Not Col.AutoIncrement Then
                    Sets.Add("[" & Col.ColumnName & "]=?")
                    Cmd.Parameters.Add(New OleDbParameter("?", Nothing) With {.SourceColumn = Col.ColumnName})
                End If
            Next
            For Each Col As DataColumn In Table.PrimaryKey
                Keys.Add("[" & Col.ColumnName & "]=?")
                Cmd.Parameters.Add(New OleDbParameter("?", Nothing) With {.SourceColumn = Col.ColumnName, .SourceVersion = DataRowVersion.Original})
            Next
            Cmd.CommandText = "UPDATE [" & m_Adapter.BaseTable() & "] SET " & String.Join(", ", Sets) &
                " WHERE " & String.Join(" AND ", Keys)
            Return Cmd
        End Function

        ''' <summary>The select's columns that belong to its table, with key and autoincrement.</summary>
        Private Function Schema() As DataTable
            Dim Ds As New DataSet
            m_Adapter.FillSchema(Ds, SchemaType.Source, "Schema")
            Dim Table As DataTable = Ds.Tables("Schema")
            Dim Names As New Collections.Generic.List(Of String)
            For Each Info As DataRow In m_Adapter.TableInfo().Rows
                Names.Add(CStr(Info("name")).ToUpperInvariant())
            Next
            For i As Integer = Table.Columns.Count - 1 To 0 Step -1
                If Not Names.Contains(Table.Columns(i).ColumnName.ToUpperInvariant()) Then Table.Columns.RemoveAt(i)
            Next
            Return Table
        End Function

    End Class

End Namespace
