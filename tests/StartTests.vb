' The tests share the program's globals (dbAccess, SYSTEM_DB, ErrorLog) and the one device stand-in.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start path of Main: the assembly gives the title, copyright and version, and the system
''' database is made from the default one and opens at the current version.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartMakesTheSystemDatabaseFromTheDefault()
        Dim SysDB As String = System.IO.Path.GetTempFileName()
        Dim Version As Integer
        Dim Db As clsDataAccess

        ErrorLog = New clsLogWriter
        Assert.True(InitSysOptions())
        Assert.Equal("VIP102 Tool", WhoAmITitle)
        Assert.NotEqual("", WhoAmICopyRight)
        Assert.Equal(7, WhoAmIVersMajor)

        System.IO.File.Delete(SysDB)
        Assert.True(CopyFile(DatabaseTests.DefaultDB(), SysDB))
        Db = New clsDataAccess(BuildConnectString(SysDB, "<DB_PASSWORD>"))
        Assert.True(Db.Connect())
        Assert.True(Db.GetDBVersion(Version))
        Assert.Equal(CURR_DB_VERSION, Version)
        Db.Dispose()
        System.IO.File.Delete(SysDB)
    End Sub

End Class
