Partial Public Class rptSK0407
End Class
