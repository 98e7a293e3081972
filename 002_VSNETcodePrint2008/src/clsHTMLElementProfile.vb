''' <summary>
''' Layout settings for one markup element. They are stored under ElementName in
''' clsHTMLElementProfiles.
''' </summary>
Friend Class clsHTMLElementProfile
    ''' <summary>
    ''' Holds the lookup key as given; nothing here trims it, changes its case or rejects Nothing or
    ''' empty text.
    ''' </summary>
    Private m_ElementName As String
    ''' <summary>
    ''' The four integer settings are set only by the constructor or their setters; nothing here
    ''' bounds them or ties them to each other, so negative values are kept.
    ''' </summary>
    Private m_Before As Integer
    Private m_InsideStart As Integer
    Private m_InsideEnd As Integer
    Private m_After As Integer
    Private m_Indent As Boolean
    Private m_Format As Boolean


    ''' <summary>
    ''' Every field keeps its language default: ElementName is Nothing, the integers are 0, and
    ''' Indent and Format are False, so the profile has no key until ElementName is set.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' All values are stored unchanged; no ranges are enforced here.
    ''' </summary>
    Friend Sub New(ByVal ElementName As String, ByVal Before As Integer, ByVal InsideStart As Integer, ByVal InsideEnd As Integer, ByVal After As Integer, ByVal Indent As Boolean, ByVal Format As Boolean)
        MyBase.New()

        m_ElementName = ElementName
        m_Before = Before
        m_InsideStart = InsideStart
        m_InsideEnd = InsideEnd
        m_After = After
        m_Indent = Indent
        m_Format = Format
    End Sub

    ''' <summary>
    ''' Renaming a profile already held in clsHTMLElementProfiles does not move it to a new key.
    ''' </summary>
    Friend Property ElementName() As String
        Get
            Return (m_ElementName)
        End Get

        Set(ByVal Value As String)
            m_ElementName = Value
        End Set
    End Property
    ''' <summary>
    ''' Like every setter below, this stores the value unchecked and raises no notice, so any holder
    ''' of this instance sees the change on its next read.
    ''' </summary>
    Friend Property Before() As Integer
        Get
            Return (m_Before)
        End Get
        Set(ByVal Value As Integer)
            m_Before = Value
        End Set
    End Property
    Friend Property InsideStart() As Integer
        Get
            Return (m_InsideStart)
        End Get
        Set(ByVal Value As Integer)
            m_InsideStart = Value
        End Set
    End Property
    Friend Property InsideEnd() As Integer
        Get
            Return (m_InsideEnd)
        End Get
        Set(ByVal Value As Integer)
            m_InsideEnd = Value
        End Set
    End Property
    Friend Property After() As Integer
        Get
            Return (m_After)
        End Get
        Set(ByVal Value As Integer)
            m_After = Value
        End Set
    End Property
    ''' <summary>
    ''' Indent and Format are independent flags; setting one never alters the other.
    ''' </summary>
    Friend Property Indent() As Boolean
        Get
            Return (m_Indent)
        End Get
        Set(ByVal Value As Boolean)
            m_Indent = Value
        End Set
    End Property
    Friend Property Format() As Boolean
        Get
            Return (m_Format)
        End Get
        Set(ByVal Value As Boolean)
            m_Format = Value
        End Set
    End Property
End Class
