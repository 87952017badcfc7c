Option Compare Text

' The page parsers of the odds fetch (パドック holds one of each).
Public Class getTan
End Class
Public Class getWak
End Class
Public Class getUma
End Class
Public Class getWide
End Class
Public Class getTan2
End Class
Public Class getFuk3
End Class
Public Class getTan3
End Class
Public Class getSei
End Class
