''' <summary>
''' Page numbering of a header or footer. OutputProject passes it as the index canvas's column count,
''' which is 2 like every other index canvas.
''' </summary>
Friend Enum eHeaderFooterPageNumbering As Integer
    HFPN_ePageNo = 2
End Enum
