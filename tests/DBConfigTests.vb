''' <summary>
''' Exercises ClsDBConfig against one shared stub SQL Server and a temporary INI path. Each test
''' builds fresh ClsDBConfig objects over the same file, so a value written by one instance must be
''' readable by another. The tests cover four things: settings are encrypted when stored, a failing
''' login leaves the saved string in place, reads work only with the writing key, and the two Access
''' connection-string shapes with and without a password.
''' </summary>
Public Class DBConfigTests
    Implements IClassFixture(Of SqlServerStub)

    ''' <summary>
    ''' One stub serves the whole class through IClassFixture, and its Server property gives the
    ''' host,port address that the login tests connect to.
    ''' </summary>
    Private ReadOnly _server As SqlServerStub
    ''' <summary>
    ''' xUnit constructs the class again for each test, so each test gets its own unused file name.
    ''' </summary>
    Private ReadOnly _ini As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")

    Public Sub New(server As SqlServerStub)
        _server = server
    End Sub

    ''' <summary>
    ''' Each call returns a new instance with the same file and provider, so a read shows what was
    ''' persisted rather than state held in memory. The key parameter lets a test read with a
    ''' different key.
    ''' </summary>
    Private Function Config(Optional key As String = "abcdefgh") As ClsDBConfig
        Return New ClsDBConfig(_ini, ClsDBConfig.MyDataProvider.SqlClient, key)
    End Function

    <Fact>
    Public Sub SqlServerSettingsAreSavedEncryptedAndReadBack()
        Dim writer As ClsDBConfig = Config()
        Assert.True(writer.WriteDBINIWithSQlServer(_server.Server, "Sales", "sa", "secret"))
        Assert.Contains("Initial Catalog=Sales", writer.DBConnString)
        Dim reader As ClsDBConfig = Config()
        Assert.Equal(writer.DBConnString, reader.ReadDBConnstringFromInI())
        Assert.Equal(writer.DBConnStringPivot, reader.ReadDBConnstringPivotFromInI())
        Dim text As String = IO.File.ReadAllText(_ini)
        ' The section header is named after the provider namespace and stays readable. The catalog
        ' name and password must not appear in plain text anywhere in the file.
        Assert.Contains("[System.Data.SqlClient]", text)
        Assert.DoesNotContain("Sales", text)
        Assert.DoesNotContain("secret", text)
    End Sub

    <Fact>
    Public Sub WrongPasswordSaysWhyAndKeepsTheSavedString()
        Assert.True(Config().WriteDBINIWithSQlServer(_server.Server, "Sales", "sa", "secret"))
        Dim saved As String = Config().ReadDBConnstringFromInI()
        Dim result As Boolean = True
        ' The failed login is expected to open exactly one box. The helper closes that box so the
        ' call can return instead of waiting on it.
        Dim boxes = SqlServerStub.ClosingMessageBoxes(Sub() result = Config().WriteDBINIWithSQlServer(_server.Server, "Sales", "sa", "wrong"))
        Assert.False(result)
        Assert.Equal({"错误提示："}, boxes)
        ' The failed write must leave the earlier good string in the file unchanged.
        Assert.Equal(saved, Config().ReadDBConnstringFromInI())
    End Sub

    <Fact>
    Public Sub EncryptedValueReadsBackOnlyWithItsKey()
        Assert.True(Config().WriteINI("Options", "Company", "测试公司"))
        Assert.Equal("测试公司", Config().ReadDBInI("Options", "Company"))
        ' Reading with a key other than the writing key gives an empty string rather than an
        ' exception.
        Assert.Equal("", Config("another").ReadDBInI("Options", "Company"))
    End Sub

    <Fact>
    Public Sub AccessStringsWithAndWithoutPasswordStopAtTheMissingJetProvider()
        Dim access As New ClsDBConfig(_ini, ClsDBConfig.MyDataProvider.OleDb, "abcdefgh")
        ' The OleDb write throws InvalidOperationException, yet DBConnString and DBConnStringPivot
        ' are already set when it does. An empty password leaves the password parts out of both
        ' strings.
        Assert.ThrowsAny(Of InvalidOperationException)(Function() access.WriteDBINIWithAccess("C:\data\sales.mdb", ""))
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\data\sales.mdb", access.DBConnString)
        Assert.Equal("ODBC;DSN=MS Access Database;DBQ=C:\data\sales.mdb", access.DBConnStringPivot)
        ' A non-empty password adds the security and password fields to the OLE DB string, and
        ' UID=admin plus PWD to the ODBC one.
        Assert.ThrowsAny(Of InvalidOperationException)(Function() access.WriteDBINIWithAccess("C:\data\sales.mdb", "pw"))
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\data\sales.mdb;Persist Security Info=True;Jet OLEDB:Database Password=pw", access.DBConnString)
        Assert.Equal("ODBC;DSN=MS Access Database;DBQ=C:\data\sales.mdb;UID=admin;PWD=pw", access.DBConnStringPivot)
    End Sub
End Class
