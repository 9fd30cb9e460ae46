''' <summary>
''' Form15 and the parts it joins: Form11 (series A), Form16 and Form17, through the default
''' instances the program itself uses.
''' </summary>
Public Class SeriesATests
    ''' <summary>
    ''' f is read from My.MyProject.Forms for each new test object, so a Form15 closed by an earlier
    ''' test is replaced by a fresh default instance, while slot texts and radio buttons set by a
    ''' test stay on the same instance.
    ''' </summary>
    Private ReadOnly f As Form15 = My.MyProject.Forms.Form15

    Public Sub New()
        ' xUnit builds a new SeriesATests for each test, so f is shown before every test reads its
        ' controls.
        f.Show()
    End Sub

    Private Function waku(ByVal n As Integer) As ComboBox
        ' Find searches nested containers too; indexing (0) throws if no ComboBox of that number
        ' exists.
        Return f.Controls.Find("ComboBox" & n, True)(0)
    End Function

    <Fact>
    Public Sub KensakuDrawsTypes1And2AndNothingForOtherCodes()
        ' The draws are random, so each type rule is checked over 30 systems: A1 gives equal x
        ' coefficients (index 0), and A2 gives opposite y coefficients (index 1).
        For kai As Integer = 1 To 30
            Dim r1 As String() = f.kensaku("A1")
            Assert.Equal(keisu(r1(0))(0), keisu(r1(1))(0))
            Dim r2 As String() = f.kensaku("A2")
            Assert.Equal(-keisu(r2(0))(1), keisu(r2(1))(1))
        Next
        ' A code from another series yields four empty strings and Nothing as its fifth element.
        Assert.Equal({"", "", "", "", Nothing}, f.kensaku("B1"))
    End Sub

    <Fact>
    Public Sub Mon1FillsTheSlotsAndLeavesAnEmptySlotEmpty()
        For n As Integer = 1 To 20
            ' Codes cycle through A1 to A7, so slot 1 gets A1, slot 2 gets A2, and slot 9, cleared
            ' below, would have had A2.
            waku(n).Text = "A" & ((n - 1) Mod 7 + 1)
        Next
        waku(9).Text = ""
        ' With an empty slot the duplicate check once looped for ever, so mon1 runs apart.
        Dim t As New Thread(AddressOf f.mon1) With {.IsBackground = True}
        t.Start()
        ' The thread is a background one, so a mon1 that never returns does not keep the test run
        ' alive after the 60-second wait fails.
        Assert.True(t.Join(60000), "mon1 did not return")

        For n As Integer = 1 To 20
            If n = 9 Then
                Assert.Equal({"", "", "", ""}, {f.mondai(9), f.mondai(39), f.monkotas(9), f.monkotas(39)})
            Else
                ' Slot n keeps its two equations in mondai(n) and mondai(n + 30), and their
                ' answers in monkotas(n) and monkotas(n + 30).
                tokeru(f.mondai(n), f.mondai(n + 30), f.monkotas(n), f.monkotas(n + 30))
            End If
        Next
        ' Slot 1 holds A1 (equal x coefficients), slot 2 A2 (opposite y coefficients).
        Assert.Equal(keisu(f.mondai(1))(0), keisu(f.mondai(31))(0))
        Assert.Equal(-keisu(f.mondai(2))(1), keisu(f.mondai(32))(1))
    End Sub

    <Fact>
    Public Sub EachSelectorButtonFillsItsFourSlots()
        Dim sentaku As ComboBox() = {f.ComboBox31, f.ComboBox32, f.ComboBox33, f.ComboBox34, f.ComboBox39}
        Dim botan As Button() = {f.Button2, f.Button3, f.Button4, f.Button5, f.Button10}
        For i As Integer = 0 To 4
            ' Selector i is set to A(7 − i). Slot n is then expected to hold A(7 − (n − 1) \ 4):
            ' slots 1–4 get A7 from Button2, and slots 17–20 get A3 from Button10.
            sentaku(i).Text = "A" & (7 - i)
            botan(i).PerformClick()
        Next
        For n As Integer = 1 To 20
            Assert.Equal("A" & (7 - (n - 1) \ 4), waku(n).Text)
        Next
    End Sub

    ''' <summary>
    ''' Runs shigoto in a new temporary folder that holds datar11, as the folder the program was
    ''' started from.
    ''' </summary>
    Private Sub datar11(ByVal shigoto As Action(Of String))
        ' The working directory is restored and the temporary tree deleted in Finally, even when
        ' shigoto fails an assertion.
        Dim moto As String = Environment.CurrentDirectory
        Dim tmp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(tmp, "datar11"))
        Environment.CurrentDirectory = tmp
        Try
            shigoto(tmp)
        Finally
            Environment.CurrentDirectory = moto
            Directory.Delete(tmp, True)
        End Try
    End Sub

    <Fact>
    Public Sub SavedPicksLoadBack()
        datar11(Sub(tmp)
                    Dim kumi As String = ""
                    For n As Integer = 1 To 20
                        ' Slot n gets A(n Mod 7 + 1), so slot 7 holds A1 and slot 20 holds A7. The
                        ' saved file must be the twenty codes, each followed by a comma.
                        waku(n).Text = "A" & (n Mod 7 + 1)
                        kumi &= waku(n).Text & ","
                    Next
                    f.ComboBox37.Text = "kumi1"
                    f.Button8.PerformClick()
                    Assert.Equal(kumi, File.ReadAllText(Path.Combine(tmp, "datar11", "kumi1"), Text.Encoding.GetEncoding("shift_jis")))

                    For n As Integer = 1 To 20
                        ' Every slot is overwritten with A1, so only the load can bring back the
                        ' saved codes.
                        waku(n).Text = "A1"
                    Next
                    f.ComboBox38.Text = "kumi1"
                    f.Button9.PerformClick()
                    For n As Integer = 1 To 20
                        Assert.Equal("A" & (n Mod 7 + 1), waku(n).Text)
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub MouseMoveListsTheSavedFiles()
        datar11(Sub(tmp)
                    For Each namae As String In {"kumi1", "kumi2"}
                        f.ComboBox37.Text = namae
                        f.Button8.PerformClick()
                    Next
                    ' OnMouseMove is protected and is reached through reflection. Both save and
                    ' load lists must then name the two files, compared sorted since no order is
                    ' relied on.
                    GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ComboBox37, {New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0)})
                    For Each c As ComboBox In {f.ComboBox37, f.ComboBox38}
                        Assert.Equal({"kumi1", "kumi2"}, c.Items.Cast(Of String)().OrderBy(Function(s) s))
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheFormClosesItsSheets()
        f.Button1.PerformClick()
        Dim shiito As Form() = {My.MyProject.Forms.Form16, My.MyProject.Forms.Form17}
        ' Closing f must dispose both sheets opened by Button1.
        f.Close()
        Assert.True(shiito(0).IsDisposed, "Form16")
        Assert.True(shiito(1).IsDisposed, "Form17")
    End Sub

    <Fact>
    Public Sub PrintingShowsBothSheetsAndPrintsAPage()
        ' RadioButton2 clears RadioButton1, so the sheets open without 太字, and hoso counts their
        ' ink.
        f.RadioButton2.Checked = True
        f.Button1.PerformClick()
        Dim mon As Bitmap = My.MyProject.Forms.Form16.PictureBox1.Image
        Dim kot As Bitmap = My.MyProject.Forms.Form17.PictureBox1.Image
        For n As Integer = 1 To 20
            Assert.True(sumi(mon, masu(n, 600)) > 0, "problem " & n)
            Assert.True(sumi(kot, masu(n, 230)) > 0, "answer " & n)
        Next
        Dim hoso As Integer = sumi(mon, New Rectangle(0, 0, 1300, 1935))

        ' The same problems again in 太字, reopened as Button1 does but without drawing new ones.
        f.RadioButton1.Checked = True
        My.MyProject.Forms.Form16.Close()
        ' The closed Form16 is disposed, so Show builds a new one that reads RadioButton1 again
        ' and redraws the same mondai.
        My.MyProject.Forms.Form16.Show()
        Dim futo As Integer = sumi(My.MyProject.Forms.Form16.PictureBox1.Image, New Rectangle(0, 0, 1300, 1935))
        ' 太字 adds a second copy one pixel to the right, so the ink must grow by more than 10%.
        Assert.True(futo > hoso * 1.1, futo & " " & hoso)

        ' Mono's PreviewPrintController still wants a printer (.ci/run sets one up); without it
        ' 印刷 would wait on its MessageBox.
        Dim c As New PreviewPrintController
        Assert.True(My.MyProject.Forms.Form17.PrintDocument1.PrinterSettings.IsValid, "no printer")
        My.MyProject.Forms.Form17.PrintDocument1.PrintController = c
        My.MyProject.Forms.Form17.Button1.PerformClick()
        ' Exactly one preview page is expected.
        Assert.Single(c.GetPreviewPageInfo())
    End Sub

    ''' <summary>
    ''' "z" is a lowercase letter like "y": the text after it lands at the same place.
    ''' </summary>
    <Fact>
    Public Sub ZIsSetLikeTheOtherLetters()
        For Each gyou As String In {"gyou2", "gyou23"}
            Dim img As Bitmap = If(gyou = "gyou2", f.img, f.img3)
            Dim migi As New List(Of Integer)
            For Each st As String In {"2y=1", "2z=1"}
                Using gi As Graphics = Graphics.FromImage(img)
                    gi.Clear(Color.White)
                End Using
                CallByName(f, gyou, CallType.Method, 0, 0, st, 8)
                Dim x As Integer = img.Width - 1
                ' The scan moves left from the last column until one holds ink, so x is the
                ' rightmost inked column.
                Do While sumi(img, New Rectangle(x, 0, 1, 100)) = 0
                    x -= 1
                Loop
                migi.Add(x)
            Next
            Assert.Equal(migi(0), migi(1))
        Next
    End Sub
End Class
