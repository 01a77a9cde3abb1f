Imports System.Data.Common


''' <summary>
''' Builds, tests and stores two connection strings, kept encrypted in an INI file. The section name
''' is the provider namespace held in _ProviderName. The keys are "ConnectionString" and
''' "ConnectionStringPivot".
''' </summary>
Public Class ClsDBConfig
    Private _ProviderName As String
    Private _INIFileName As String
    Private _sKey As String
    Private _DBConnString As String
    Private _DBConnStringPivot As String

    ''' <summary>
    ''' Maps the enum to the invariant provider name. That one string is both the
    ''' DbProviderFactories lookup in TestConnect and the INI section name. A value outside the four
    ''' cases leaves _ProviderName unchanged.
    ''' </summary>
    Public WriteOnly Property DataProvider() As MyDataProvider
        Set(ByVal value As MyDataProvider)

            Select Case value
                Case MyDataProvider.Odbc
                    _ProviderName = "System.Data.Odbc"
                Case MyDataProvider.OleDb
                    _ProviderName = "System.Data.OleDb"
                Case MyDataProvider.OracleClient
                    _ProviderName = "System.Data.OracleClient"
                Case MyDataProvider.SqlClient
                    _ProviderName = "System.Data.SqlClient"

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Nothing until a Read function or a WriteDBINIWith builder assigns it.
    ''' </summary>
    Public ReadOnly Property DBConnString() As String
        Get
            Return _DBConnString
        End Get
    End Property

    Public ReadOnly Property DBConnStringPivot() As String
        Get
            Return _DBConnStringPivot
        End Get
    End Property


    Public Enum MyDataProvider
        SqlClient
        OleDb
        Odbc
        OracleClient
    End Enum


    ''' <summary>
    ''' Only stores settings; no file is touched until a Read or Write method runs.
    ''' </summary>
    Public Sub New(ByVal INIFileName As String, ByVal Provider As MyDataProvider, ByVal sKey As String)
        _INIFileName = INIFileName
        _sKey = sKey

        Me.DataProvider = Provider
    End Sub
    ''' <summary>
    ''' Reads the provider section's ConnectionString and decrypts it with _sKey. Any exception
    ''' while reading or decrypting yields "", and that "" is also cached in _DBConnString.
    ''' </summary>
    Public Function ReadDBConnstringFromInI() As String

        Dim value As String
        Try

            Dim INI As New ClsINI(_INIFileName)
            Dim crypt As New ClsCrypt(_sKey)
            value = crypt.DecryptString(INI.Read(_ProviderName, "ConnectionString"))
        Catch ex As Exception
            value = ""
        End Try

        _DBConnString = value

        Return value

    End Function

    ''' <summary>
    ''' Same as ReadDBConnstringFromInI but for the ConnectionStringPivot key, caching into
    ''' _DBConnStringPivot.
    ''' </summary>
    Public Function ReadDBConnstringPivotFromInI() As String
        Dim value As String
        Try
            Dim INI As New ClsINI(_INIFileName)
            Dim crypt As New ClsCrypt(_sKey)
            value = crypt.DecryptString(INI.Read(_ProviderName, "ConnectionStringPivot"))
        Catch ex As Exception
            value = ""
        End Try

        _DBConnStringPivot = value
        Return value


    End Function

    ''' <summary>
    ''' Decrypts any section/key with the same key. The result is not cached, and any failure gives
    ''' "".
    ''' </summary>
    Public Function ReadDBInI(ByVal ScetionName As String, ByVal KeyName As String) As String
        Dim value As String
        Try
            Dim INI As New ClsINI(_INIFileName)
            Dim crypt As New ClsCrypt(_sKey)
            value = crypt.DecryptString(INI.Read(ScetionName, KeyName))
        Catch ex As Exception
            value = ""
        End Try

        Return value

    End Function
    Public Function WriteINI(ByVal ScetionName As String, ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Try
            Dim INI As New ClsINI(_INIFileName)
            Dim crypt As New ClsCrypt(_sKey)

            ' A False from INI.Write is turned into an exception so the single Catch shows the
            ' message box and returns False.
            If Not INI.Write(ScetionName, KeyName, crypt.EncryptString(KeyValue)) Then Throw New ComponentModel.Win32Exception()
            Return True
        Catch ex As Exception

            WriteINI = False
            MsgBox("INI文件存盘失败！原因：" & ex.Message, , "错误提示：")

        End Try

    End Function
    ''' <summary>
    ''' Fills both strings before testing, so they keep the untested values even when this returns
    ''' False. TestConnect opens through the factory named by _ProviderName, so this succeeds only
    ''' when the instance was created with a provider that accepts these OLE DB keywords. With an
    ''' empty Password only the file path is stored. Otherwise password entries are added to both
    ''' strings.
    ''' </summary>
    Public Function WriteDBINIWithAccess(ByVal AccessName As String, ByVal Password As String) As Boolean
        Dim value As Boolean = False

        If Password = "" Then
            _DBConnString = (New DbConnectionStringBuilder() From {{"Provider", "Microsoft.Jet.OLEDB.4.0"}, {"Data Source", Trim(AccessName)}}).ConnectionString
            ' The builder constructed with True follows ODBC quoting rules, and "ODBC;" is
            ' prepended as a literal prefix.
            _DBConnStringPivot = "ODBC;" & (New DbConnectionStringBuilder(True) From {{"DSN", "MS Access Database"}, {"DBQ", AccessName}}).ConnectionString
        Else
            _DBConnString = (New DbConnectionStringBuilder() From {{"Provider", "Microsoft.Jet.OLEDB.4.0"}, {"Data Source", Trim(AccessName)}, {"Persist Security Info", "True"}, {"Jet OLEDB:Database Password", Trim(Password)}}).ConnectionString
            _DBConnStringPivot = "ODBC;" & (New DbConnectionStringBuilder(True) From {{"DSN", "MS Access Database"}, {"DBQ", AccessName}, {"UID", "admin"}, {"PWD", Password}}).ConnectionString
        End If

        If TestConnect() Then
            value = WriteDBINI()
        End If

        Return value

    End Function
    ''' <summary>
    ''' Same build-test-save sequence for a server database. frmDBConfig pairs it with the SqlClient
    ''' provider. Server, database, user and password are trimmed in the main string but used as
    ''' given in the pivot string.
    ''' </summary>
    Public Function WriteDBINIWithSQlServer(ByVal ServerName As String, ByVal DBName As String, _
                                  ByVal UserID As String, ByVal Password As String) As Boolean
        Dim value As Boolean = False

        _DBConnString = (New DbConnectionStringBuilder() From {{"Data Source", Trim(ServerName)}, {"Initial Catalog", Trim(DBName)}, {"Persist Security Info", "True"}, {"User ID", Trim(UserID)}, {"Password", Trim(Password)}}).ConnectionString
        _DBConnStringPivot = "ODBC;DRIVER=SQL Server; " & (New DbConnectionStringBuilder(True) From {{"SERVER", ServerName}, {"UID", UserID}, {"PWD", Password}, {"DATABASE", DBName}}).ConnectionString


        If TestConnect() Then
            value = WriteDBINI()
        End If

        Return value

    End Function

    ''' <summary>
    ''' GetFactory, CreateConnection and the ConnectionString assignment sit outside the Try block.
    ''' An unknown provider name or a malformed string therefore throws to the caller instead of
    ''' returning False. The Finally block closes the connection on both paths.
    ''' </summary>
    Public Function TestConnect() As Boolean

        Dim Provider As DbProviderFactory = DbProviderFactories.GetFactory(_ProviderName)

        Dim Connection As DbConnection = Provider.CreateConnection()
        Connection.ConnectionString = _DBConnString
        Try

            Connection.Open()

            Return True

        Catch ex As Exception
            MsgBox("服务器配置参数有误，请重新配置！原因：" & ex.Message, , "错误提示：")

            Return False

        Finally

            Connection.Close()

        End Try

    End Function

    ''' <summary>
    ''' Writes the main string, then the pivot string. If the second write fails, the first stays in
    ''' the file. The error is shown and False is returned.
    ''' </summary>
    Private Function WriteDBINI() As Boolean
        Try

            WriteConnectionString()
            WriteConnectionStringPivot()


            Return True
        Catch ex As Exception

            WriteDBINI = False
            MsgBox("INI文件存盘失败！原因：" & ex.Message, , "错误提示：")

        End Try
    End Function

    Private Sub WriteConnectionString()
        Dim crypt As New ClsCrypt(_sKey)
        Dim INI As New ClsINI(_INIFileName)
        ' Raising here lets WriteDBINI's Catch report a failed write.
        If Not INI.Write(_ProviderName, "ConnectionString", crypt.EncryptString(_DBConnString)) Then Throw New ComponentModel.Win32Exception()
        crypt = Nothing
        INI = Nothing
    End Sub
    Private Sub WriteConnectionStringPivot()
        Dim crypt As New ClsCrypt(_sKey)
        Dim INI As New ClsINI(_INIFileName)
        If Not INI.Write(_ProviderName, "ConnectionStringPivot", crypt.EncryptString(_DBConnStringPivot)) Then Throw New ComponentModel.Win32Exception()
        crypt = Nothing
        INI = Nothing
    End Sub

End Class
