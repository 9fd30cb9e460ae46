''' <summary>
''' Series E (decimals): renritu41 … renritu47 draw a system of type 1 … 7.
''' </summary>
Public Class Form51
    Inherits Renritu

    Public Sub renritu41()
        sakusei(5, 1)
    End Sub

    Public Sub renritu42()
        sakusei(5, 2)
    End Sub

    Public Sub renritu43()
        sakusei(5, 3)
    End Sub

    Public Sub renritu44()
        sakusei(5, 4)
    End Sub

    Public Sub renritu45()
        sakusei(5, 5)
    End Sub

    Public Sub renritu46()
        sakusei(5, 6)
    End Sub

    Public Sub renritu47()
        sakusei(5, 7)
    End Sub
End Class
