''' <summary>
''' Drives frmDBConfig as a user would: it fills the text boxes with the stub's address and the
''' Sales login, shows the form and clicks OK. A wrong password must raise one box with the expected
''' caption, leave DialogResult other than OK and write no INI file. The right password sets OK and
''' saves a connection string that reads back with the key abcdefgh.
''' </summary>
Public Class FormTests
    Implements IClassFixture(Of SqlServerStub)

    Private ReadOnly _server As SqlServerStub

    Public Sub New(server As SqlServerStub)
        _server = server
    End Sub

    Private Function Filled(ini As String, password As String) As frmDBConfig
        Dim form As New frmDBConfig()
        form.INIFileName = ini
        form.TxtServer.Text = _server.Server
        form.TxtDatabase.Text = "Sales"
        form.TxtUserID.Text = "sa"
        form.TxtPassword.Text = password
        ' Show is non-modal, so the test keeps control and can click BtnOk itself.
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub OkSavesGoodSettingsAndKeepsTheDialogOpenOnBadOnes()
        Dim ini As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
        Using form As frmDBConfig = Filled(ini, "wrong")
            Dim boxes = SqlServerStub.ClosingMessageBoxes(Sub() form.BtnOk.PerformClick())
            Assert.Equal({"错误提示："}, boxes)
            Assert.NotEqual(Windows.Forms.DialogResult.OK, form.DialogResult)
            ' Nothing was written, so the second form below starts at this same path with no file.
            Assert.False(IO.File.Exists(ini))
        End Using
        Using form As frmDBConfig = Filled(ini, "secret")
            form.BtnOk.PerformClick()
            Assert.Equal(Windows.Forms.DialogResult.OK, form.DialogResult)
            Assert.Contains("Data Source=" & _server.Server & ";Initial Catalog=Sales;", form.DBConnString)
            Assert.Contains("User ID=sa;", form.DBConnString)
            ' A separate reader using abcdefgh must return exactly the form's string, which ties
            ' the form's save to that key.
            Assert.Equal(form.DBConnString, New ClsDBConfig(ini, ClsDBConfig.MyDataProvider.SqlClient, "abcdefgh").ReadDBConnstringFromInI())
        End Using
    End Sub
End Class
