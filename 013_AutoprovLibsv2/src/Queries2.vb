Partial Public Class Queries2

End Class
