' Plain record for one connection-stack entry: the keyword that opened, continued or ended a
' construct, with its page, column and position fields.
Option Compare Text
Option Explicit On       ' Force explicit variable declaration

Class clsConnection
    Public Keyword As String
    ''' <summary>
    ''' Each push in the analyser sets exactly one of these three flags, and PushKeyword reads them
    ''' on the top entry to decide whether to pop it.
    ''' </summary>
    Public isStartKeyword As Boolean
    Public isMiddleKeyword As Boolean
    Public isEndKeyword As Boolean
    Public xPos As Double
    Public xPosAdjustment As Double
    Public yStart As Double
    Public yPos As Double
    Public Continued As Boolean
    Public Linenumber As Integer

    Public Page As Integer
    Public Column As Integer
    Public Indentation As Integer

    Public Dead As Boolean              'True if closed
    Public PairMarker As Integer
End Class
