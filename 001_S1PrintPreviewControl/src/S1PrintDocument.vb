''' <summary>
''' The print document behind the preview control. It adds the printer and page settings that the add-in
''' sets, the Reserved flag (page-scaled, unregistered output) and the render object that the outline arrow
''' lines up with.
''' </summary>
Public Class S1PrintDocument
    Inherits C1.C1Preview.C1PrintDocument

    Private mvarReserved As Boolean
    Private mvarLineNumber As C1.C1Preview.RenderObject
    Private mvarPrinter As String = ""

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' True for page-scaled output: printing stops at page 3 and the PDF is locked.
    ''' </summary>
    Public Property Reserved() As Boolean
        Get
            Return mvarReserved
        End Get
        Set(ByVal Value As Boolean)
            mvarReserved = Value
        End Set
    End Property

    Public Property roLineNumber() As C1.C1Preview.RenderObject
        Get
            Return mvarLineNumber
        End Get
        Set(ByVal Value As C1.C1Preview.RenderObject)
            mvarLineNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' The device name is only kept; printing uses the settings chosen in the print dialog.
    ''' </summary>
    Public Property Printer() As String
        Get
            Return mvarPrinter
        End Get
        Set(ByVal Value As String)
            mvarPrinter = Value
        End Set
    End Property

    ' The page settings below are those of the default page layout.
    Public Property PaperKind() As System.Drawing.Printing.PaperKind
        Get
            Return Me.PageLayouts.Default.PageSettings.PaperKind
        End Get
        Set(ByVal Value As System.Drawing.Printing.PaperKind)
            Me.PageLayouts.Default.PageSettings.PaperKind = Value
        End Set
    End Property

    Public Property Landscape() As Boolean
        Get
            Return Me.PageLayouts.Default.PageSettings.Landscape
        End Get
        Set(ByVal Value As Boolean)
            Me.PageLayouts.Default.PageSettings.Landscape = Value
        End Set
    End Property

    Public Property MarginTop() As C1.C1Preview.Unit
        Get
            Return Me.PageLayouts.Default.PageSettings.TopMargin
        End Get
        Set(ByVal Value As C1.C1Preview.Unit)
            Me.PageLayouts.Default.PageSettings.TopMargin = Value
        End Set
    End Property

    Public Property MarginBottom() As C1.C1Preview.Unit
        Get
            Return Me.PageLayouts.Default.PageSettings.BottomMargin
        End Get
        Set(ByVal Value As C1.C1Preview.Unit)
            Me.PageLayouts.Default.PageSettings.BottomMargin = Value
        End Set
    End Property

    Public Property MarginLeft() As C1.C1Preview.Unit
        Get
            Return Me.PageLayouts.Default.PageSettings.LeftMargin
        End Get
        Set(ByVal Value As C1.C1Preview.Unit)
            Me.PageLayouts.Default.PageSettings.LeftMargin = Value
        End Set
    End Property

    Public Property MarginRight() As C1.C1Preview.Unit
        Get
            Return Me.PageLayouts.Default.PageSettings.RightMargin
        End Get
        Set(ByVal Value As C1.C1Preview.Unit)
            Me.PageLayouts.Default.PageSettings.RightMargin = Value
        End Set
    End Property

    ''' <summary>
    ''' Names of the installed printers, 1-based.
    ''' </summary>
    Public ReadOnly Property Printers() As Microsoft.VisualBasic.Collection
        Get
            Dim col As New Microsoft.VisualBasic.Collection
            For Each sName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                col.Add(sName)
            Next
            Return col
        End Get
    End Property

    Public ReadOnly Property PaperSizes(ByVal PrinterName As String) As System.Drawing.Printing.PrinterSettings.PaperSizeCollection
        Get
            Dim ps As New System.Drawing.Printing.PrinterSettings
            ps.PrinterName = PrinterName
            Return ps.PaperSizes
        End Get
    End Property

End Class
