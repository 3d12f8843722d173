Imports System.Windows.Forms

Imports SMUSBFunctions
Imports SMUSBFunctions.modTypes

Imports VB = Microsoft.VisualBasic
Imports System


Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
