''' <summary>
''' Series C (brackets): renritu21 … renritu27 draw a system of type 1 … 7.
''' </summary>
Public Class Form31
    Inherits Renritu

    Public Sub renritu21()
        sakusei(3, 1)
    End Sub

    Public Sub renritu22()
        sakusei(3, 2)
    End Sub

    Public Sub renritu23()
        sakusei(3, 3)
    End Sub

    Public Sub renritu24()
        sakusei(3, 4)
    End Sub

    Public Sub renritu25()
        sakusei(3, 5)
    End Sub

    Public Sub renritu26()
        sakusei(3, 6)
    End Sub

    Public Sub renritu27()
        sakusei(3, 7)
    End Sub
End Class
