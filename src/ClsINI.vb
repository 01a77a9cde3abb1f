Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the Win32 profile-string functions for one INI file path held in _INIFileName.
''' </summary>
Public Class ClsINI


    Private _INIFileName As String

    ''' <summary>
    ''' Uses the ANSI entry point, so characters outside the ANSI code page do not survive. The
    ''' Base64 text from ClsCrypt is plain ASCII. A return of 0 means failure.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
                                     ByVal lpApplicationName As _
                                     String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
                                     <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, _
                                     ByVal lpFileName As String _
                                      ) As Integer
    ' Reads a string from the initialization file.
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
                                         ByVal lpApplicationName As _
                                         String, ByVal lpKeyName As String, _
                                         <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, _
                                         ByVal lpReturnedString As String, _
                                         ByVal nSize As Integer, _
                                         ByVal lpFileName As String _
                                          ) As Integer
    Sub New(ByVal INIFileName As String)
        _INIFileName = INIFileName
    End Sub

    Property INIFileName() As String
        Get
            Return _INIFileName
        End Get
        Set(ByVal Myname As String)
            _INIFileName = Myname
        End Set
    End Property


    ''' <summary>
    ''' Returns False when the API reports failure or any exception occurs. ClsDBConfig turns that
    ''' False into an exception.
    ''' </summary>
    Public Function Write(ByVal SectionName As String _
                             , ByVal KeyName As String _
                             , ByVal Value As String) As Boolean
        Try
            ' Writes information to the INI file

            If WritePrivateProfileString(SectionName, _
                                      KeyName, _
                                      Value, _
                                      _INIFileName) = 0 Then Return False
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' GetPrivateProfileString copies at most 1023 characters plus a terminator into the 1024-space
    ''' buffer. Its return value is the count copied, so "abc" gives 3 and Substring(0, 3). A
    ''' missing key, with Nothing as default, gives 0 and so "". Longer values come back cut: a
    ''' 380-character connection string becomes 760 UTF-16 bytes, 768 encrypted bytes and 1024
    ''' Base64 characters, one too many.
    ''' </summary>
    Public Function Read(ByVal SectionName As String, _
                         ByVal KeyName As String) As String
        Dim sReturnString As String
        Dim lSize As Integer

        'Allocate a string buffer.  I'll put a fairly arbitrary 1k limit on
        ' the input
        sReturnString = Space(1024)

        Try

            ' Retrieve the value
            lSize = GetPrivateProfileString(SectionName, _
                                            KeyName, _
                                            Nothing, _
                                            sReturnString, _
                                            sReturnString.Length, _
                                            _INIFileName)
            ' The return value tells me how many characters were copied.
            If lSize > 0 Then
                ' Trim the return string and return it
                Return sReturnString.Substring(0, lSize)
            Else
                Return ""
            End If
        Catch
            ' If an exception occurs (unlikely), return an empty string
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Passing Nothing as the key name makes the API remove the whole section.
    ''' </summary>
    Public Function Delete(ByVal SectionName As String) As Boolean
        Try
            ' Deletes an entire section from the INI file
            If WritePrivateProfileString(SectionName, Nothing, _
                                      Nothing, _INIFileName) = 0 Then Return False
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Passing Nothing as the value makes the API remove just this key.
    ''' </summary>
    Public Function Delete(ByVal SectionName As String, _
                           ByVal KeyName As String) As Boolean
        Try
            ' Delete a particular key in a particular section
            If WritePrivateProfileString(SectionName, KeyName, _
                                      Nothing, _INIFileName) = 0 Then Return False
            Return True
        Catch
            Return False
        End Try

    End Function

    
End Class
