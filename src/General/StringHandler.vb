' Converts database field values and booleans into display text, expands numbered placeholders in
' message templates, and splits backslash-separated file paths into parts. xDataGridTextBoxColumn
' makes the grid column's preferred-size measurement callable from outside, which Other.FitWidth
' uses to widen columns. None of the methods keep state, so each call stands alone.
Namespace General
Public Class StringHandler
    ' Convert DBNull value to string("---")
    ' Input parameters: dbValue - Database field value.
    ' Return: Converted string.
    ' Remark: You can't convert DBNull value to CStr directly, because of
    '         this will be throw InvalidCastExcetion.
    Public Function DBNull2NA(ByVal dbValue As Object) As String
        If dbValue Is DBNull.Value Then
            Return "---"
        Else
            Return CStr(dbValue)
        End If
    End Function

    ' Convert DBNull value to string("")
    ' Input parameters: dbValue - Database field value.
    ' Return: Converted string.
    ' Remark: You can't convert DBNull value to CStr directly, because of
    '         this will be throw InvalidCastExcetion.
    Public Function DBNull2NullStr(ByVal dbValue As Object) As String
        If dbValue Is DBNull.Value Then
            Return ""
        Else
            Return CStr(dbValue)
        End If
    End Function

    ''' <summary>
    ''' DBNull gives 0. Any other value goes through CShort, so it must convert to a whole number
    ''' within the Short range.
    ''' </summary>
    Public Function DBNull2Zero(ByVal dbValue As Object) As Short
        If dbValue Is DBNull.Value Then
            Return 0
        Else
            Return CShort(dbValue)
        End If
    End Function

    Public Function Bool2YesNo(ByVal boolValue As Boolean) As String
        If boolValue Then
            Return "Yes"
        Else
            Return "No"
        End If
    End Function

    Public Function Bool2OnOff(ByVal boolValue As Boolean) As String
        If boolValue Then
            Return "On"
        Else
            Return "Off"
        End If
    End Function

    Public Function Bool2OneZero(ByVal boolValue As Boolean) As String
        If boolValue Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Only the exact text "1" is True, so " 1", "01" or "true" all give False. This is the inverse
    ''' of Bool2OneZero.
    ''' </summary>
    Public Function OneZero2Bool(ByVal oneZeroValue As String) As Boolean
        If (oneZeroValue = "1") Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Format the string by predefined parameters.
    ' Input parameters: formatStr - String contain format parameters
    '                   val1 - Substitute value of format parameter ($1)
    '                   val2 - Substitute value of format parameter ($2)
    '                   val3 - Substitute value of format parameter ($3)
    ' Return: Formatted string.
    Public Function FormatMessage(ByVal formatStr As String, _
                                  Optional ByVal val1 As String = "", _
                                  Optional ByVal val2 As String = "", _
                                  Optional ByVal val3 As String = "") As String
        Dim retStr As String
        Dim formatVars(3, 1) As String
        Dim ndx As Integer
        Dim pos As Integer

        retStr = formatStr

        formatVars(0, 0) = "$1" : formatVars(0, 1) = val1
        formatVars(1, 0) = "$2" : formatVars(1, 1) = val2
        formatVars(2, 0) = "$3" : formatVars(2, 1) = val3
        formatVars(3, 0) = "\n" : formatVars(3, 1) = Chr(13) & Chr(10)
        ' The placeholders are handled in order, one full pass each: $1, $2, $3, then \n. A value
        ' put in for $1 that itself holds "$2" is therefore expanded by the later $2 pass. For
        ' example, FormatMessage("Open $1\nfailed", "a.txt") gives "Open a.txt" followed by CR LF
        ' and "failed".
        For ndx = 0 To formatVars.GetUpperBound(0)
            pos = 1
            Do
                pos = InStr(pos, retStr, formatVars(ndx, 0))
                If pos = 0 Then
                    Exit Do
                End If

                ' A doubled first character escapes a placeholder: "$$1" and "\\n" come out as the
                ' literal "$1" and "\n".
                If pos > 1 Then
                    ' Only the placeholder's own leading character is removed, which leaves the
                    ' escape character in place. pos then steps past the placeholder's second
                    ' character.
                    If Mid(retStr, pos - 1, 1) = Mid(formatVars(ndx, 0), 1, 1) Then
                        retStr = Left(retStr, pos - 1) & _
                                 Mid(retStr, pos + 1)
                        pos = pos + 1
                    Else
                        retStr = Left(retStr, pos - 1) & _
                                 formatVars(ndx, 1) & _
                                 Mid(retStr, pos + 2)
                        ' The scan resumes after the inserted value, so that text is not rescanned
                        ' in this pass. An empty value adds 0, and since the placeholder itself
                        ' was removed, the loop still ends.
                        pos = pos + Len(formatVars(ndx, 1))
                    End If
                Else
                    retStr = Left(retStr, pos - 1) & _
                             formatVars(ndx, 1) & _
                             Mid(retStr, pos + 2)
                    pos = pos + Len(formatVars(ndx, 1))
                End If
            Loop
        Next

        Return retStr
    End Function

    Public Function GetFileName(ByVal fullName As String) As String
        Dim pos As Integer

        ' Only backslash counts as a separator. "C:\a\b.txt" gives "b.txt", and a name with no
        ' backslash comes back unchanged.
        pos = InStrRev(fullName, "\")
        If pos > 0 Then
            Return Mid(fullName, pos + 1)
        End If
        Return fullName
    End Function

    Public Function GetFilePath(ByVal fullName As String) As String
        Dim pos As Integer

        pos = InStrRev(fullName, "\")
        If pos > 0 Then
            ' The trailing backslash is kept: "C:\a\b.txt" gives "C:\a\".
            Return Left(fullName, pos)
        End If
        Return ""
    End Function

    Public Function GetMainFileName(ByVal fileName As String) As String
        Dim pos As Integer

        ' The last dot anywhere is used, so "a.tar.gz" gives "a.tar". A dot in a folder name also
        ' counts when the file itself has none.
        pos = InStrRev(fileName, ".")
        If pos > 0 Then
            Return Left(fileName, pos - 1)
        End If
        Return fileName
    End Function

    Public Function GetFileExtension(ByVal fileName As String) As String
        Dim pos As Integer

        pos = InStrRev(fileName, ".")
        If pos > 0 Then
            Return Mid(fileName, pos + 1)
        End If
        Return ""
    End Function
End Class

Public Class xDataGridTextBoxColumn : Inherits DataGridTextBoxColumn
    Public Function GetPrefSize(ByVal g As Graphics, _
                                ByVal thisString As String) As Size
        ' GetPreferredSize is reachable only from derived classes, so this wrapper exposes it to
        ' callers such as FitWidth.
        GetPrefSize = Me.GetPreferredSize(g, thisString)
    End Function
End Class
End Namespace
