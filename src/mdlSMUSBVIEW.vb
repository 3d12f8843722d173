' Application entry point. It lets one instance run, picks the log level from command-line
' switches, and opens the log. It then loads the settings file and makes sure the log database
' exists, either by extracting an embedded template or by adding newer columns to an existing
' file. Finally it shows the main form modally. The module-level globals it fills hold the shared
' helpers and settings that the rest of the program reaches through them, so they must be set
' before the main form opens.
Imports SMUSBVIEW.General

Public Module mdlSMUSBVIEW
    Friend Const PNO As String = "05446"
    Friend Const PNO_JP As String = "05446"
    Friend Const COMMON_FILE_NAME As String = "SMUSBVIEW"
    Friend Const INITIAL_FILE_NAME As String = "SMUSBVIEW.ini"
    Friend Const LOG_FILE_NAME As String = COMMON_FILE_NAME & ".log"
    ''' <summary>
    ''' The path is fixed once, when the module is initialised, to a file beside the executable.
    ''' </summary>
    Friend ReadOnly g_LogDataLocation As String = Application.StartupPath & "\" & COMMON_FILE_NAME & "Log.mdb"
    Friend Const MDB_PASSWORD As String = "<MDB_PASSWORD>"
    Friend Const MAKER_PASSWORD As String = "<MAKER_PASSWORD>"
    Friend Const USER_PASSWORD As String = "<USER_PASSWORD>"

    Friend Const DATE_FORMAT As String = "Long Date"
    Friend Const TIME_FORMAT As String = "Long Time"
    Friend Const DATE_TIME_FORMAT As String = "G"
    Friend Const NonValueDate As Date = #1/1/1900#
    ''' <summary>
    ''' These two values are passed together to OleDbCon when the log database is opened.
    ''' </summary>
    Friend Const SQL_RETRY_INTERVAL As Integer = 1000
    Friend Const SQL_RETRY_TIMES As Integer = 10

    Friend Const MODEL_GX2001 As String = "GX-2001"
    Friend Const MODEL_GX2003 As String = "GX-2003"
    Friend Const MODEL_GX2009 As String = "GX-2009"
    Friend Const MODEL_EAGLE2 As String = "EAGLE2"
    Friend Const MODEL_GX2012 As String = "GX-2012"
    Friend Const MODEL_CX As String = "CX-2"
    Friend Const MODEL_GP03 As String = "GP-03"
    Friend Const MODEL_OX03 As String = "OX-03"
    Friend Const MODEL_HS03 As String = "HS-03"
    Friend Const MODEL_CO03 As String = "CO-03"

    Friend g_MainForm As frmLog
    Friend g_Setting As Setting
    Friend g_AppLog As AppLog
    Friend g_ClsAppMessage As AppMessage
    Friend g_ClsStringHandler As StringHandler
    Friend g_ClsOther As Other
    Friend g_Drive As String
    Friend g_dbFile As String
    Friend g_viewIndex As Integer
    Friend g_isCancel As Boolean

    Friend Const NA_STR As String = "---"
    ''' <summary>
    ''' These are negative result codes. ReadSetting's OVER selects Message002, and chkTable
    ''' returning NA triggers the column upgrade.
    ''' </summary>
    Friend Const NA As Integer = -1
    Friend Const OVER As Integer = -2
    Friend Const FAIL As Integer = -3

    ''' <summary>
    ''' Windows Forms and its dialogs need a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Friend Sub Main()
        Dim res As Integer
        Dim msg As String = ""
        Dim cmds As String
        Dim cmdArgs() As String
        Dim logMode As AppLog.EnumLogMode
        Dim appMutex As New System.Threading.Mutex(False, COMMON_FILE_NAME)

        Try
            System.Threading.Thread.CurrentThread.Name = "Main"
            ' A wait of 0 returns at once. If another process holds the named mutex, this instance
            ' quits without any message.
            If Not appMutex.WaitOne(0, False) Then
                Exit Sub
            End If
            logMode = AppLog.EnumLogMode.RELEASE
            cmdArgs = Environment.GetCommandLineArgs()
            ' Matching ignores case, and the last switch found wins. Without any switch, RELEASE
            ' stays in effect.
            For Each cmds In cmdArgs
                Select Case cmds.ToUpper
                    Case "/L0"
                        logMode = AppLog.EnumLogMode.NONE
                    Case "/L1"
                        logMode = AppLog.EnumLogMode.RELEASE
                    Case "/L2"
                        logMode = AppLog.EnumLogMode.DEBUG
                End Select
            Next

            ' The log file is opened inside this folder, so the folder must exist first.
            If Not IO.Directory.Exists(Application.StartupPath & "\log") Then
                IO.Directory.CreateDirectory(Application.StartupPath & "\log")
            End If
            g_AppLog = New AppLog
            g_AppLog.Mode = logMode
            g_AppLog.Open(Application.StartupPath & "\log\" & COMMON_FILE_NAME & ".log", 2)
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "Start")

            Cursor.Current = Cursors.WaitCursor

            ' Class object initialization
            g_ClsAppMessage = New AppMessage
            g_ClsStringHandler = New StringHandler
            g_ClsOther = New Other

            ' Load initialization file.
            g_Setting = New Setting(Application.StartupPath & "\" & INITIAL_FILE_NAME)
            res = g_Setting.ReadSetting()
            ' Any nonzero result stops startup, but only OVER sets a message text for the box.
            If res <> 0 Then
                Select Case res
                    Case OVER
                        msg = g_ClsAppMessage.GetMessage("Message002")
                End Select
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Leaving here still runs Finally, so the log is closed.
                Exit Sub
            End If
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "Initial file loaded")

            ' Check log database
            If Not IO.File.Exists(g_LogDataLocation) Then
                ' The embedded resource name is the root namespace followed by the file name. Only
                ' a database that already exists goes through the column check below.
                g_ClsOther.Resorce2File(COMMON_FILE_NAME & "." & COMMON_FILE_NAME & "LogOrg.mdb", g_LogDataLocation)
                msg = g_ClsAppMessage.GetMessage("Message010")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim dataCon As OleDbCon

                dataCon = New OleDbCon(g_LogDataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
                ' If column GASNAME6 is missing from table USB, four sixth-set columns are added
                ' in one statement, which upgrades older database files.
                res = dataCon.chkTable("GASNAME6", "USB")
                If res = NA Then
                    dataCon.DDL("ALTER TABLE USB ADD GASNAME6 VARCHAR(50), CONCENTRATION6 VARCHAR(50), BUMP_BEFORE6 VARCHAR(50), RESULT6 VARCHAR(50)")
                End If
                dataCon.Disconnect()
            End If
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "Log database exist")

            g_MainForm = New frmLog()
            ' ShowDialog blocks until the main form closes. Finally therefore runs only after the
            ' user leaves the application.
            g_MainForm.ShowDialog()
        Catch ex As Exception
            ' An error before the log or the messages are set up, such as an uncreatable log
            ' folder, finds them Nothing.
            If g_AppLog IsNot Nothing Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            End If
            If g_ClsAppMessage Is Nothing Then
                ' If the failure came before message loading, a helper is made here so the error
                ' text can still be shown.
                g_ClsAppMessage = New AppMessage
            End If
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If g_AppLog IsNot Nothing Then
                g_AppLog.Close()
            End If
            ' This keeps the mutex reachable for the whole run. Without it, garbage collection
            ' could free the mutex while the form is open and let a second instance start.
            System.GC.KeepAlive(appMutex)
        End Try
    End Sub

End Module
