Namespace Global.SMUSBFunctions
    Public Module modTypes
        ''' <summary>
        ''' How one list column is printed: its width, its alignment and the group name drawn over
        ''' it (prtColumnName).
        ''' </summary>
        Public Structure PrintAttr
            Dim Width As Single
            Dim StrFormat As StringFormat
            Dim ColumnName As String
        End Structure
    End Module
End Namespace
