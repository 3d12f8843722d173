Option Strict On
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Namespace General
''' <summary>
''' This class provides the function of ini file process.
''' </summary>
''' <remarks>
''' </remarks>
Public Class IniFile
    ' Declares
    Protected Overloads Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Int32, _
    ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' ANSI ("A") entry points: section, key, value and file name pass through the system ANSI code
    ''' page.
    ''' </summary>
    Protected Overloads Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' This method reads a value from the ini file. 
    ''' </summary>
    ''' <param name="sectionName">a string that contains the section name.</param>
    ''' <param name="keyName">a string that contains the key name.</param>
    ''' <param name="defaultValue">a string that contains the default value.</param>
    ''' <param name="iniFileName">a string that contains the ini filename.</param>
    ''' <seealso cref="SMUSBVIEW.General.IniFile.WriteValueToIniFile">
    ''' </seealso>
    Public Function ReadValueFromIniFile(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As String, ByVal iniFileName As String) As String
        Dim len As Int32
        ' The buffer holds 256 characters; a longer value comes back cut to 255 plus the
        ' terminating null.
        Dim tmp As String = Space(256)

        len = 256
        GetPrivateProfileString(sectionName, keyName, defaultValue, tmp, len, iniFileName)
        ' The API puts a null after the value; only the text before it is kept and the space
        ' padding is discarded. A missing key with an empty default gives "".
        tmp = tmp.Substring(0, InStr(tmp, Chr(0)) - 1)
        Return tmp
    End Function

    ''' <summary>
    ''' This method writes a value into the ini file.
    ''' </summary>
    ''' <param name="sectionName">a string that contains the section name.</param>
    ''' <param name="keyName">a string that contains the key name.</param>
    ''' <param name="value">a string that contains the value to be written.</param>
    ''' <param name="iniFileName">a string that contains the ini filename.</param>
    ''' <seealso cref="SMUSBVIEW.General.IniFile.ReadValueFromIniFile">
    ''' </seealso>
    Public Sub WriteValueToIniFile(ByVal sectionName As String, ByVal keyName As String, ByVal value As String, ByVal iniFileName As String)
        ' The result is not checked, so a failed write raises no error.
        WritePrivateProfileString(sectionName, keyName, value, iniFileName)
    End Sub
End Class
End Namespace
