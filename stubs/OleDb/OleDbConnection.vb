' Stand-in for System.Data.OleDb.OleDbConnection and OleDbTransaction (the Jet 4.0 OLE DB provider
' on .mdb files). Under Mono there is no Jet, so the .mdb file is a SQLite database opened through
' Mono.Data.Sqlite. Only the members the program calls exist.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Opens the file named by "Data Source" of a Jet connection string. Provider and
    ''' "Jet OLEDB:Database Password" are ignored. As with Jet, a missing file is an error and is never
    ''' created. There is no pooling: Close releases the file at once.
    ''' </summary>
    Public Class OleDbConnection
        Implements IDisposable

        Private m_Path As String
        Friend Sqlite As SqliteConnection
        ''' <summary>The open transaction; every command of this connection runs inside it.</summary>
        Friend CurrentTrans As OleDbTransaction

        Public Sub New(ByVal ConnectionString As String)
            Dim Eq As Integer
            For Each Part As String In ConnectionString.Split(";"c)
                Eq = Part.IndexOf("="c)
                If Eq > 0 AndAlso String.Compare(Part.Substring(0, Eq).Trim(), "Data Source", True) = 0 Then
                    m_Path = Part.Substring(Eq + 1).Trim().Replace("\"c, "/"c)
                End If
            Next
        End Sub

        Public Sub Open()
            If Not IO.File.Exists(m_Path) Then
                Throw New IO.FileNotFoundException("Could not find file '" & m_Path & "'.", m_Path)
            End If
            Sqlite = New SqliteConnection("Data Source=" & m_Path)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            CurrentTrans = Nothing
            If Sqlite IsNot Nothing Then
                Sqlite.Dispose()
                Sqlite = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            CurrentTrans = New OleDbTransaction(Me, Sqlite.BeginTransaction())
            Return CurrentTrans
        End Function

    End Class

    Public Class OleDbTransaction

        Private ReadOnly m_Conn As OleDbConnection
        Friend ReadOnly Sqlite As SqliteTransaction

        Friend Sub New(ByVal Conn As OleDbConnection, ByVal Trans As SqliteTransaction)
            m_Conn = Conn
            Sqlite = Trans
        End Sub

        Public Sub Commit()
            m_Conn.CurrentTrans = Nothing
            Sqlite.Commit()
        End Sub

        Public Sub Rollback()
            m_Conn.CurrentTrans = Nothing
            Sqlite.Rollback()
        End Sub

    End Class

End Namespace
