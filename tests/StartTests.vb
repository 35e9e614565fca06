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
