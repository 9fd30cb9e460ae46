''' <summary>
''' The start, and the six selection forms with the parts they join: the generators of series
''' A–F and their sheets.
''' </summary>
Public Class AllSeriesTests
    Private Shared Function waku(ByVal f As Form, ByVal n As Integer) As ComboBox
        Return f.Controls.Find("ComboBox" & n, True)(0)
    End Function

    ''' <summary>
    ''' Runs Module1.Main with args and returns the name of the form it showed, closed from its own
    ''' Shown event so that Main returns. Each selection form starts anew, so that it is shown.
    ''' </summary>
    Private Shared Function hajime(ByVal args As String()) As String
        Dim mieta As String = ""
        Dim shimau As EventHandler = Sub(s, e)
                                         mieta = s.Name
                                         s.Close()
                                     End Sub
        With My.MyProject.Forms
            For Each f As Form In {.Form15, .Form25, .Form35, .Form45, .Form55, .Form65}
                f.Dispose()
            Next
            Dim kata As Form() = {.Form15, .Form25, .Form35, .Form45, .Form55, .Form65}
            For Each f As Form In kata
                AddHandler f.Shown, shimau
            Next
            Module1.Main(args)
            For Each f As Form In kata
                RemoveHandler f.Shown, shimau
            Next
        End With
        Return mieta
    End Function

    <Fact>
    Public Sub StartRunsTheFormItsArgumentNames()
        Assert.Equal("Form25", hajime({"25"}))
        Assert.Equal("Form65", hajime({}))
    End Sub

    <Fact>
    Public Sub KensakuSolvesEveryCodeInItsSeriesNotation()
        Dim yotei As New List(Of String)
        With My.MyProject.Forms
            For Each f As Object In {.Form15, .Form25, .Form35, .Form45, .Form55, .Form65}
                ' Each form offers the series of the one before it and one more, seven codes a series.
                For nan As Integer = 1 To 7
                    yotei.Add("ABCDEF"(yotei.Count \ 7) & nan)
                Next
                f.Show()
                Dim mado As String() = waku(f, 1).Items.Cast(Of String)().ToArray()
                Assert.Equal(yotei.OrderBy(Function(c) c), mado.OrderBy(Function(c) c))
                For kai As Integer = 1 To 20
                    For Each c As String In mado
                        Dim kei As String = c.Substring(0, 1)
                        Dim r As String() = f.kensaku(c)
                        tokeru(r(0), r(1), r(2), r(3))
                        Dim k1 As Double() = keisu(r(0))
                        Dim k2 As Double() = keisu(r(1))
                        Assert.NotEqual(0.0, k1(0) * k2(1) - k2(0) * k1(1))
                        Dim h1 As String = hyoki(r(0))
                        Dim h2 As String = hyoki(r(1))
                        If kei = "F" Then
                            Assert.NotEqual(h1, h2)
                            Assert.Contains(h1, "BCDE")
                            Assert.Contains(h2, "BCDE")
                        Else
                            Assert.Equal({kei, kei}, {h1, h2})
                        End If
                    Next
                Next
            Next
        End With
    End Sub

    <Fact>
    Public Sub Mon1OfEveryFormLeavesAnEmptySlotEmptyAndDrawsNoPairTwice()
        With My.MyProject.Forms
            For Each f As Object In {.Form25, .Form35, .Form45, .Form55, .Form65}
                waku(f, 10).Text = ""
                ' An empty slot once made the duplicate check loop for ever, so mon1 runs apart.
                Dim t As New Thread(Sub() f.mon1()) With {.IsBackground = True}
                t.Start()
                Assert.True(t.Join(60000), f.Name & ": mon1 did not return")
                Assert.Equal({"", "", "", ""}, {f.mondai(10), f.mondai(40), f.monkotas(10), f.monkotas(40)})
                tokeru(f.mondai(11), f.mondai(41), f.monkotas(11), f.monkotas(41))
            Next
            ' Twenty A1 slots: about one run in sixty draws some pair twice, which mon1 must draw
            ' again.
            For Each f As Object In {.Form15, .Form25, .Form35, .Form45, .Form55, .Form65}
                For n As Integer = 1 To 20
                    waku(f, n).Text = "A1"
                Next
                For kai As Integer = 1 To 500
                    f.mon1()
                    Dim tsui As New HashSet(Of String)
                    For n As Integer = 1 To 20
                        Assert.True(tsui.Add(f.mondai(n) & "|" & f.mondai(n + 30)), f.Name & ": " & f.mondai(n))
                    Next
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' gyou2 and gyou23 set a whole line from xx on, the arc over a "¢…¢" group too.
    ''' </summary>
    <Fact>
    Public Sub ArcGroupIsSetFromXx()
        With My.MyProject.Forms
            For Each f As Object In {.Form15, .Form25, .Form35, .Form45, .Form55, .Form65}
                For Each gyou As String In {"gyou2", "gyou23"}
                    Dim img As Bitmap = If(gyou = "gyou2", f.img, f.img3)
                    Using gi As Graphics = Graphics.FromImage(img)
                        gi.Clear(Color.White)
                    End Using
                    CallByName(f, gyou, CallType.Method, 100, 0, "¢12¢", 8)
                    Assert.True(sumi(img, New Rectangle(0, 0, 100, 100)) = 0, f.Name & " " & gyou)
                    Assert.True(sumi(img, New Rectangle(100, 0, 100, 100)) > 0, f.Name & " " & gyou)
                Next
            Next
        End With
    End Sub

    <Fact>
    Public Sub PrintingOnForm65ShowsBothSheets()
        Dim f As Form65 = My.MyProject.Forms.Form65
        f.Show()
        For n As Integer = 1 To 20
            waku(f, n).Text = "F" & ((n - 1) Mod 7 + 1)
        Next
        f.Button1.PerformClick()
        For n As Integer = 1 To 20
            tokeru(f.mondai(n), f.mondai(n + 30), f.monkotas(n), f.monkotas(n + 30))
            Assert.True(sumi(My.MyProject.Forms.Form66.PictureBox1.Image, masu(n, 600)) > 0, "problem " & n)
            Assert.True(sumi(My.MyProject.Forms.Form67.PictureBox1.Image, masu(n, 230)) > 0, "answer " & n)
        Next
    End Sub
End Class
