Option Strict On
Option Explicit On

''' <summary>
''' Writes dated lines to a text log. Worker threads share one instance and it is called from
''' inside Catch blocks, so every write is locked and no error ever leaves it.
''' </summary>
Public Class clsLogWriter

#Region " Private Data "
    Private ReadOnly m_Lock As New Object
    Private m_LogFile As String = ""
    Private m_AppendFile As Boolean = True
    Private m_WriteStack As Boolean = False
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Full path of the log; "" writes nothing.
    ''' </summary>
    Public Property LogFile() As String
        Get
            Return m_LogFile
        End Get
        Set(ByVal value As String)
            SyncLock m_Lock
                m_LogFile = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' False makes the next write start the file afresh; the writes after it add to it.
    ''' </summary>
    Public Property AppendFile() As Boolean
        Get
            Return m_AppendFile
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_Lock
                m_AppendFile = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' True also writes the stack trace of each exception.
    ''' </summary>
    Public Property WriteStack() As Boolean
        Get
            Return m_WriteStack
        End Get
        Set(ByVal value As Boolean)
            m_WriteStack = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    Public Sub WriteMessage(ByVal Message As String)
        WriteLine(Message)
    End Sub

    Public Sub WriteException(ByVal ex As Exception)
        Try
            If ex Is Nothing Then Exit Sub
            If m_WriteStack Then
                WriteLine(ex.GetType.Name & ": " & ex.Message & vbCrLf & ex.StackTrace)
            Else
                WriteLine(ex.GetType.Name & ": " & ex.Message)
            End If
        Catch
            'A log never throws
        End Try
    End Sub
#End Region

#Region " Private Methods "
    Private Sub WriteLine(ByVal Text As String)
        Try
            SyncLock m_Lock
                If m_LogFile = "" Then Exit Sub
                System.IO.File.AppendAllText(m_LogFile, "", System.Text.Encoding.ASCII)
                If Not m_AppendFile Then
                    System.IO.File.WriteAllText(m_LogFile, "")
                    m_AppendFile = True
                End If
                System.IO.File.AppendAllText(m_LogFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & Text & vbCrLf)
            End SyncLock
        Catch
            'A log never throws
        End Try
    End Sub
#End Region

End Class
