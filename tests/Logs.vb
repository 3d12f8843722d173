Imports System.Reflection

''' <summary>
''' Made-up log files of the detectors, in the layout that frmRead.ReadLog reads: tab-separated
''' "LABEL :" lines, each record closed by a line without a tab.
''' </summary>
Public Module Logs
    Public ReadOnly LogFolder As String = Path.Combine(Program.Folder, "logs")
    Private m_Number As Integer

    ''' <summary>
    ''' One record; judges has one PASS/FAIL word per gas, results the readings ("*****" for a
    ''' missing one).
    ''' </summary>
    Public Function Record(ByVal serial As String, ByVal dateTime As String, ByVal item As String,
                           Optional ByVal judges As String = "PASS PASS PASS PASS", Optional ByVal model As String = "GX-2001",
                           Optional ByVal results As String = Nothing, Optional ByVal station As String = "ST1", Optional ByVal user As String = "U1") As String
        Dim n As Integer = judges.Split(" "c).Length
        If results Is Nothing Then results = String.Join(" ", Enumerable.Repeat("49.0", n))
        Return "MODEL        :" & vbTab & model & vbCrLf &
               "SERIAL NO    :" & vbTab & serial & vbCrLf &
               "STATION ID   :" & vbTab & station & vbCrLf &
               "USER ID      :" & vbTab & user & vbCrLf &
               "DATE TIME    :" & vbTab & dateTime.Replace(" ", vbTab) & vbCrLf &
               "ITEM         :" & vbTab & item & vbCrLf &
               "GAS NAME     :" & vbTab & String.Join(vbTab, Enumerable.Range(1, n).Select(Function(i) "GAS" & i)) & vbCrLf &
               "TEST GAS     :" & vbTab & String.Join(vbTab, Enumerable.Repeat("50.0", n)) & vbCrLf &
               If(item = "CALIBRATION", "PRE CAL      :", "TEST RESULT  :") & vbTab & results.Replace(" ", vbTab) & vbCrLf &
               "PASS/FAIL?   :" & vbTab & judges.Replace(" ", vbTab) & vbCrLf &
               "END" & vbCrLf
    End Function

    ''' <summary>Writes the records as one log file with a known 28-character name; returns the name.</summary>
    Public Function WriteLog(ByVal ParamArray records() As String) As String
        Directory.CreateDirectory(LogFolder)
        m_Number += 1
        Dim name As String = "SM-2001" & m_Number.ToString("00000000000000000") & ".TXT"
        File.WriteAllText(Path.Combine(LogFolder, name), String.Join("", records))
        Return name
    End Function

    ''' <summary>Reads the records into the log database with the import's own ReadLog.</summary>
    Public Sub Import(ByVal ParamArray records() As String)
        Dim name As String = WriteLog(records)
        Using reader As New frmRead
            GetType(frmRead).GetMethod("ReadLog", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(reader, {LogFolder & "\", name})
        End Using
    End Sub
End Module
