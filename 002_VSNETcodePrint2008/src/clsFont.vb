''' <summary>
''' Holds one font setting as plain fields behind read-write properties, with no validation or
''' conversion. The parameterized constructor and Add assign the same twelve values, so an empty
''' instance filled by Add matches one built in a single call. Add can also overwrite an existing
''' instance wholesale. clsFonts stores these objects keyed by the upper-cased FontFor.
''' </summary>
Friend Class clsFont
    ''' <summary>
    ''' clsFonts upper-cases this text into its key when the font is added. Changing the text later
    ''' does not move the entry in that dictionary.
    ''' </summary>
    Private m_FontFor As String
    Private m_Id As Integer
    Private m_DisplayName As String
    Private m_Name As String
    Private m_Size As Integer
    ''' <summary>
    ''' Colours are kept as strings exactly as given; nothing here parses or checks them.
    ''' </summary>
    Private m_Foreground As String
    Private m_Background As String
    Private m_Bold As Boolean
    Private m_Italic As Boolean
    Private m_Underline As Boolean
    Private m_IndividuallySet As Boolean
    Private m_ASPNETFont As Boolean
    Private g_enUS As New System.Globalization.CultureInfo("en-US")

    ''' <summary>
    ''' Leaves every field at its default (Nothing, 0 or False) until Add or the setters fill it.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Overwrites all twelve fields at once, including FontFor. On an instance already held by
    ''' clsFonts, the stored key keeps the old FontFor.
    ''' </summary>
    Friend Sub Add(ByVal FontFor As String, ByVal Id As Integer, ByVal DisplayName As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontForeground As String, ByVal FontBackground As String, ByVal FontBold As Boolean, ByVal FontItalic As Boolean, ByVal FontUnderline As Boolean, ByVal IndividuallySet As Boolean, ByVal ASPNETFont As Boolean)
        m_FontFor = FontFor
        m_Id = Id
        m_DisplayName = DisplayName
        m_Name = FontName
        m_Size = FontSize
        m_Foreground = FontForeground
        m_Background = FontBackground
        m_Bold = FontBold
        m_Italic = FontItalic
        m_Underline = FontUnderline
        m_IndividuallySet = IndividuallySet
        m_ASPNETFont = ASPNETFont
    End Sub

    ''' <summary>
    ''' Makes the same assignments as Add, at construction time; the clsFonts overload of Add that
    ''' takes separate values builds its font through this constructor.
    ''' </summary>
    Friend Sub New(ByVal FontFor As String, ByVal Id As Integer, ByVal DisplayName As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontForeground As String, ByVal FontBackground As String, ByVal FontBold As Boolean, ByVal FontItalic As Boolean, ByVal FontUnderline As Boolean, ByVal IndividuallySet As Boolean, ByVal ASPNETFont As Boolean)
        MyBase.New()

        m_FontFor = FontFor
        m_Id = Id
        m_DisplayName = DisplayName
        m_Name = FontName
        m_Size = FontSize
        m_Foreground = FontForeground
        m_Background = FontBackground
        m_Bold = FontBold
        m_Italic = FontItalic
        m_Underline = FontUnderline
        m_IndividuallySet = IndividuallySet
        m_ASPNETFont = ASPNETFont

    End Sub
    Friend Property FontFor() As String
        Get
            Return (m_FontFor)
        End Get

        Set(ByVal Value As String)
            ' Setting this does not rekey the font in a clsFonts that already holds it. Remove it
            ' there before the change, because Remove(Font) looks the font up by its current
            ' FontFor.
            m_FontFor = Value
        End Set
    End Property

    Friend Property ID() As Integer
        Get
            Return (m_Id)
        End Get

        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property

    Friend Property DisplayName() As String
        Get
            Return (m_DisplayName)
        End Get

        Set(ByVal Value As String)
            m_DisplayName = Value
        End Set
    End Property

    Friend Property Name() As String
        Get
            Return (m_Name)
        End Get

        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' A whole number; no range is enforced here.
    ''' </summary>
    Friend Property Size() As Integer
        Get
            Return (m_Size)
        End Get

        Set(ByVal Value As Integer)
            m_Size = Value
        End Set
    End Property

    Friend Property Foreground() As String
        Get
            Return (m_Foreground)
        End Get

        Set(ByVal Value As String)
            m_Foreground = Value
        End Set
    End Property

    Friend Property Background() As String
        Get
            Return (m_Background)
        End Get

        Set(ByVal Value As String)
            m_Background = Value
        End Set
    End Property

    Friend Property Bold() As Boolean
        Get
            Return (m_Bold)
        End Get

        Set(ByVal Value As Boolean)
            m_Bold = Value
        End Set
    End Property

    Friend Property Italic() As Boolean
        Get
            Return (m_Italic)
        End Get

        Set(ByVal Value As Boolean)
            m_Italic = Value
        End Set
    End Property

    Friend Property Underline() As Boolean
        Get
            Return (m_Underline)
        End Get

        Set(ByVal Value As Boolean)
            m_Underline = Value
        End Set
    End Property

    Friend Property IndividuallySet() As Boolean
        Get
            Return (m_IndividuallySet)
        End Get

        Set(ByVal Value As Boolean)
            m_IndividuallySet = Value
        End Set
    End Property

    Friend Property ASPNETFont() As Boolean
        Get
            Return (m_ASPNETFont)
        End Get

        Set(ByVal Value As Boolean)
            m_ASPNETFont = Value
        End Set
    End Property


End Class
