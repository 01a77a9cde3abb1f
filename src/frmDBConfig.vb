Imports System.Data.Common
Public Class frmDBConfig
    ''' <summary>
    ''' The key handed to ClsCrypt. Whatever later reads DBConfig.ini must use the same string or
    ''' decryption fails.
    ''' </summary>
    Private _sKey As String = "abcdefgh"
    ''' <summary>
    ''' Stores the INI file beside the executable.
    ''' </summary>
    Private _INIFileName As String = System.Windows.Forms.Application.StartupPath & "\DBConfig.ini"
    Private _DBConnString As String = ""

    Private _DBConnStringPivot As String

    Public Property sKey() As String
        Get
            Return _sKey
        End Get
        Set(ByVal value As String)
            _sKey = value
        End Set
    End Property
    Public Property INIFileName() As String
        Get
            Return _INIFileName
        End Get
        Set(ByVal value As String)
            _INIFileName = value

        End Set
    End Property

    ''' <summary>
    ''' Filled only after BtnOk succeeds; it stays "" if the dialog is cancelled.
    ''' </summary>
    Public Property DBConnString() As String
        Get
            Return _DBConnString
        End Get
        Set(ByVal value As String)
            _DBConnString = value

        End Set
    End Property

    Public Property DBConnStringPivot() As String
        Get
            Return _DBConnStringPivot
        End Get
        Set(ByVal value As String)
            _DBConnStringPivot = value

        End Set
    End Property

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Always uses the SqlClient provider. The form closes with OK only when the connection test
    ''' and both INI writes succeed. Otherwise it stays open, and ClsDBConfig has already shown the
    ''' error.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim Config As New ClsDBConfig(_INIFileName, ClsDBConfig.MyDataProvider.SqlClient, _sKey)
        If Config.WriteDBINIWithSQlServer(TxtServer.Text, TxtDatabase.Text, TxtUserID.Text, TxtPassword.Text) Then
            _DBConnString = Config.DBConnString
            _DBConnStringPivot = Config.DBConnStringPivot
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub frmDBConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Uses the form's title text as its help keyword.
        HelpProvider1.SetHelpKeyword(Me, Me.Text)
    End Sub

End Class
