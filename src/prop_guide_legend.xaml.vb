Partial Public Class prop_guide_legend
End Class
