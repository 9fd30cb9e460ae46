''' <summary>
''' Series D (fractions): renritu31 … renritu37 draw a system of type 1 … 7.
''' </summary>
Public Class Form41
    Inherits Renritu

    Public Sub renritu31()
        sakusei(4, 1)
    End Sub

    Public Sub renritu32()
        sakusei(4, 2)
    End Sub

    Public Sub renritu33()
        sakusei(4, 3)
    End Sub

    Public Sub renritu34()
        sakusei(4, 4)
    End Sub

    Public Sub renritu35()
        sakusei(4, 5)
    End Sub

    Public Sub renritu36()
        sakusei(4, 6)
    End Sub

    Public Sub renritu37()
        sakusei(4, 7)
    End Sub
End Class
