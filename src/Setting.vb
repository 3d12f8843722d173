''' <summary>
''' Holds display and log-form options, loads them from and writes them to an INI file through
''' SMUSBVIEW.General.IniFile, and exposes them as properties for a PropertyGrid. ReadSetting must
''' be called after construction to fill the fields; when the file is absent it sets defaults and
''' writes them out first through MakeIniFile and WriteIniFile. The password is stored after two
''' passes of PassChypher and read back with two passes of PassDeChypher, so those two functions
''' must stay exact inverses. The Font and Printer setters raise ValueChanged, and the nested
''' attribute and converter classes localize grid texts and offer installed printers as Printer's
''' only choices.
''' </summary>
Public Class Setting
    Private Const DEFAULT_FONT_SIZE As Single = 11.25
    Private Const DEFAULT_FRMLOG_RDBTYPE As Integer = 0
	
    ''' <summary>
    ''' Path used by every read and write; set by the constructor or IniFileName.
    ''' </summary>
    Protected m_IniFileName As String
    Protected m_IsModify As Boolean
    Protected m_Font As System.Drawing.Font
    Protected m_Printer As String
    Protected m_frmLog_chkSerialNo As Boolean
    Protected m_frmLog_chkStationID As Boolean
    Protected m_frmLog_chkUserID As Boolean
    ''' <summary>
    ''' Persisted under the key "Base" in the CurrentSetting section.
    ''' </summary>
    Protected m_frmLog_rdbType As Boolean
    Protected m_Password As String
	
    Public Event ValueChanged()
	
    Public Sub New(ByVal iniFileName As String)
        m_IniFileName = iniFileName
    End Sub
	
    ''' <summary>
    ''' Returns 0 on success or when a default file had to be created, and OVER when the display
    ''' font entries are missing.
    ''' </summary>
    Public Function ReadSetting() As Integer
        If (System.IO.File.Exists(m_IniFileName) = False) Then
            Call MakeIniFile()
            Return 0 '檔案不存在不算錯誤!
        End If
        Dim objIniFile As SMUSBVIEW.General.IniFile = New SMUSBVIEW.General.IniFile
        Dim strFontName As String = objIniFile.ReadValueFromIniFile("DisplaySetting", "FontName", "", m_IniFileName)
        ' Returning here happens before any other field is read, so the printer, flags and
        ' password keep whatever values they already held.
        If (strFontName = "") Then
            Return OVER
        End If
        ' "-1" is the marker for a missing key; text that is not numeric makes CSng throw instead.
        Dim fltFontSize As Single = CSng(objIniFile.ReadValueFromIniFile("DisplaySetting", "FontSize", "-1", m_IniFileName))
        If (fltFontSize = -1) Then
            Return OVER
        End If
        m_Font = New System.Drawing.Font(strFontName, fltFontSize)
        m_Printer = objIniFile.ReadValueFromIniFile("DisplaySetting", "Printer", "", m_IniFileName)
        ' A blank entry is replaced in memory by the system default printer from a fresh
        ' PrintDocument; the file is not updated.
        If (m_Printer = "") Then
            Dim printDoc As System.Drawing.Printing.PrintDocument
            printDoc = New System.Drawing.Printing.PrintDocument
            m_Printer = printDoc.PrinterSettings.PrinterName
            printDoc = Nothing
        End If
        ' CBool parses the "True"/"False" text that CStr produces in WriteIniFile; a missing key
        ' falls back to False.
        m_frmLog_chkSerialNo = CBool(objIniFile.ReadValueFromIniFile("CurrentSetting", "SerialNo", "False", m_IniFileName))
        m_frmLog_chkStationID = CBool(objIniFile.ReadValueFromIniFile("CurrentSetting", "StationID", "False", m_IniFileName))
        m_frmLog_chkUserID = CBool(objIniFile.ReadValueFromIniFile("CurrentSetting", "UserID", "False", m_IniFileName))
        m_frmLog_rdbType = CBool(objIniFile.ReadValueFromIniFile("CurrentSetting", "Base", "False", m_IniFileName))
        m_Password = objIniFile.ReadValueFromIniFile("CurrentSetting", "SMUSB", "", m_IniFileName)
        ' A non-blank value is decoded twice because WriteIniFile encodes it twice.
        If (m_Password = "") Then
            m_Password = "ABCDE"
        Else
            m_Password = PassDeChypher(m_Password) '一層解不完!
            m_Password = PassDeChypher(m_Password)
        End If
        Return 0
    End Function
	
    Private Sub MakeIniFile()
        ' The default font uses the menu font's face at DEFAULT_FONT_SIZE.
        m_Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont.Name, DEFAULT_FONT_SIZE)
        ' An empty printer makes the next ReadSetting pick the system default printer.
        m_Printer = ""
        m_frmLog_rdbType = False
        m_frmLog_chkSerialNo = True
        m_frmLog_chkStationID = False
        m_frmLog_chkUserID = False
        m_Password = "ABCDE"
        ' Writing at once means the next ReadSetting finds a complete file.
        Call WriteIniFile()
    End Sub
	
    Private Sub WriteIniFile()
        Dim objIniFile As SMUSBVIEW.General.IniFile = New SMUSBVIEW.General.IniFile
        objIniFile.WriteValueToIniFile("DisplaySetting", "FontName", m_Font.Name, m_IniFileName)
        objIniFile.WriteValueToIniFile("DisplaySetting", "FontSize", CStr(m_Font.Size), m_IniFileName)
        objIniFile.WriteValueToIniFile("DisplaySetting", "Printer", m_Printer, m_IniFileName)
        objIniFile.WriteValueToIniFile("CurrentSetting", "SerialNo", CStr(m_frmLog_chkSerialNo), m_IniFileName)
        objIniFile.WriteValueToIniFile("CurrentSetting", "StationID", CStr(m_frmLog_chkStationID), m_IniFileName)
        objIniFile.WriteValueToIniFile("CurrentSetting", "UserID", CStr(m_frmLog_chkUserID), m_IniFileName)
        objIniFile.WriteValueToIniFile("CurrentSetting", "Base", CStr(m_frmLog_rdbType), m_IniFileName)
        ' Each encoding pass doubles the length, so a 5-character password is stored as 20
        ' characters.
        objIniFile.WriteValueToIniFile("CurrentSetting", "SMUSB", PassChypher(PassChypher(m_Password)), m_IniFileName)
    End Sub
	
    ''' <summary>
    ''' Copies through the property setters, so Font and Printer raise ValueChanged on the new
    ''' instance; the Font object is shared by reference, and IsModify is not copied.
    ''' </summary>
    Public Function Clone() As Setting
        Dim new_Setting As New Setting(Me.IniFileName)
        new_Setting.Printer = Me.Printer
        new_Setting.Font = Me.Font
        new_Setting.frmLog_chkSerialNo = Me.frmLog_chkSerialNo
        new_Setting.frmLog_chkStationID = Me.frmLog_chkStationID
        new_Setting.frmLog_chkUserID = Me.frmLog_chkUserID
        new_Setting.frmLog_rdbType = Me.frmLog_rdbType
        new_Setting.Password = Me.Password
        Return new_Setting
    End Function
	
    <System.ComponentModel.Browsable(False)> Public Property IniFileName() As String
        Get
            IniFileName = m_IniFileName
        End Get
        Set(ByVal Value As String)
            m_IniFileName = Value
        End Set
    End Property
	
    <LocalCategoryAttribute("String504"), LocalDescriptionAttribute("Message531")> Public Property Font() As System.Drawing.Font
        Get
            Font = m_Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            ' Nothing is ignored, keeping the previous font and raising no event.
            If (Value Is Nothing = False) Then
                m_Font = Value
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property
	
    <System.ComponentModel.Browsable(False)> Public Property IsModify() As Boolean
        Get
            IsModify = m_IsModify
        End Get
        Set(ByVal Value As Boolean)
            m_IsModify = Value
        End Set
    End Property
	
    <System.ComponentModel.TypeConverter(GetType(PrinterConverter)), LocalCategoryAttribute("String504"), LocalDescriptionAttribute("Message534")> Public Property Printer() As String
        Get
            Printer = m_Printer
        End Get
        Set(ByVal Value As String)
            m_Printer = Value
            ' Raised even when the new name equals the old one.
            RaiseEvent ValueChanged()
        End Set
    End Property
	
    ''' <summary>
    ''' Holds the decoded text; encoding is applied only when writing the file.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Property Password() As String
        Get
            Password = m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
        End Set
    End Property
	
    <System.ComponentModel.Browsable(False)> Public Property frmLog_chkSerialNo() As Boolean
        Get
            frmLog_chkSerialNo = m_frmLog_chkSerialNo
        End Get
        Set(ByVal Value As Boolean)
            m_frmLog_chkSerialNo = Value
        End Set
    End Property
	
    <System.ComponentModel.Browsable(False)> Public Property frmLog_chkStationID() As Boolean
        Get
            frmLog_chkStationID = m_frmLog_chkStationID
        End Get
        Set(ByVal Value As Boolean)
            m_frmLog_chkStationID = Value
        End Set
    End Property
	
    <System.ComponentModel.Browsable(False)> Public Property frmLog_chkUserID() As Boolean
        Get
            frmLog_chkUserID = m_frmLog_chkUserID
        End Get
        Set(ByVal Value As Boolean)
            m_frmLog_chkUserID = Value
        End Set
    End Property
	
    <System.ComponentModel.Browsable(False)> Public Property frmLog_rdbType() As Boolean
        Get
            frmLog_rdbType = m_frmLog_rdbType
        End Get
        Set(ByVal Value As Boolean)
            m_frmLog_rdbType = Value
        End Set
    End Property
    ''' <summary>
    ''' Turns each character into two characters by adding its 0-based position to its code.
    ''' Example: "A" (65) at position 0 gives 65 Mod 16 = 1 → Chr(71) "G" and Int(65/16) = 4 →
    ''' Chr(74) "J", so the result is "GJ".
    ''' </summary>
    Public Function PassChypher(ByVal OrgStr As String) As String
        Dim i As Integer
        Dim Word_ As String
        Dim ErgStr As String
        ErgStr = ""
        For i = 0 To Len(OrgStr) - 1
            Word_ = Mid(OrgStr, i + 1, 1)
            ' The first output character carries the low four bits plus 70, which always lands in
            ' "F".."U"; the second carries the remaining high part plus 70.
            ErgStr = ErgStr + Chr((Asc(Word_) + i) Mod 16 + 70)
            ErgStr = ErgStr + Chr(CInt(Int((Asc(Word_) + i) / 16) + 70))
        Next i
        PassChypher = ErgStr
    End Function
	
    Public Function PassDeChypher(ByVal OrgStr As String) As String
        Dim i As Integer
        Dim Value_ As Integer
        Dim Word_ As String
        Dim ErgStr As String
        ErgStr = ""
        ' Reads the input two characters at a time; an unpaired last character is skipped.
        For i = 0 To Len(OrgStr) - 2 Step 2
            Word_ = Mid(OrgStr, i + 1, 1)
            ' For "GJ": (71-70) Mod 16 = 1, plus (74-70)*16 = 64, giving 65 before the position
            ' correction.
            Value_ = (Asc(Word_) - 70) Mod 16
            Word_ = Mid(OrgStr, i + 2, 1)
            Value_ = Value_ + (Asc(Word_) - 70) * 16
            ' i/2 is the index of the original character, which equals the offset the encoder
            ' added to it; for example, the second pair starts at i = 2, so 1 is subtracted.
            ErgStr = ErgStr + Chr(CInt(Value_ - i / 2))
        Next i
        PassDeChypher = ErgStr
    End Function
    
    Private Class LocalCategoryAttribute
        Inherits System.ComponentModel.CategoryAttribute
        
        Public Sub New(ByVal value As String)
            MyBase.New(value)

        End Sub
        
        ''' <summary>
        ''' The category text passed to the attribute is used as a message key and resolved through
        ''' g_ClsAppMessage when the grid asks for it.
        ''' </summary>
        Protected Overrides Function GetLocalizedString( _
            ByVal value As String) As String

            Return g_ClsAppMessage.GetMessage(value)

        End Function
    End Class
    
    Private Class LocalDescriptionAttribute
        Inherits System.ComponentModel.DescriptionAttribute
		
        Public Sub New(ByVal value As String)
            MyBase.New(value)
        End Sub
		
        Public Overrides ReadOnly Property Description() As String
            Get
                ' Likewise resolves the stored description key through g_ClsAppMessage each time
                ' it is read.
                Return g_ClsAppMessage.GetMessage(Me.DescriptionValue)
            End Get
        End Property
        
		Public Overrides Function IsDefaultAttribute() As Boolean

		End Function
    End Class
    
	Private Class PrinterConverter
        Inherits System.ComponentModel.StringConverter
        
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            GetStandardValuesSupported = True
        End Function
        
        ''' <summary>
        ''' Builds a string array sized to the installed printer count; with no printers, the upper
        ''' bound is -1 and the list is empty.
        ''' </summary>
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim i As Integer
            Dim listPrinter(System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1) As String
            For i = 0 To listPrinter.GetUpperBound(0)
                listPrinter(i) = System.Drawing.Printing.PrinterSettings.InstalledPrinters(i)
            Next i
            GetStandardValues = New System.ComponentModel.TypeConverter.StandardValuesCollection(listPrinter)
        End Function
        
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' True makes the grid allow only listed printer names, with no free text.
            GetStandardValuesExclusive = True
        End Function
    End Class
End Class
