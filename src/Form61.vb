''' <summary>
''' Series F (mixed): renritu51 … renritu57 draw a system of type 1 … 7.
''' </summary>
Public Class Form61
    Inherits Renritu

    Public Sub renritu51()
        sakusei(6, 1)
    End Sub

    Public Sub renritu52()
        sakusei(6, 2)
    End Sub

    Public Sub renritu53()
        sakusei(6, 3)
    End Sub

    Public Sub renritu54()
        sakusei(6, 4)
    End Sub

    Public Sub renritu55()
        sakusei(6, 5)
    End Sub

    Public Sub renritu56()
        sakusei(6, 6)
    End Sub

    Public Sub renritu57()
        sakusei(6, 7)
    End Sub
End Class
