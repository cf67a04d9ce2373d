Partial Public Class DataClass

End Class
