''' <summary>
''' Series B (terms moved): renritu11 … renritu17 draw a system of type 1 … 7.
''' </summary>
Public Class Form21
    Inherits Renritu

    Public Sub renritu11()
        sakusei(2, 1)
    End Sub

    Public Sub renritu12()
        sakusei(2, 2)
    End Sub

    Public Sub renritu13()
        sakusei(2, 3)
    End Sub

    Public Sub renritu14()
        sakusei(2, 4)
    End Sub

    Public Sub renritu15()
        sakusei(2, 5)
    End Sub

    Public Sub renritu16()
        sakusei(2, 6)
    End Sub

    Public Sub renritu17()
        sakusei(2, 7)
    End Sub
End Class
