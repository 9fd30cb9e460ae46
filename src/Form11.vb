''' <summary>
''' Series A (whole numbers): renritu01 … renritu07 draw a system of type 1 … 7.
''' </summary>
Public Class Form11
    Inherits Renritu

    Public Sub renritu01()
        sakusei(1, 1)
    End Sub

    Public Sub renritu02()
        sakusei(1, 2)
    End Sub

    Public Sub renritu03()
        sakusei(1, 3)
    End Sub

    Public Sub renritu04()
        sakusei(1, 4)
    End Sub

    Public Sub renritu05()
        sakusei(1, 5)
    End Sub

    Public Sub renritu06()
        sakusei(1, 6)
    End Sub

    Public Sub renritu07()
        sakusei(1, 7)
    End Sub
End Class
