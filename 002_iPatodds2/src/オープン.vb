Option Compare Text

Module オープン

    ''' <summary>
    ''' True once the licence is registered: set at start from Pat_Number_Check and by frmSET.
    ''' </summary>
    Public PsCheck As Boolean

    ''' <summary>
    ''' The per-race licence gate. A race is open only while the licence is registered; a closed
    ''' race shows "×" and its details, odds and results are not fetched.
    ''' </summary>
    Public Function KeyCheck(ByVal race As Integer) As Boolean
        Return PsCheck
    End Function

End Module
