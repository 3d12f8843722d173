Imports System.Data.OleDb

Namespace General
Public Class Other
    ' Get OS Information
    ' Output parameters: Os - Windows OS version.
    ' Return value: Whether the OS is Windows NT based.
    Public Function getOs(ByRef Os As String) As Boolean
        ' Os stays empty whenever no case below matches; for example, NT with Major 6 still
        ' returns True with Os empty. A platform that is neither Win32Windows nor Win32NT falls
        ' through and returns the Boolean default, False.
        Dim os1 As OperatingSystem = Environment.OSVersion

        Os = ""
        'here we can look for the particular services version formats we need
        Select Case os1.Platform
            Case PlatformID.Win32Windows
                Select Case os1.Version.Minor
                    Case 0
                        Os = "Win95"
                    Case 10
                        If os1.Version.Revision.ToString = "2222A" Then
                            Os = "Win98SE"
                        Else
                            Os = "Win98"
                        End If
                    Case 90
                        Os = "WinME"
                End Select
                Return False
            Case PlatformID.Win32NT
                Select Case os1.Version.Major
                    Case 3
                        Os = "WinNT3.51"
                    Case 4
                        Os = "WinNT4.0"
                    Case 5
                        If os1.Version.Minor = 0 Then
                            Os = "Win2000"
                        Else
                            Os = "WinXP"
                        End If
                End Select
                Return True
        End Select
    End Function

    ' Add a Picture to an Imagelist control
    ' Input parameters: fileName - Name of the image file to add to the list
    ' Output parameters: imgList - Image list
    Public Sub AddBmpToImageList(ByRef imgList As ImageList, ByVal fileName As String)
        Dim bm As Bitmap

        ' If File does not exist, exit.
        If Not System.IO.File.Exists(fileName) Then Exit Sub

        ' Load Bitmap from file
        bm = New Bitmap(fileName.Replace("\"c, IO.Path.DirectorySeparatorChar))
        ' Add Bitmap to the Imagelist
        imgList.Images.Add(bm)
    End Sub

    ' Return TreeView Node index by his Node name.
    ' Input parameters: treeNodes - Nodes collena od TreeView object.
    '                   nodeName - Node name that we search.
    ' Return: Node index.
    Public Function GetTreeViewNodeIndex(ByVal treeNodes As TreeNodeCollection, _
                                         ByVal nodeName As String) As Integer
        Dim nodeCount As Integer
        Dim ndx As Integer

        ' Find Child node that belong to parent node
        nodeCount = treeNodes.Count
        ' The loop counts from 1 but indexes from 0. Only the first matching node counts; -1 means
        ' no match or an empty collection.
        For ndx = 1 To nodeCount
            If treeNodes(ndx - 1).Text = nodeName Then Return ndx - 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Only the direct children in chiContorls are searched, not nested controls. The first name
    ''' match is returned, otherwise Nothing.
    ''' </summary>
    Public Function GetControlByName(ByVal chiContorls As Control.ControlCollection, ByVal chiName As String) As Control
        Dim checkIt As Control
        For Each checkIt In chiContorls
            If checkIt.Name = chiName Then
                Return checkIt
            End If
        Next
        Return Nothing
    End Function

    ' Input parameters: parForm - Is the parent Form
    '                   formType - Type of the child form
    ' Return: If find the owned form return form handle. Else
    '         return nothing.
    Public Function GetOwnedFormByType(ByVal parForm As Form, _
                                       ByVal formType As Type) As Form
        Dim formObject As Form
        For Each formObject In parForm.OwnedForms
            ' Is compares exact types, so a form derived from formType does not match.
            If formObject.GetType() Is formType Then
                Return formObject
            End If
        Next

        Return Nothing
    End Function

    ' Check if printer exist in our computer
    ' Input parameters: checkPrinterName - Printer name that we want to check
    ' Return: True - Printer is exist in our computer
    '         False - Printer is not exist in our computer
    Public Function ExistPrinter(ByVal checkPrinterName As String) As Boolean
        For Each printerName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            If printerName = checkPrinterName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Zero or negative input gives an empty string. Example: 6 gives 3 r0, 1 r1, 0 r1, so "110".
    ''' Int() floors the halved value, so 5 / 2 = 2.5 becomes 2.
    ''' </summary>
    Public Function Dec2Bin(ByVal decNum As Integer) As String
        Dim str As String = ""
        Do Until decNum <= 0
            If decNum Mod 2 = 0 Then
                str = "0" & str
            Else
                str = "1" & str
            End If
            decNum = CInt(Int(decNum / 2))
        Loop
        Return str
    End Function

    ''' <summary>
    ''' Any character other than "1" counts as 0, so "1x0" gives 4. "110" gives ((0*2+1)*2+1)*2+0 =
    ''' 6. More than 31 significant digits overflow Integer.
    ''' </summary>
    Public Function Bin2Dec(ByVal binStr As String) As Integer
        Dim tmpVal As Integer = 0
        Dim ndx As Integer
        Dim strLen As Integer

        strLen = Len(binStr)
        For ndx = 1 To strLen
            tmpVal = tmpVal * 2
            If Mid(binStr, ndx, 1) = "1" Then
                tmpVal += 1
            End If
        Next
        Return tmpVal
    End Function

    Public Function BitCnt(ByVal binStr As String) As Integer
        Dim tmpVal As Integer = 0
        Dim ndx As Integer
        Dim strLen As Integer

        strLen = Len(binStr)
        For ndx = 1 To strLen
            If Mid(binStr, ndx, 1) = "1" Then
                tmpVal += 1
            End If
        Next
        Return tmpVal
    End Function

    ' Copy Resource file to File.
    ' Input parameters: resourceName - Resource name
    '                   fileName - Destination file name
    Public Sub Resorce2File(ByVal resourceName As String, ByVal fileName As String)
        ' The destination is created with FileMode.Create, so an existing file is overwritten.
        ' Resource names are the root namespace plus the file name, as in
        ' "SMUSBVIEW.SMUSBVIEWLogOrg.mdb" passed from Main.
        Dim a As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim b As Byte
        Dim stmRes As IO.Stream = a.GetManifestResourceStream(resourceName)
        Dim brRes As IO.BinaryReader = New IO.BinaryReader(stmRes)
        Dim fsExe As IO.FileStream = New IO.FileStream(fileName, IO.FileMode.Create)
        Dim bwExe As IO.BinaryWriter = New IO.BinaryWriter(fsExe)
        ' The only exit is EndOfStreamException at the end of the resource.
        Do
            Try
                b = brRes.ReadByte()
            Catch ex As IO.EndOfStreamException
                Exit Do
            End Try
            bwExe.Write(b)
        Loop
        ' Closing the writer flushes and closes fsExe, so the file is complete only after this
        ' line.
        bwExe.Close()
        brRes.Close()
    End Sub

    ''' <summary>
    ''' Output is a title line, a header line, then one line per item, with fields joined by sep and
    ''' lines ended by CRLF. SW is only flushed, never closed, because closing it would also close
    ''' MS.
    ''' </summary>
    Public Function ListView2Stream(ByVal lvwOutput As ListView, _
                                    ByVal titleStr As String, _
                                    ByVal sep As String) As IO.MemoryStream
        Dim MS As IO.MemoryStream = New IO.MemoryStream()
        Dim SW As IO.StreamWriter = New IO.StreamWriter(MS)
        Dim columnHead As ColumnHeader
        Dim lvwItem As ListViewItem
        Dim prefix As String
        Dim ndx As Integer

        ' Title 
        SW.Write(titleStr)
        SW.Write(vbCrLf)

        ' Column headers
        prefix = ""
        For Each columnHead In lvwOutput.Columns
            SW.Write(prefix)
            SW.Write(columnHead.Text)
            prefix = sep
        Next
        SW.Write(vbCrLf)

        ' Data
        For Each lvwItem In lvwOutput.Items
            prefix = ""
            For ndx = 0 To lvwOutput.Columns.Count - 1
                SW.Write(prefix)
                ' Every item needs at least as many subitems as the ListView has columns, or
                ' SubItems(ndx) throws.
                SW.Write(lvwItem.SubItems(ndx).Text)
                prefix = sep
            Next
            SW.Write(vbCrLf)
        Next

        'Flush our DataStream and rewind to the beginning of it
        SW.Flush()
        ' The caller reads from the start without rewinding.
        MS.Seek(0, IO.SeekOrigin.Begin)

        Return (MS)
    End Function

    ' Check the value that contain only Alpha and Numeric characters
    ' Input parameters: txt - String that we need to check
    '                   type - Checked criteria. The value is the sum of the following values:
    '                          1 - Small Alphabet (a~z)
    '                          2 - Capital Alphabet (A~Z)
    '                          4 - Numeric (0~9)
    '                          8 - Symbol (- and Space and *)
    '                         16 - 123456789XYZ (For transmission fail of IR dip switch)
    ' Return: True - Valied character
    '         False - Invalied character
    Public Function IsAlphaNumeric(ByVal txt As String, _
                                   ByVal type As Integer) As Boolean
        Dim ndx As Integer
        Dim validChars As String = ""

        If (type And 1) = 1 Then
            validChars = validChars & "abcdefghijklmnopqrstuvwxyz"
        End If
        If (type And 2) = 2 Then
            validChars = validChars & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        End If
        If (type And 4) = 4 Then
            validChars = validChars & "0123456789"
        End If
        If (type And 8) = 8 Then
            validChars = validChars & "- *"
        End If
        If (type And 16) = 16 Then
            validChars = validChars & "123456789XYZ"
        End If
        ' The loop stops at the first invalid character, leaving ndx below txt.Length. Example:
        ' type 6 accepts "AB12" but rejects "ab". With type 0 every character is invalid.
        For ndx = 0 To txt.Length - 1
            If InStr(validChars, txt.Substring(ndx, 1)) = 0 Then
                Exit For
            End If
        Next
        ' An empty string is always rejected.
        If ndx < txt.Length Or txt.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Adding 0.5 and truncating rounds positive values half up to the step. Example: 2.26 with
    ''' digit 0.1 gives 22.6 + 0.5 = 23.1, truncated to 23, /10 = "2.3". With digit 0.5: 4.52 + 0.5
    ''' = 5.02, truncated to 5, /2 = "2.5". Other digit values fall to general formatting.
    ''' </summary>
    Public Function DigitToFormat(ByVal val As Single, ByVal digit As Single) As String
        Select Case CStr(digit)
            Case "0.1"
                Return Format(CDec(System.Decimal.Truncate(val * 10 + 0.5)) / 10, "0.0")
            Case "0.5"
                Return Format(CDec(System.Decimal.Truncate(val * 2 + 0.5)) / 2, "0.0")
            Case "1"
                Return Format(CDec(System.Decimal.Truncate(val + 0.5)), "0")
        End Select
        Return Format(val, "")
    End Function

    ''' <summary>
    ''' No rounding to the step here; Format rounds to the shown places, so 2.26 with digit 0.5
    ''' gives "2.3".
    ''' </summary>
    Public Function DigitToFormat2(ByVal val As Single, ByVal digit As Single) As String
        If InStr(CStr(digit), ".") > 0 Then
            Return Format(val, "0.0")
        Else
            Return Format(val, "0")
        End If
    End Function

    ''' <summary>
    ''' Only the first table style is used. Columns only ever get wider, never narrower. Row indices
    ''' are Short, so more than 32767 rows overflow CShort.
    ''' </summary>
    Public Sub FitWidth(ByVal g As Graphics, ByVal dg As DataGrid, ByVal dv As DataView)
        Dim matchClass As Boolean
        Dim thisCol As xDataGridTextBoxColumn
        Dim thisColStyle As DataGridColumnStyle
        Dim row As Short
        Dim sz As Size
        Dim col As Short


        col = 0
        For Each thisColStyle In dg.TableStyles(0).GridColumnStyles
            ' The type is matched by its full name as a string. Renaming xDataGridTextBoxColumn or
            ' its namespace silently stops all fitting.
            matchClass = thisColStyle.GetType.FullName = "SMUSBVIEW.General.xDataGridTextBoxColumn"
            If matchClass Then
                ' A zero width keeps a hidden column hidden.
                If thisColStyle.Width = 0 Then GoTo nextthis
                thisCol = CType(thisColStyle, xDataGridTextBoxColumn)
                'get col header width
                sz = thisCol.GetPrefSize(g, thisColStyle.HeaderText)
                If sz.Width > thisColStyle.Width Then thisColStyle.Width = sz.Width
                For row = 0 To CShort(dv.Count - 1)
                    If Not TypeOf (dg.Item(row, col)) Is System.DBNull Then
                        sz = thisCol.GetPrefSize(g, CStr(dg.Item(row, col)))
                        If sz.Width > thisColStyle.Width Then thisColStyle.Width = sz.Width
                    End If
                Next
nextthis:
            End If
            ' col advances for every style, matching or not, so it stays the grid column index
            ' used by dg.Item.
            col += 1S
        Next
    End Sub

    ''' <summary>
    ''' The database is compacted into a .tmp copy with the same password. The current file becomes
    ''' .old and the copy takes its name. The database must not be open.
    ''' </summary>
    Public Sub CompactMDB(ByVal mdbFilename As String, ByVal mdbPassword As String)
        Dim jtr As JRO.JetEngine
        Dim destCString As String
        Dim srcCString As String
        Dim fname As String

        fname = mdbFilename & ".tmp"
        srcCString = "Provider=Microsoft.Jet.OLEDB.4.0"
        srcCString &= ";Data Source=" & mdbFilename
        srcCString &= ";Jet OLEDB:Database Password=" & mdbPassword

        destCString = "Provider=Microsoft.Jet.OLEDB.4.0"
        destCString &= ";Data Source=" & fname
        destCString &= ";Jet OLEDB:Database Password=" & mdbPassword

        jtr = New JRO.JetEngine

        ' The leftover .tmp is removed first, because CompactDatabase fails when the destination
        ' already exists.
        System.IO.File.Delete(fname)
        jtr.CompactDatabase(srcCString, destCString)
        ' File.Move fails on an existing target, so the previous .old is deleted first. If
        ' compaction throws, the original file is left untouched.
        System.IO.File.Delete(mdbFilename & ".old")
        System.IO.File.Move(mdbFilename, mdbFilename & ".old")
        System.IO.File.Move(fname, mdbFilename)
    End Sub
End Class
End Namespace
