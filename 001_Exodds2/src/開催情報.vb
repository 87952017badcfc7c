''' <summary>
''' Exodds2 keeps no meeting list, so KS stays empty and KsSum 0: the 17:30 rule of pWak.Kakutei
''' stays off here.
''' </summary>
Module 開催情報

    Public Structure RACE_INFO
        Dim Date8 As String
    End Structure
    Public KS() As RACE_INFO
    Public KsSum As Integer

End Module
