Option Strict On
Imports System
Imports System.IO
Imports System.Text


Namespace General

''' <summary>
''' This class provides the function of log writing.
''' </summary>
Public Class AppLog

    Private m_LogFileName As String
    Private m_LogFileMode As FileMode
    Private m_FileStream As FileStream
    Private m_StreamWriter As StreamWriter
    Private m_LogMode As EnumLogMode

    ''' <summary>
    ''' This enumeration define to log modes for both release and debug purpose.
    ''' </summary>
    Public Enum EnumLogMode
        NONE = 0
        RELEASE
        DEBUG
    End Enum

    ''' <summary>
    ''' gets or sets log mode. 
    ''' </summary>
    Public Property Mode() As EnumLogMode
        Get
            Return m_LogMode
        End Get
        Set(ByVal Value As EnumLogMode)
            m_LogMode = Value
        End Set
    End Property

    ''' <summary>
    ''' This method opens the log file.  
    ''' </summary>
    ''' <param name="logFileName">a String data that indicates log file name.</param>
    ''' <param name="logFileMode">a Integer data that indicates log file mode.</param>
    ''' <seealso cref="System.IO.FileStream.FileStream">
    ''' </seealso>
    ''' <seealso cref="System.IO.StreamWriter.StreamWriter">
    ''' </seealso>
    ''' <seealso cref="System.IO.StreamWriter.AutoFlush">
    ''' </seealso>
    Public Sub Open(ByVal logFileName As String, ByVal logFileMode As Integer)
        ' With NONE nothing is opened and the stream stays Nothing, so Write, WriteLine and Close
        ' each repeat this check.
        If Me.m_LogMode = EnumLogMode.NONE Then
            Return
        End If

        m_LogFileName = logFileName
        ' The integer is taken as a FileMode value, e.g. 2 is Create (truncates) and 6 is Append.
        m_LogFileMode = CType(logFileMode, FileMode)
        m_FileStream = New FileStream(m_LogFileName, m_LogFileMode)
        m_StreamWriter = New StreamWriter(m_FileStream, Encoding.Default)
        ' AutoFlush pushes every entry to the file at once, so lines written before an abnormal
        ' exit stay in the log.
        m_StreamWriter.AutoFlush = True
    End Sub

    ''' <summary>
    ''' This method writes the log without line feed. 
    ''' </summary>
    ''' <param name="mode">a EnumLogMode data that indicates log mode.</param>
    ''' <param name="logText">a text that will be write.</param>
    ''' <seealso cref="System.IO.StreamWriter.AutoFlush">
    ''' </seealso>
    ''' <seealso cref="System.IO.StreamWriter.Write">
    ''' </seealso>
    Public Sub Write(ByVal mode As EnumLogMode, ByVal logText As String)
        If Me.m_LogMode = EnumLogMode.NONE Then
            Return
        End If

        ' DEBUG entries are dropped while the log runs in RELEASE mode; RELEASE entries are
        ' written in both modes.
        If (mode = EnumLogMode.DEBUG) And (Me.m_LogMode = EnumLogMode.RELEASE) Then
            Return
        End If

        ' No timestamp is added here, unlike WriteLine.
        m_StreamWriter.Write(logText)
    End Sub

    ''' <summary>
    ''' This method writes the log with line feed. 
    ''' </summary>
    ''' <param name="mode">a EnumLogMode data that indicates log mode.</param>
    ''' <param name="logText">a text that will be write.</param>
    ''' <seealso cref="System.IO.StreamWriter.Write">
    ''' </seealso>
    Public Sub WriteLine(ByVal mode As EnumLogMode, ByVal logText As String)
        If Me.m_LogMode = EnumLogMode.NONE Then
            Return
        End If

        If (mode = EnumLogMode.DEBUG) And (Me.m_LogMode = EnumLogMode.RELEASE) Then
            Return
        End If

        ' Each line starts with the local time from Now in the current culture's format.
        m_StreamWriter.WriteLine(Now & " " & logText)
    End Sub

    ''' <summary>
    ''' This method closes the log file. 
    ''' </summary>
    ''' <seealso cref="System.IO.StreamWriter.Close">
    ''' </seealso>
    Public Sub Close()
        If Me.m_LogMode = EnumLogMode.NONE Then
            Return
        End If

        m_StreamWriter.Close()
    End Sub 'Close

End Class 'END class definition

End Namespace
