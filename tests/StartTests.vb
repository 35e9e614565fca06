' The tests share the program's globals (dbAccess, SYSTEM_DB, ErrorLog) and the one device stand-in.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start path: the assembly gives the title, copyright and version that Main needs.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub InitSysOptionsReadsTheAssembly()
        ErrorLog = New clsLogWriter
        Assert.True(InitSysOptions())
        Assert.NotEqual("", WhoAmITitle)
    End Sub

End Class
