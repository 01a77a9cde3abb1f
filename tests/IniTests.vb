''' <summary>
''' Walks one ClsINI through writing, reading, overwriting, and deleting both a single key and a
''' whole section. Missing or deleted keys read as an empty string, and section and key lookups
''' ignore case.
''' </summary>
Public Class IniTests
    <Fact>
    Public Sub WriteReadOverwriteAndDelete()
        Dim ini As New ClsINI(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini"))
        Assert.True(ini.Write("Main", "Server", "127.0.0.1"))
        Assert.True(ini.Write("Main", "Name", "销售"))
        Assert.Equal("127.0.0.1", ini.Read("Main", "Server"))
        Assert.Equal("销售", ini.Read("main", "NAME"))
        Assert.True(ini.Write("Main", "Server", "db2"))
        Assert.Equal("db2", ini.Read("Main", "Server"))
        Assert.True(ini.Delete("Main", "Server"))
        Assert.Equal("", ini.Read("Main", "Server"))
        Assert.Equal("销售", ini.Read("Main", "Name"))
        Assert.True(ini.Delete("Main"))
        Assert.Equal("", ini.Read("Main", "Name"))
        Assert.Equal("", ini.Read("Main", "Never"))
        IO.File.Delete(ini.INIFileName)
        ' This path lies inside a directory that was never created, so Write returns False instead
        ' of throwing.
        Assert.False(New ClsINI(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString(), "x.ini")).Write("Main", "Server", "db2"))
    End Sub
End Class
