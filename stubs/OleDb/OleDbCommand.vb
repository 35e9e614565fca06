' Stand-in for System.Data.OleDb.OleDbCommand, OleDbParameter, OleDbParameterCollection and
' OleDbDataReader (the Jet 4.0 OLE DB provider). The command runs on SQLite through Mono.Data.Sqlite:
' its Jet SQL is rewritten where SQLite reads it otherwise, and values come back typed as Jet gave
' them. Only the members the program calls exist.
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>A value for one "?" of the SQL. The name is never used: "?" binds by position.</summary>
    Public Class OleDbParameter
        Friend Value As Object
        ''' <summary>Set by OleDbCommandBuilder: the row column the adapter copies into Value.</summary>
        Friend SourceColumn As String
        Friend SourceVersion As DataRowVersion = DataRowVersion.Current

        Public Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Value = Value
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits Collections.Generic.List(Of OleDbParameter)

        Public Function AddWithValue(ByVal Name As String, ByVal Value As Object) As OleDbParameter
            Dim P As New OleDbParameter(Name, Value)
            Add(P)
            Return P
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        ''' <summary>Kept for the callers; the connection's open transaction is always used.</summary>
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal Sql As String, ByVal Conn As OleDbConnection)
            CommandText = Sql
            Connection = Conn
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using Cmd As SqliteCommand = Prepare()
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>First column of the first row, Nothing when there is no row.</summary>
        Public Function ExecuteScalar() As Object
            Using Cmd As SqliteCommand = Prepare(), Rdr As SqliteDataReader = Cmd.ExecuteReader()
                If Not Rdr.Read() Then Return Nothing
                Return JetValue(Rdr, 0, JetType(Rdr, 0))
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim Cmd As SqliteCommand = Prepare()
            Return New OleDbDataReader(Cmd, Cmd.ExecuteReader())
        End Function

        ''' <summary>
        ''' A SQLite command for the rewritten SQL, with the parameters bound in "?" order and the
        ''' connection's open transaction attached.
        ''' </summary>
        Friend Function Prepare() As SqliteCommand
            Dim NumParams As Integer
            Dim Cmd As New SqliteCommand(JetToSqlite(CommandText, NumParams), Connection.Sqlite)
            If Connection.CurrentTrans IsNot Nothing Then Cmd.Transaction = Connection.CurrentTrans.Sqlite
            For i As Integer = 0 To Math.Min(NumParams, Parameters.Count) - 1
                Cmd.Parameters.Add(New SqliteParameter("@p" & (i + 1), If(Parameters(i).Value, DBNull.Value)))
            Next
            Return Cmd
        End Function

#Region "Jet SQL and Jet types"

        Private Shared ReadOnly ChrJoin As New Regex("\G\s*&\s*chr\((\d+)\)\s*&\s*'", RegexOptions.IgnoreCase)
        Private Shared ReadOnly DeleteStar As New Regex("^\s*DELETE\s+(\w+\.)?\*\s+FROM\b", RegexOptions.IgnoreCase)
        Private Shared ReadOnly UpdateAlias As New Regex("^\s*UPDATE\s+\S+\s+AS\s+(\w+)\s+SET\s", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' Rewrites the Jet SQL the program writes into SQL that SQLite reads the same way, outside
        ''' string literals: "DELETE * FROM" and "DELETE A.* FROM" become "DELETE FROM"; "UPDATE T AS A
        ''' SET A.col=" loses the alias on the SET targets; a literal joined with "&amp; chr(n) &amp;"
        ''' (as FixString writes apostrophes and bars) becomes one literal; each "?" becomes "@pN".
        ''' </summary>
        Friend Shared Function JetToSqlite(ByVal Sql As String, ByRef NumParams As Integer) As String
            Dim Literals As New Collections.Generic.List(Of String)
            Dim Code As New StringBuilder
            Dim Lit As StringBuilder
            Dim i As Integer = 0
            Dim j As Integer
            Dim M As Match
            Dim Ch As String
            ' Literals are taken out (as \u0001n\u0002) so the rewrites below see code only.
            Do While i < Sql.Length
                If Sql(i) <> "'"c Then
                    Code.Append(Sql(i))
                    i += 1
                Else
                    Lit = New StringBuilder("'")
                    i += 1
                    Do
                        j = Sql.IndexOf("'"c, i)
                        If j < 0 Then
                            Lit.Append(Sql, i, Sql.Length - i)
                            i = Sql.Length
                            Exit Do
                        End If
                        Lit.Append(Sql, i, j - i)
                        M = ChrJoin.Match(Sql, j + 1)
                        If j + 1 < Sql.Length AndAlso Sql(j + 1) = "'"c Then
                            Lit.Append("''")
                            i = j + 2
                        ElseIf M.Success Then
                            Ch = ChrW(CInt(M.Groups(1).Value))
                            Lit.Append(If(Ch = "'", "''", Ch))
                            i = j + 1 + M.Length
                        Else
                            Lit.Append("'"c)
                            i = j + 1
                            Exit Do
                        End If
                    Loop
                    Code.Append(ChrW(1)).Append(Literals.Count).Append(ChrW(2))
                    Literals.Add(Lit.ToString())
                End If
            Loop

            Dim Result As String = DeleteStar.Replace(Code.ToString(), "DELETE FROM")
            M = UpdateAlias.Match(Result)
            If M.Success Then
                Dim SetEnd As Integer = Result.Length
                Dim WhereAt As Match = Regex.Match(Result.Substring(M.Length), "\bWHERE\b", RegexOptions.IgnoreCase)
                If WhereAt.Success Then SetEnd = M.Length + WhereAt.Index
                Result = Result.Substring(0, M.Length) &
                    Regex.Replace(Result.Substring(M.Length, SetEnd - M.Length),
                                  "(^|,)(\s*)" & M.Groups(1).Value & "\.", "$1$2", RegexOptions.IgnoreCase) &
                    Result.Substring(SetEnd)
            End If
            Dim N As Integer = 0
            Result = Regex.Replace(Result, "\?", Function(Q As Match)
                                                     N += 1
                                                     Return "@p" & N
                                                 End Function)
            NumParams = N
            Return Regex.Replace(Result, ChrW(1) & "(\d+)" & ChrW(2), Function(L As Match) Literals(CInt(L.Groups(1).Value)))
        End Function

        ''' <summary>
        ''' The Jet type of a result column, from its declared SQLite type (also through views and on
        ''' an empty result): BIT Boolean, TINYINT Byte, SMALLINT Short, INT and INTEGER (COUNTER)
        ''' Integer, DOUBLE Double, DATETIME Date, VARCHAR(n) and MEMO String. A computed column
        ''' has no declared type; Nothing then takes the type of its value.
        ''' </summary>
        Friend Shared Function JetType(ByVal Rdr As SqliteDataReader, ByVal Index As Integer) As Type
            Dim Decl As String = If(Rdr.GetDataTypeName(Index), "").ToUpperInvariant()
            If Decl.IndexOf("("c) >= 0 Then Decl = Decl.Substring(0, Decl.IndexOf("("c))
            Select Case Decl.Trim()
                Case "BIT" : Return GetType(Boolean)
                Case "TINYINT" : Return GetType(Byte)
                Case "SMALLINT" : Return GetType(Short)
                Case "INT", "INTEGER" : Return GetType(Integer)
                Case "DOUBLE" : Return GetType(Double)
                Case "DATETIME" : Return GetType(Date)
                Case "VARCHAR", "MEMO" : Return GetType(String)
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>The value of a column as Jet typed it; a whole number without type is Integer.</summary>
        Friend Shared Function JetValue(ByVal Rdr As SqliteDataReader, ByVal Index As Integer, ByVal T As Type) As Object
            If Rdr.IsDBNull(Index) Then Return DBNull.Value
            Dim V As Object = Rdr.GetValue(Index)
            If T Is Nothing Then
                If TypeOf V Is Long AndAlso CLng(V) >= Integer.MinValue AndAlso CLng(V) <= Integer.MaxValue Then Return CInt(V)
                Return V
            End If
            Return Convert.ChangeType(V, T)
        End Function

#End Region

    End Class

    ''' <summary>Forward-only rows of ExecuteReader, values typed as Jet gave them.</summary>
    Public Class OleDbDataReader

        Private ReadOnly m_Cmd As SqliteCommand
        Private ReadOnly m_Rdr As SqliteDataReader

        Friend Sub New(ByVal Cmd As SqliteCommand, ByVal Rdr As SqliteDataReader)
            m_Cmd = Cmd
            m_Rdr = Rdr
        End Sub

        Public Function Read() As Boolean
            Return m_Rdr.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Dim Index As Integer = m_Rdr.GetOrdinal(Name)
                Return OleDbCommand.JetValue(m_Rdr, Index, OleDbCommand.JetType(m_Rdr, Index))
            End Get
        End Property

        Public Sub Close()
            m_Rdr.Close()
            m_Cmd.Dispose()
        End Sub

    End Class

End Namespace
