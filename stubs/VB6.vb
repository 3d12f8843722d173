' Stand-in for the DriveListBox and DirListBox of Microsoft.VisualBasic.Compatibility.VB6, a
' Windows library that is not on this machine. Only what frmRead uses is here: the drives of this
' machine in a drop-down, and a folder list that a user walks with double-clicks.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' The drives of Environment.GetLogicalDrives (on Linux the root / comes first). A change of
    ''' drive raises the ComboBox's SelectedIndexChanged.
    ''' </summary>
    Public Class DriveListBox
        Inherits System.Windows.Forms.ComboBox

        Public Sub New()
            DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Items.AddRange(Environment.GetLogicalDrives())
            SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Gets the selected drive; a drive or a path on it selects that drive.
        ''' </summary>
        Public Property Drive() As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal value As String)
                Dim root As String = IO.Path.GetPathRoot(value.Replace("\"c, IO.Path.DirectorySeparatorChar))
                For i As Integer = 0 To Items.Count - 1
                    If String.Compare(CStr(Items(i)), root, True) = 0 Then
                        SelectedIndex = i
                        Exit Property
                    End If
                Next
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The folder Path with the folders above it and the folders in it, one a line, indented by
    ''' depth. A double-click opens the folder under the mouse; every change of Path raises Change.
    ''' </summary>
    Public Class DirListBox
        Inherits System.Windows.Forms.ListBox

        Private m_Path As String = ""
        Private ReadOnly m_Folders As New Collections.Generic.List(Of String)

        Public Event Change As EventHandler

        Public Sub New()
            Path = IO.Directory.GetCurrentDirectory()
        End Sub

        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                Dim folder As New IO.DirectoryInfo(IO.Path.GetFullPath(value.Replace("\"c, IO.Path.DirectorySeparatorChar)))
                Dim subFolders As IO.DirectoryInfo() = folder.GetDirectories()
                Dim chain As New Collections.Generic.List(Of IO.DirectoryInfo)
                Dim up As IO.DirectoryInfo = folder
                Do Until up Is Nothing
                    chain.Insert(0, up)
                    up = up.Parent
                Loop
                Array.Sort(subFolders, Function(a, b) String.Compare(a.Name, b.Name, True))
                chain.AddRange(subFolders)
                BeginUpdate()
                Items.Clear()
                m_Folders.Clear()
                For i As Integer = 0 To chain.Count - 1
                    m_Folders.Add(chain(i).FullName)
                    Items.Add(New String(" "c, 2 * Math.Min(i, chain.Count - subFolders.Length)) & chain(i).Name)
                Next
                EndUpdate()
                m_Path = folder.FullName
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            Dim index As Integer = IndexFromPoint(PointToClient(MousePosition))
            If index >= 0 Then
                Path = m_Folders(index)
            End If
            MyBase.OnDoubleClick(e)
        End Sub
    End Class

End Namespace
