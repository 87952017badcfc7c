Option Compare Text

''' <summary>
''' The readers of the race on show: the odds viewer loads them, and オッズ人気 and the PAT export
''' read them.
''' </summary>
Module オッズ読込

    Public Den As New pDen
    Public Wak As New pWak
    Public Uma As New pUma
    Public Wide As New pWide
    Public Tan2 As New pTan2
    Public Fuk As New pFuk3
    Public Tan3 As New pTan3
    Public Sei As New pSei

End Module
