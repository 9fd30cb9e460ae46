''' <summary>
''' What the tests read back from the program's output: equations in gyou2's markup and ink on a
''' page.
''' </summary>
Module Hojo
    ''' <summary>
    ''' Reads one equation in gyou2's markup (whole numbers, decimals, #n/d# fractions, a(x+v)
    ''' brackets, terms on either side) into {a, b, c} of a·x + b·y = c. Markup it does not know
    ''' fails the test.
    ''' </summary>
    Function keisu(ByVal shiki As String) As Double()
        Dim k(2) As Double
        Dim ryo As String() = shiki.Split("="c)
        Assert.Equal(2, ryo.Length)
        For s As Integer = 0 To 1
            Dim yomi As Integer = 0
            For Each t As Match In Regex.Matches(ryo(s), "([+-]?)(?:#(\d+)/(\d+)#|(\d+(?:\.\d+)?))?(x|y|\(x([+-]\d+)\))?")
                If t.Length = 0 Then Continue For
                Assert.True(t.Groups(2).Success Or t.Groups(4).Success Or t.Groups(5).Success, shiki)
                yomi += t.Length
                Dim v As Double = 1
                If t.Groups(2).Success Then v = CDbl(t.Groups(2).Value) / CDbl(t.Groups(3).Value)
                If t.Groups(4).Success Then v = Double.Parse(t.Groups(4).Value, CultureInfo.InvariantCulture)
                If t.Groups(1).Value = "-" Then v = -v
                ' Everything is moved to the left, the constant to the right.
                If s = 1 Then v = -v
                Select Case t.Groups(5).Value
                    Case "x"
                        k(0) += v
                    Case "y"
                        k(1) += v
                    Case ""
                        k(2) -= v
                    Case Else
                        k(0) += v
                        k(2) -= v * CInt(t.Groups(6).Value)
                End Select
            Next
            Assert.True(yomi = ryo(s).Length, shiki)
        Next
        Return k
    End Function

    ''' <summary>
    ''' Asserts that the answers kota1 ("x=p") and kota2 ("y=q") solve both equations.
    ''' </summary>
    Sub tokeru(ByVal dai1 As String, ByVal dai2 As String, ByVal kota1 As String, ByVal kota2 As String)
        Assert.StartsWith("x=", kota1)
        Assert.StartsWith("y=", kota2)
        Dim x As Integer = CInt(kota1.Substring(2))
        Dim y As Integer = CInt(kota2.Substring(2))
        For Each d As String In {dai1, dai2}
            Dim k As Double() = keisu(d)
            Assert.True(Math.Abs(k(0) * x + k(1) * y - k(2)) < 0.000000001, d & " " & kota1 & " " & kota2)
        Next
    End Sub

    ''' <summary>
    ''' The notation of one equation: "B" the x term alone on the left, "C" brackets, "D" a
    ''' fraction, "E" a decimal point, "A" none of these.
    ''' </summary>
    Function hyoki(ByVal shiki As String) As String
        If Regex.IsMatch(shiki, "^-?\d*x=") Then Return "B"
        If shiki.Contains("(") Then Return "C"
        If shiki.Contains("#") Then Return "D"
        If shiki.Contains(".") Then Return "E"
        Return "A"
    End Function

    ''' <summary>
    ''' Counts the pixels of bmp inside r that are not white.
    ''' </summary>
    Function sumi(ByVal bmp As Bitmap, ByVal r As Rectangle) As Integer
        Dim bd As BitmapData = bmp.LockBits(r, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim px((bd.Stride \ 4) * (r.Height - 1) + r.Width - 1) As Integer
        Marshal.Copy(bd.Scan0, px, 0, px.Length)
        bmp.UnlockBits(bd)
        Dim n As Integer = 0
        For i As Integer = 0 To px.Length - 1
            If (px(i) And &HFFFFFF) <> &HFFFFFF And i Mod (bd.Stride \ 4) < r.Width Then n += 1
        Next
        Return n
    End Function

    ''' <summary>
    ''' The 20 cells of a sheet, where Insatu copies problem or answer n (width w).
    ''' </summary>
    Function masu(ByVal n As Integer, ByVal w As Integer) As Rectangle
        Return New Rectangle(40 + ((n - 1) \ 10) * 640, 140 + ((n - 1) Mod 10) * 178, w, 170)
    End Function
End Module
