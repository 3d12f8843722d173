' Stand-in for the Windows print path of System.Drawing.Printing.PrintDocument. Mono prints
' through CUPS, but its libgdiplus (6.1) draws text on a printer page at coordinates taken as
' points while it draws lines and clips text to layout rectangles in hundredths of an inch, so the
' right-aligned texts fall off the page and the texts in columns are clipped away. This
' PrintDocument, compiled into the exe in place of the framework's, hands the printing on to
' Mono's and gives each page handler a Graphics set to points and scaled from hundredths of an
' inch, on which text and lines land where the handler puts them (the text at 72% of its size).

Namespace Global.System.Drawing.Printing

    Public Class PrintDocument
        Private Shared ReadOnly MonoType As Type = GetType(PrintPageEventArgs).Assembly.GetType("System.Drawing.Printing.PrintDocument")
        Private ReadOnly m_Document As Object = Activator.CreateInstance(MonoType)

        Public Event PrintPage As PrintPageEventHandler

        Public Sub New()
            MonoType.GetEvent("PrintPage").AddEventHandler(m_Document, New PrintPageEventHandler(AddressOf OnPrintPage))
        End Sub

        Public ReadOnly Property PrinterSettings() As PrinterSettings
            Get
                Return m_Document.PrinterSettings
            End Get
        End Property

        Public ReadOnly Property DefaultPageSettings() As PageSettings
            Get
                Return m_Document.DefaultPageSettings
            End Get
        End Property

        Public Property DocumentName() As String
            Get
                Return m_Document.DocumentName
            End Get
            Set(ByVal value As String)
                m_Document.DocumentName = value
            End Set
        End Property

        Public Sub Print()
            m_Document.Print()
        End Sub

        Private Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            e.Graphics.PageUnit = GraphicsUnit.Point
            e.Graphics.ScaleTransform(0.72F, 0.72F)
            RaiseEvent PrintPage(Me, e)
        End Sub
    End Class

End Namespace
