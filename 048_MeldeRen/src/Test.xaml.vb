Partial Public Class Test

End Class
