''' <summary>
''' The generator behind Form11 … Form61. It is a Form only so that the selection forms can reach
''' each generator through its default instance; it is never shown. sakusei draws one system of two
''' linear equations in x and y with a whole-number solution and leaves it in dai1, dai2, kota1 and
''' kota2, written in the markup that gyou2 draws.
''' </summary>
Public Class Renritu
    Inherits System.Windows.Forms.Form

    Public dai1, dai2, kota1, kota2 As String
    Dim rnd As New Random

    ''' <summary>
    ''' kei is the series, 1 to 6 (A to F), and picks the notation; nan is the type, 1 to 7, and
    ''' picks how the solution and the coefficients are drawn.
    ''' </summary>
    Protected Sub sakusei(ByVal kei As Integer, ByVal nan As Integer)
        Dim p, q, a1, b1, a2, b2, k1, k2 As Integer

        If nan <= 4 Then
            p = rnd.Next(1, 10)
            q = rnd.Next(1, 10)
        Else
            p = hizero(9)
            q = hizero(9)
        End If

        ' Drawn again until the two equations are independent, so the solution is the only one.
        Do
            Select Case nan
                Case 1
                    ' The same x coefficient in both: subtracting the equations loses x.
                    a1 = rnd.Next(1, 6)
                    a2 = a1
                    b1 = rnd.Next(1, 7)
                    Do
                        b2 = rnd.Next(1, 7)
                    Loop While b2 = b1
                Case 2
                    ' Opposite y coefficients: adding the equations loses y.
                    a1 = rnd.Next(1, 6)
                    a2 = rnd.Next(1, 6)
                    b1 = rnd.Next(1, 7)
                    b2 = -b1
                Case 3, 5
                    ' One equation is multiplied by 2 or 3 to lose x.
                    a1 = rnd.Next(1, 5)
                    a2 = a1 * rnd.Next(2, 4)
                    b1 = hizero(6)
                    b2 = hizero(6)
                Case 4, 6
                    ' Both equations have to be multiplied.
                    a1 = rnd.Next(2, 8)
                    a2 = rnd.Next(2, 8)
                    b1 = rnd.Next(2, 8) * fugou()
                    b2 = rnd.Next(2, 8) * fugou()
                Case Else
                    a1 = hizero(9)
                    a2 = hizero(9)
                    b1 = hizero(9)
                    b2 = hizero(9)
            End Select
        Loop While a1 * b2 - a2 * b1 = 0

        ' Series F writes each equation in another of the notations B to E.
        k1 = kei
        k2 = kei
        If kei = 6 Then
            k1 = rnd.Next(2, 6)
            Do
                k2 = rnd.Next(2, 6)
            Loop While k2 = k1
        End If

        dai1 = shiki(k1, a1, b1, a1 * p + b1 * q)
        dai2 = shiki(k2, a2, b2, a2 * p + b2 * q)
        kota1 = "x=" & p
        kota2 = "y=" & q
    End Sub

    ''' <summary>
    ''' Writes a·x + b·y = c in the notation of series kei (1 to 5).
    ''' </summary>
    Private Function shiki(ByVal kei As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As String
        Dim d As Integer = 1
        Dim v As Integer

        Select Case kei
            Case 2
                ' The x term alone on the left; a constant 0 is left out.
                If c = 0 Then
                    Return kou(a, 1, "x", True) & "=" & kou(-b, 1, "y", True)
                End If
                Return kou(a, 1, "x", True) & "=" & kou(c, 1, "", True) & kou(-b, 1, "y", False)
            Case 3
                ' a·x becomes a(x+v), and the constant takes a·v.
                v = rnd.Next(1, 6) * fugou()
                Return kou(a, 1, "(x" & kou(v, 1, "", False) & ")", True) & kou(b, 1, "y", False) & "=" & kou(c + a * v, 1, "", True)
            Case 4
                ' All three are divided by one d, drawn again while that leaves no fraction.
                Do
                    d = New Integer() {2, 3, 4, 6}(rnd.Next(4))
                Loop While a Mod d = 0 And b Mod d = 0 And c Mod d = 0
            Case 5
                d = 10
        End Select
        Return kou(a, d, "x", True) & kou(b, d, "y", False) & "=" & kou(c, d, "", True)
    End Function

    ''' <summary>
    ''' Writes one term n/d followed by moji: d = 10 gives a decimal, any other d a reduced fraction
    ''' "#n/d#" or, when it reduces to a whole number, that number. The sign stands in front, and a
    ''' leading plus is left out; a 1 before a letter or a bracket is left out.
    ''' </summary>
    Private Function kou(ByVal n As Integer, ByVal d As Integer, ByVal moji As String, ByVal sento As Boolean) As String
        Dim su As String
        Dim w As Integer = Math.Abs(n)

        If d = 10 Then
            su = (w / 10D).ToString(Globalization.CultureInfo.InvariantCulture)
        Else
            Dim m As Integer = d
            Dim r As Integer = w
            Do While r <> 0
                Dim t As Integer = m Mod r
                m = r
                r = t
            Loop
            ' m is now the greatest common divisor of w and d.
            If d = m Then
                su = CStr(w \ m)
            Else
                su = "#" & w \ m & "/" & d \ m & "#"
            End If
        End If
        If moji <> "" And su = "1" Then
            su = ""
        End If

        If n < 0 Then
            Return "-" & su & moji
        ElseIf sento Then
            Return su & moji
        End If
        Return "+" & su & moji
    End Function

    ''' <summary>
    ''' A whole number from -haba to haba, never 0.
    ''' </summary>
    Private Function hizero(ByVal haba As Integer) As Integer
        Return rnd.Next(1, haba + 1) * fugou()
    End Function

    Private Function fugou() As Integer
        Return If(rnd.Next(2) = 0, 1, -1)
    End Function
End Class
