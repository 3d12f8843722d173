' Looks up a named resource among the resources tied to this class's type and returns it as a
' String.
Option Strict On
Imports System
Imports System.Resources

Namespace General
Public Class AppMessage

    Public Function GetMessage(ByVal resStr As String) As String
        Dim resMan As ResourceManager = New ResourceManager(Me.GetType())
        Dim resStr2 As String
        resStr2 = CType(resMan.GetObject(resStr), String)
        Return (resStr2)
    End Function

End Class
End Namespace
