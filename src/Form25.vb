Imports System.IO

''' <summary>
''' Collects twenty problem codes in slots ComboBox1 to ComboBox20, turns each code into two
''' equations and two answers through kensaku, and stores them in mondai and monkotas before
''' reopening Form26 and Form27. kensaku gets its results by first calling a generator on Form11 or
''' Form21 and then reading that form's dai1, dai2, kota1 and kota2, so each call depends on the
''' order of those two steps. Five group selectors copy one code into four slots at a time. Two
''' buttons save and load the twenty codes as one comma-separated Shift_JIS line in the datar21
''' folder, and the MouseMove handlers rebuild both file lists from that folder. gyou2 and gyou23
''' lay out a marked-up expression string on img and img3, wrapping by pixel width and half-width
''' unit count, and they share the form's fonts, pen1b and LenB.
''' </summary>
Public Class Form25
    ''' <summary>
    ''' A 1300 by 1935 px bitmap created with the form, with gc drawing on it for as long as the
    ''' form lives.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Each bitmap from here on is paired with a Graphics made from it when the form is
    ''' constructed, and the pair lasts as long as the form.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)
    ''' <summary>
    ''' gyou2 draws on img through g and never clears it, so each call draws over whatever earlier
    ''' calls left there.
    ''' </summary>
    Public img As New Bitmap(1300, 600)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' gyou23's target is only 230 px wide, so its wrap width su has to be small enough for 27*su
    ''' px to fit.
    ''' </summary>
    Public img3 As New Bitmap(230, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private img4 As New Bitmap(600, 600)
    Private g4 As Graphics = Graphics.FromImage(img4)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' In gyou2 and gyou23, fnt draws ordinary characters, roots and fraction parts, fntcc draws
    ''' lowercase letters in italic, and fntt, the 12 pt face, draws the small digits for the power
    ''' markers.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every overbar, fraction bar and arc in gyou2 and gyou23.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New Random
    ''' <summary>
    ''' mon1 uses indices 1 to 50 of mondai and monkotas.
    ''' </summary>
    Public monkota(100) As String
    ''' <summary>
    ''' The bound of 100 gives indices 0 to 100. mon1 writes 1 to 20 and 31 to 50 and does not touch
    ''' the rest.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mon1 clears only entries 1 to 20 at the start of a run. Entries 31 to 50 keep the previous
    ''' run's second equations until each slot overwrites its own entry.
    ''' </summary>
    Public mondai(120) As String
    Public monnum As Integer
    Public dai As String
    Public kota As String
    ''' <summary>
    ''' These fields belong to Form25 and are separate from the Form11 and Form21 fields of the same
    ''' names that kensaku reads. kensaku neither reads nor writes these.
    ''' </summary>
    Public dai1 As String
    Public dai2 As String
    Public zan1 As String
    Public zan2 As String
    ''' <summary>
    ''' mon1 and kensaku each declare a local za that hides this field, so their arrays never reach
    ''' it.
    ''' </summary>
    Public za(100) As String
    Public kota1 As String
    Public kota2 As String
    Public kota11 As String
    Public kota22 As String
    ''' <summary>
    ''' Returns the Shift_JIS byte count: "a" gives 1 and "あ" gives 2. gyou2 and gyou23 use it to
    ''' tell half-width from full-width characters. Characters outside Shift_JIS are encoded as '?'
    ''' and count as one byte.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up by name on each call. gyou2 and gyou23 pass one character at a
        ' time, so they compare a result of 1 or 2 against a length of 1.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' An iLength beyond the string returns the whole string; a negative iLength makes Substring
    ''' throw. sLeft follows the same rule.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Example: sRight("abcde", 2) takes Substring(5 - 2), which is "de".
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Example: sLeft("abcde", 2) is "ab", and sLeft("ab", 5) returns "ab" unchanged.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Lays out a marked-up string on img through g, starting at (xx, yy) and wrapping according to
    ''' su. Lowercase letters are drawn italic, and marker characters switch to powers, brackets,
    ''' roots, plus-minus signs and fractions in the branches below.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' t1 and t2 receive a fraction's numerator and denominator. u1 and u2 receive the body and
        ' the blank padding of an '&', '@' or '¢' group.
        Dim t1, t2 As String
        ' lh is the line pitch and lh1 the centring shift between numerator and denominator. lw is
        ' a fraction bar's length, sln1 and len1 are the start and end of a numerator overbar, and
        ' lt takes the width of each finished line.
        Dim lh, lh1, lw, sln1, len1, lt As Integer
        ' ct is the pen's offset from xx in pixels and ct1 the number of half-width units on the
        ' current line; both restart at 0 on a wrap. rt becomes 6 and klen 2 once a numerator
        ' contains '√', and plen is the overbar cut-off.
        Dim ct, ct1, klen, plen, rt, i, i1, i0, x As Integer
        ' A fresh scratch bitmap is made for each call and used only to stretch brackets.
        Dim canv As New Bitmap(50, 100)
        Dim cg As Graphics = Graphics.FromImage(canv)
        Dim u1, u2 As String
        lh = 40
        ' After this shift the main line is drawn at yy+12. Fraction numerators draw at yy-12,
        ' which is the caller's original yy, and denominators draw 23 px below that.
        yy = 12 + yy
        ct = 0
        ct1 = 0
        ' The loop bound is fixed at the starting length, but each pass drops one leading
        ' character and a marker branch consumes several at once. Those branches pad st with
        ' spaces so the later passes still have a character to remove; the padding is drawn as
        ' blank space.
        For i = 1 To st.Length
            ' Lowercase letters use the italic fntcc and are raised 4 px (yy-6+2). 'm' and 'w'
            ' advance 22 px, other letters 15 px, and each counts one unit.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + ct, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    ct = ct + 22
                Else
                    ct = ct + 15
                End If
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The glyph is drawn into the 50 by 100 scratch bitmap and copied at 50 by 200, so
                ' only its height is doubled. The white fill is copied as well and covers 50 by
                ' 200 px from the drawing point. Drawing runs left to right and then line by line,
                ' so glyphs drawn later land on top of that box.
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(canv, xx + ct + 5, yy - 12, 50, 200)
                ' An opening bracket advances 11 px and a closing one advances 14-5+3 = 12 px.
                ct = ct + 11
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(canv, xx + ct + 3, yy - 12, 50, 200)
                ct = ct + 14 - 5 + 3
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(canv, xx + ct + 5, yy - 12, 50, 200)
                ct = ct + 11
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(canv, xx + ct + 3, yy - 12, 50, 200)
                ct = ct + 14 - 5 + 3
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Text between a pair of '&' goes under a root sign with an overbar. A closing '&'
                ' must exist; with none, IndexOf gives -1 and Left throws. The body is cut out and
                ' replaced by u1.Length+2 spaces, which leaves the closing '&' for the Remove at
                ' the end of the pass.
                st = st.Remove(0, 1) + "   "
                ' i0 is counted from the body's first character, so it equals the body length.
                ' Example: "&12&+3" becomes "12&+3   ", i0 = 2, u1 = "12", and st turns into "&+3"
                ' followed by seven spaces. The end of the pass then removes the '&'.
                i0 = st.IndexOf("&")
                u1 = Microsoft.VisualBasic.Left(st, i0)
                u2 = ""
                For i1 = 1 To u1.Length + 2
                    u2 = u2 + " "
                Next
                st = st.Remove(0, i0) + u2
                ' The root sign sits 3 px after ct and the body 19 px after the root. With body
                ' "12" and ct = 0, ct ends at 56 and the overbar at yy+1 runs from xx+24 to xx+56.
                g.DrawString("√", fnt, Brushes.Black, xx + ct + 3, yy)
                g.DrawString(u1, fnt, Brushes.Black, xx + ct + 3 + 19, yy)
                ' Worked example: a body of "12" advances 2*16+24 = 56 px and counts 3 half-width
                ' units.
                ct = ct + u1.Length * 16 + 24
                ct1 = ct1 + u1.Length + 1
                g.DrawLine(pen1b, xx + ct - u1.Length * 16, yy + 1, xx + ct, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                i0 = st.IndexOf("@")
                u1 = Microsoft.VisualBasic.Left(st, i0)
                u2 = ""
                For i1 = 1 To u1.Length + 2
                    u2 = u2 + " "
                Next
                st = st.Remove(0, i0) + u2
                g.DrawString(u1, fnt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + u1.Length * 16
                ct1 = ct1 + u1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                i0 = st.IndexOf("¢")
                u1 = Microsoft.VisualBasic.Left(st, i0)
                u2 = ""
                For i1 = 1 To u1.Length + 2
                    u2 = u2 + " "
                Next
                st = st.Remove(0, i0) + u2
                g.DrawString(u1, fnt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + u1.Length * 16
                ct1 = ct1 + u1.Length
                g.DrawArc(pen1b, xx + ct - u1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' 'Æ' stacks '+' over '-' in one 17 px slot.
                g.DrawString("+", fnt, Brushes.Black, xx + ct + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + ct + 3, yy + 8)
                ct = ct + 17
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + ct + 3, yy - 12)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + ct + 3, yy - 12)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' A fraction is written "#numerator/denominator#". The '/' and the closing '#'
                ' must both follow, because a -1 from IndexOf makes Left throw. Example: "#1/2#"
                ' gives t1 = "1" and t2 = "2", and leaves st starting with the closing '#', which
                ' the end of the pass removes.
                st = st.Remove(0, 1) + "  "
                i0 = st.IndexOf("/")
                t1 = Microsoft.VisualBasic.Left(st, i0)
                st = st.Remove(0, i0 + 1) + "                   　  "
                i0 = st.IndexOf("#")
                t2 = Microsoft.VisualBasic.Left(st, i0)
                st = st.Remove(0, i0) + "                    　 "
                ' The fraction starts 2 px after the previous character.
                ct = ct + 2
                ' A numerator of "0" prints as a plain 0, and a denominator of "1" prints the
                ' numerator inline, so neither case gets a bar.
                If t1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + ct, yy)
                    ct = ct + 15
                    ct1 = ct1 + 1
                ElseIf t2 = "1" Then
                    g.DrawString(t1, fnt, Brushes.Black, xx + ct, yy)
                    ct = ct + t1.Length * 15
                    ct1 = ct1 + t1.Length
                ElseIf t1.Length < t2.Length Then
                    lh1 = (t2.Length - t1.Length) * 7
                    x = xx + ct + 5
                    rt = 0
                    sln1 = 0
                    len1 = 0
                    klen = 0
                    plen = 0
                    For i1 = 0 To t1.Length - 1
                        ' In a numerator, '√' advances 17 px and sets sln1, where the overbar
                        ' starts, 20 px past its left edge. 'Æ' and '^' repeat the stacked sign
                        ' and the small '2' at numerator height.
                        If t1.Substring(i1, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                            sln1 = x + 15 + 5
                            x = x + 15 + 2
                            rt = 6
                            klen = 2
                        ElseIf t1.Substring(i1, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, x + lh1, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, x + lh1, yy - 4)
                            x = x + 14
                        ElseIf t1.Substring(i1, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, x + lh1 + 4, yy - 12)
                            x = x + 10
                        Else
                            ' Numerator letters are italic and drawn 3 px higher than the other
                            ' numerator characters, matching the main-line offset for letters.
                            If t1.Substring(i1, 1) >= "a" And t1.Substring(i1, 1) <= "z" Then
                                g.DrawString(t1.Substring(i1, 1), fntcc, Brushes.Black, x + lh1, yy - 12 - 5 + 2)
                            Else
                                g.DrawString(t1.Substring(i1, 1), fnt, Brushes.Black, x + lh1, yy - 12)
                            End If
                            x = x + 14
                        End If
                        If rt = 6 Then
                            If t1.Substring(i1, 1) = "+" Or t1.Substring(i1, 1) = "-" Then
                                plen = x + 5 - 14
                            End If
                        End If
                    Next
                    ' Denominator characters are spaced 15 px apart from xx+ct+5, 23 px below the
                    ' numerator row.
                    For i1 = 0 To t2.Length - 1
                        If t2.Substring(i1, 1) >= "a" And t2.Substring(i1, 1) <= "z" Then
                            g.DrawString(t2.Substring(i1, 1), fntcc, Brushes.Black, xx + ct + 5 + 15 * i1, 23 + yy - 12 - 5 + 2)
                        Else
                            g.DrawString(t2.Substring(i1, 1), fnt, Brushes.Black, xx + ct + 5 + 15 * i1, 23 + yy - 12)
                        End If
                    Next
                    lw = t2.Length * 13 + 5
                    g.DrawLine(pen1b, xx + ct + 5, 25 + yy - 12, xx + ct + lw + 13, 25 + yy - 12)
                    ct = ct + lw + 7 + 5
                    ct1 = ct1 + t2.Length + 1
                Else
                    ' Otherwise the numerator sets the width, and the denominator moves right by
                    ' lh1 = 7 px per extra numerator character plus klen. Example: t1 = "12" and
                    ' t2 = "5" give lh1 = 7 and lw = 33, a bar from xx+ct+5 to xx+ct+40, and an
                    ' advance of 40 px and 3 units. A '√' adds rt = 6 px to both the bar and the
                    ' advance.
                    lh1 = (t1.Length - t2.Length) * 7
                    x = xx + ct + 5
                    rt = 0
                    sln1 = 0
                    len1 = 0
                    klen = 0
                    plen = 0
                    For i1 = 0 To t1.Length - 1
                        If t1.Substring(i1, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                            sln1 = x + 15 + 5
                            x = x + 15 + 2
                            rt = 6
                            klen = 2
                        ElseIf t1.Substring(i1, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, x, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, x, yy - 4)
                            x = x + 14
                        ElseIf t1.Substring(i1, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, x + 4, yy - 12)
                            x = x + 10
                        Else
                            If t1.Substring(i1, 1) >= "a" And t1.Substring(i1, 1) <= "z" Then
                                g.DrawString(t1.Substring(i1, 1), fntcc, Brushes.Black, x, yy - 12 - 5 + 2)
                            Else
                                g.DrawString(t1.Substring(i1, 1), fnt, Brushes.Black, x, yy - 12)
                            End If
                            x = x + 14
                        End If
                        If rt = 6 Then
                            ' x has already moved 14 px past the sign, so plen lands 5 px past the
                            ' sign's left edge. Example: a '+' drawn at x = 100 moves x to 114 and
                            ' sets plen = 105.
                            If t1.Substring(i1, 1) = "+" Or t1.Substring(i1, 1) = "-" Then
                                plen = x + 5 - 14
                            End If
                        End If
                    Next
                    ' plen marks the last '+' or '-' after the root, so the overbar stops just
                    ' before it. With no sign, plen stays 0 and the bar runs to the end of the
                    ' numerator.
                    If rt = 6 Then
                        len1 = x + 5
                        If len1 > plen And plen > 0 Then
                            g.DrawLine(pen1b, sln1, yy - 11, plen, yy - 11)
                        Else
                            g.DrawLine(pen1b, sln1, yy - 11, len1, yy - 11)
                        End If
                    End If
                    ' klen shifts the denominator 2 px further right when the numerator contains a
                    ' root.
                    For i1 = 0 To t2.Length - 1
                        If t2.Substring(i1, 1) >= "a" And t2.Substring(i1, 1) <= "z" Then
                            g.DrawString(t2.Substring(i1, 1), fntcc, Brushes.Black, xx + ct + 5 + lh1 + klen + 15 * i1, 23 + yy - 12 - 5 + 2)
                        Else
                            g.DrawString(t2.Substring(i1, 1), fnt, Brushes.Black, xx + ct + 5 + lh1 + klen + 15 * i1, 23 + yy - 12)
                        End If
                    Next
                    ' The bar allows 14 px per numerator character plus 5 px.
                    lw = t1.Length * 14 + 5
                    g.DrawLine(pen1b, xx + ct + 5, 25 + yy - 12, xx + ct + lw + 7 + rt, 25 + yy - 12)
                    ct = ct + lw + 7 + 5 + rt - 5
                    ct1 = ct1 + t1.Length + 1
                End If
            Else
                ' Any other character, including digits and the padding spaces, is drawn upright
                ' in fnt on the main line.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + ct, yy)
                ' Width comes from the Shift_JIS byte count. One byte advances 14 px and counts
                ' one unit; two bytes advance 28 px and count two. '°' is two bytes in Shift_JIS
                ' but narrow, so it advances only 12 px.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    ct = ct + 14
                    ct1 = ct1 + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        ct = ct + 12
                    Else
                        ct = ct + 28
                    End If
                    ct1 = ct1 + 2
                End If
            End If
            ' Example with su = 10: the line breaks after 20 half-width units or once ct passes
            ' 270 px, whichever comes first. Lines are lh = 40 px apart.
            If ct1 >= su * 2 Or ct > (27) * (su) Then
                ' If the next character is a period or comma, it is drawn at the end of this line
                ' and dropped, so a new line never opens with one. The appended space makes up for
                ' the extra character removed.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + ct, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' lt keeps the finished line's width. The next line restarts at xx, lh = 40 px
                ' lower.
                lt = ct
                ct1 = 0
                yy = yy + lh
                ct = 0
            End If
            ' Every branch relies on this single removal. It drops either the character just
            ' handled or the closing marker that a group branch left at the front.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch objects are disposed here. g and img belong to the form and remain
        ' usable for the next call.
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Follows the same rules as gyou2 but draws onto img3 through g3, an image only 230 px wide.
    ''' With su = 8, the pixel limit is 27*8 = 216.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim t1, t2 As String
        Dim lh, lh1, lw, sln1, len1, lt As Integer
        Dim ct, ct1, klen, plen, rt, i, i1, i0, x As Integer
        ' As in gyou2, each call makes its own scratch bitmap. The two methods share only the
        ' fonts, pen1b and LenB.
        Dim canv As New Bitmap(50, 100)
        Dim cg As Graphics = Graphics.FromImage(canv)
        Dim u1, u2 As String
        lh = 40
        yy = 12 + yy
        ct = 0
        ct1 = 0
        ' The two loops are separate copies that differ only in drawing through g3. Any change to
        ' how a marker is handled has to be made here and in gyou2 alike, or the two images will
        ' disagree.
        For i = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + ct, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    ct = ct + 22
                Else
                    ct = ct + 15
                End If
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' img3 is 230 px wide, so the part of the 50 px box that lies beyond the right
                ' edge is clipped.
                g3.DrawImage(canv, xx + ct + 5, yy - 12, 50, 200)
                ct = ct + 11
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(canv, xx + ct + 3, yy - 12, 50, 200)
                ct = ct + 14 - 5 + 3
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(canv, xx + ct + 5, yy - 12, 50, 200)
                ct = ct + 11
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(canv, xx + ct + 3, yy - 12, 50, 200)
                ct = ct + 14 - 5 + 3
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                i0 = st.IndexOf("&")
                u1 = Microsoft.VisualBasic.Left(st, i0)
                u2 = ""
                For i1 = 1 To u1.Length + 2
                    u2 = u2 + " "
                Next
                st = st.Remove(0, i0) + u2
                g3.DrawString("√", fnt, Brushes.Black, xx + ct + 3, yy)
                g3.DrawString(u1, fnt, Brushes.Black, xx + ct + 3 + 19, yy)
                ct = ct + u1.Length * 16 + 24
                ct1 = ct1 + u1.Length + 1
                g3.DrawLine(pen1b, xx + ct - u1.Length * 16, yy + 1, xx + ct, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                i0 = st.IndexOf("@")
                u1 = Microsoft.VisualBasic.Left(st, i0)
                u2 = ""
                For i1 = 1 To u1.Length + 2
                    u2 = u2 + " "
                Next
                st = st.Remove(0, i0) + u2
                g3.DrawString(u1, fnt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + u1.Length * 16
                ct1 = ct1 + u1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                i0 = st.IndexOf("¢")
                u1 = Microsoft.VisualBasic.Left(st, i0)
                u2 = ""
                For i1 = 1 To u1.Length + 2
                    u2 = u2 + " "
                Next
                st = st.Remove(0, i0) + u2
                g3.DrawString(u1, fnt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + u1.Length * 16
                ct1 = ct1 + u1.Length
                g3.DrawArc(pen1b, xx + ct - u1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + ct + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + ct + 3, yy + 8)
                ct = ct + 17
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + ct + 3, yy)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + ct + 3, yy - 12)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + ct + 3, yy - 12)
                ct = ct + 12
                ct1 = ct1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                i0 = st.IndexOf("/")
                t1 = Microsoft.VisualBasic.Left(st, i0)
                st = st.Remove(0, i0 + 1) + "                   　  "
                i0 = st.IndexOf("#")
                t2 = Microsoft.VisualBasic.Left(st, i0)
                st = st.Remove(0, i0) + "                    　 "
                ct = ct + 2
                If t1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + ct, yy)
                    ct = ct + 15
                    ct1 = ct1 + 1
                ElseIf t2 = "1" Then
                    g3.DrawString(t1, fnt, Brushes.Black, xx + ct, yy)
                    ct = ct + t1.Length * 15
                    ct1 = ct1 + t1.Length
                ElseIf t1.Length < t2.Length Then
                    lh1 = (t2.Length - t1.Length) * 7
                    x = xx + ct + 5
                    rt = 0
                    sln1 = 0
                    len1 = 0
                    klen = 0
                    plen = 0
                    For i1 = 0 To t1.Length - 1
                        If t1.Substring(i1, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                            sln1 = x + 15 + 5
                            x = x + 15 + 2
                            rt = 6
                            klen = 2
                        ElseIf t1.Substring(i1, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, x + lh1, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, x + lh1, yy - 4)
                            x = x + 14
                        ElseIf t1.Substring(i1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, x + lh1 + 4, yy - 12)
                            x = x + 10
                        Else
                            If t1.Substring(i1, 1) >= "a" And t1.Substring(i1, 1) <= "z" Then
                                g3.DrawString(t1.Substring(i1, 1), fntcc, Brushes.Black, x + lh1, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(t1.Substring(i1, 1), fnt, Brushes.Black, x + lh1, yy - 12)
                            End If
                            x = x + 14
                        End If
                        If rt = 6 Then
                            If t1.Substring(i1, 1) = "+" Or t1.Substring(i1, 1) = "-" Then
                                plen = x + 5 - 14
                            End If
                        End If
                    Next
                    For i1 = 0 To t2.Length - 1
                        If t2.Substring(i1, 1) >= "a" And t2.Substring(i1, 1) <= "z" Then
                            g3.DrawString(t2.Substring(i1, 1), fntcc, Brushes.Black, xx + ct + 5 + 15 * i1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(t2.Substring(i1, 1), fnt, Brushes.Black, xx + ct + 5 + 15 * i1, 23 + yy - 12)
                        End If
                    Next
                    lw = t2.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + ct + 5, 25 + yy - 12, xx + ct + lw + 13, 25 + yy - 12)
                    ct = ct + lw + 7 + 5
                    ct1 = ct1 + t2.Length + 1
                Else
                    lh1 = (t1.Length - t2.Length) * 7
                    x = xx + ct + 5
                    rt = 0
                    sln1 = 0
                    len1 = 0
                    klen = 0
                    plen = 0
                    For i1 = 0 To t1.Length - 1
                        If t1.Substring(i1, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                            sln1 = x + 15 + 5
                            x = x + 15 + 2
                            rt = 6
                            klen = 2
                        ElseIf t1.Substring(i1, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, x, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, x, yy - 4)
                            x = x + 14
                        ElseIf t1.Substring(i1, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, x + 4, yy - 12)
                            x = x + 10
                        Else
                            If t1.Substring(i1, 1) >= "a" And t1.Substring(i1, 1) <= "z" Then
                                g3.DrawString(t1.Substring(i1, 1), fntcc, Brushes.Black, x, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(t1.Substring(i1, 1), fnt, Brushes.Black, x, yy - 12)
                            End If
                            x = x + 14
                        End If
                        If rt = 6 Then
                            If t1.Substring(i1, 1) = "+" Or t1.Substring(i1, 1) = "-" Then
                                plen = x + 5 - 14
                            End If
                        End If
                    Next
                    If rt = 6 Then
                        len1 = x + 5
                        If len1 > plen And plen > 0 Then
                            g3.DrawLine(pen1b, sln1, yy - 11, plen, yy - 11)
                        Else
                            g3.DrawLine(pen1b, sln1, yy - 11, len1, yy - 11)
                        End If
                    End If
                    For i1 = 0 To t2.Length - 1
                        If t2.Substring(i1, 1) >= "a" And t2.Substring(i1, 1) <= "z" Then
                            g3.DrawString(t2.Substring(i1, 1), fntcc, Brushes.Black, xx + ct + 5 + lh1 + klen + 15 * i1, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(t2.Substring(i1, 1), fnt, Brushes.Black, xx + ct + 5 + lh1 + klen + 15 * i1, 23 + yy - 12)
                        End If
                    Next
                    lw = t1.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + ct + 5, 25 + yy - 12, xx + ct + lw + 7 + rt, 25 + yy - 12)
                    ct = ct + lw + 7 + 5 + rt - 5
                    ct1 = ct1 + t1.Length + 1
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + ct, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    ct = ct + 14
                    ct1 = ct1 + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        ct = ct + 12
                    Else
                        ct = ct + 28
                    End If
                    ct1 = ct1 + 2
                End If
            End If
            ' With su = 8, eight full-width characters hit both limits at once: 16 units and 224
            ' px.
            If ct1 >= su * 2 Or ct > (27) * (su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + ct, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                lt = ct
                ct1 = 0
                yy = yy + lh
                ct = 0
            End If
            st = st.Remove(0, 1)
        Next
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the 20 problems from slots ComboBox1 to ComboBox20. Slot n's two equations go to
    ''' mondai(n) and mondai(n+30), and its two answers to monkotas(n) and monkotas(n+30). The +30
    ''' offset keeps the second halves clear of slots 1 to 20.
    ''' </summary>
    Sub mon1()
        ' num runs in step with i. t = 20 is both the slot count and the bound for the duplicate
        ' scan.
        Dim t, i, ii, num As Integer
        Dim d, d1, d2, d3, d4, d5 As String
        Dim hantei As Boolean
        ' This za is replaced by the array that kensaku returns on each pass.
        Dim za(4) As String
        d = ""
        t = 20
        ' Clearing first means a retry is compared only against problems made in this run.
        For i = 1 To t
            mondai(i) = ""
        Next
        num = 0

        For i = 1 To t
            num = num + 1
            ' A slot is regenerated while its two equations equal those of any of slots 1 to 19.
            ' An unhandled code, or an empty slot, gives two empty strings; an empty key never
            ' counts as a duplicate, so that slot is stored empty instead of being retried.
            Do
                d1 = ""
                d2 = ""
                d3 = ""
                d4 = ""
                hantei = False
                ' The twenty cases differ only in which ComboBox supplies the code.
                Select Case i
                    Case 1
                        ' Each slot is read through Text, so a typed code is used just like one
                        ' picked from the list.
                        d = ComboBox1.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 2
                        d = ComboBox2.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 3
                        d = ComboBox3.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 4
                        d = ComboBox4.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 5
                        d = ComboBox5.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 6
                        d = ComboBox6.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 7
                        d = ComboBox7.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 8
                        d = ComboBox8.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 9
                        d = ComboBox9.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 10
                        d = ComboBox10.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 11
                        d = ComboBox11.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 12
                        d = ComboBox12.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 13
                        d = ComboBox13.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 14
                        d = ComboBox14.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 15
                        d = ComboBox15.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 16
                        d = ComboBox16.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 17
                        d = ComboBox17.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 18
                        d = ComboBox18.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 19
                        d = ComboBox19.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                    Case 20
                        d = ComboBox20.Text
                        za = kensaku(d)
                        d1 = za(0)
                        d2 = za(1)
                        d3 = za(2)
                        d4 = za(3)
                End Select
                d5 = d1 + d2
                ' Slots after i still hold the empty first equations left by the clearing step. A
                ' non-empty d1 can therefore match only slots already filled in this run.
                For ii = 1 To t - 1
                    If d1 = mondai(ii) And d2 = mondai(ii + 30) And d5 <> "" Then
                        hantei = True
                    End If
                Next
            Loop While hantei
            ' num always equals i here.
            mondai(num) = d1
            mondai(num + 30) = d2
            monkotas(num) = d3
            monkotas(num + 30) = d4

        Next
    End Sub
    ''' <summary>
    ''' Maps a slot code to {first equation, second equation, first answer, second answer}. Each
    ''' case calls a generator on the default Form11 or Form21 instance and then reads dai1, dai2,
    ''' kota1 and kota2, so the call must come before the reads. Any other code returns four empty
    ''' strings.
    ''' </summary>
    Public Function kensaku(ByVal st As String) As String()
        ' d5 and d6 hold the two answers.
        Dim d1, d2, d5, d6 As String
        ' An upper bound of 4 gives five elements; only 0 to 3 are filled, and index 4 stays
        ' Nothing.
        Dim za(4) As String
        d1 = ""
        d2 = ""
        d5 = ""
        d6 = ""
        ' Matching uses the whole text, so a code typed with extra characters, such as a trailing
        ' space, gets the empty result.
        Select Case st
            ' A1 to A7 call renritu01 to renritu07 on Form11, and B1 to B7 call renritu11 to
            ' renritu17 on Form21. The cases differ only in that call.
            Case "A1"
                Call Form11.renritu01()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "A2"
                Call Form11.renritu02()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "A3"
                Call Form11.renritu03()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "A4"
                Call Form11.renritu04()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "A5"
                Call Form11.renritu05()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "A6"
                Call Form11.renritu06()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "A7"
                Call Form11.renritu07()
                d1 = Form11.dai1
                d2 = Form11.dai2
                d5 = Form11.kota1
                d6 = Form11.kota2
            Case "B1"
                Call Form21.renritu11()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
            Case "B2"
                Call Form21.renritu12()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
            Case "B3"
                Call Form21.renritu13()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
            Case "B4"
                Call Form21.renritu14()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
            Case "B5"
                Call Form21.renritu15()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
            Case "B6"
                Call Form21.renritu16()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
            Case "B7"
                Call Form21.renritu17()
                d1 = Form21.dai1
                d2 = Form21.dai2
                d5 = Form21.kota1
                d6 = Form21.kota2
        End Select
        ' The array order is fixed: mon1 reads indices 0 and 1 as equations and indices 2 and 3 as
        ' answers.
        za(0) = d1
        za(1) = d2
        za(2) = d5
        za(3) = d6
        Return za
    End Function
    ''' <summary>
    ''' mon1 runs first so the new problems are in place before the print forms reopen. Closing a
    ''' default form instance disposes it, and the next Show creates a fresh instance.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Call mon1()
        ' Each Close is paired with a Show on the same default-instance name, so both forms end up
        ' open whether or not they were open before.
        Form26.Close()
        Form26.Show()
        Form27.Close()
        Form27.Show()
    End Sub

    ''' <summary>
    ''' Both print forms are closed along with this one.
    ''' </summary>
    Private Sub Form25_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form26.Close()
        Form27.Close()
    End Sub

    ''' <summary>
    ''' Copies the group selector ComboBox31 into slots 1 to 4. Button3, Button4, Button5 and
    ''' Button10 do the same for slots 5 to 8, 9 to 12, 13 to 16 and 17 to 20.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ComboBox1.Text = ComboBox31.Text
        ComboBox2.Text = ComboBox31.Text
        ComboBox3.Text = ComboBox31.Text
        ComboBox4.Text = ComboBox31.Text
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ComboBox5.Text = ComboBox32.Text
        ComboBox6.Text = ComboBox32.Text
        ComboBox7.Text = ComboBox32.Text
        ComboBox8.Text = ComboBox32.Text
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ComboBox9.Text = ComboBox33.Text
        ComboBox10.Text = ComboBox33.Text
        ComboBox11.Text = ComboBox33.Text
        ComboBox12.Text = ComboBox33.Text
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ComboBox13.Text = ComboBox34.Text
        ComboBox14.Text = ComboBox34.Text
        ComboBox15.Text = ComboBox34.Text
        ComboBox16.Text = ComboBox34.Text
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ComboBox17.Text = ComboBox39.Text
        ComboBox18.Text = ComboBox39.Text
        ComboBox19.Text = ComboBox39.Text
        ComboBox20.Text = ComboBox39.Text
    End Sub

    ''' <summary>
    ''' Saves the 20 slot codes as a single Shift_JIS line, each code followed by a comma and with
    ''' no line break, overwriting any file of the same name. Splitting "B1,B1,...,B5," gives 21
    ''' fields, and the last one is empty.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' ストリームライターの宣言
        Dim sw As System.IO.StreamWriter = Nothing
        ' GetFullPath resolves ".\datar21\" against the current working directory, not the
        ' program's folder. The trailing backslash lets the file name be appended directly.
        Dim strPath As String
        ' 保存先のフォルダー.
        strPath = System.IO.Path.GetFullPath(".\datar21\")

        ' 保存先のフォルダーが存在しない場合は作成する.
        If (System.IO.Directory.Exists(strPath) = False) Then
            ' The message is only informational, and the folder is created once it is dismissed.
            MessageBox.Show("フォルダー[" & strPath & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(strPath)
        End If

        ' The name in ComboBox37 is used as typed, so it may be a new name or one picked from the
        ' list.
        If ComboBox37.Text = "" Then
            ' The folder check above has already run, so even with an empty name the folder now
            ' exists.
            MessageBox.Show("ファイル名がありません。")
        Else
            Try
                'ファイル書き込み処理.
                'ファイル作成. 同名の場合は上書きする.
                sw = New System.IO.StreamWriter(strPath & ComboBox37.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
                ' ファイルの作成.
                sw.Write(ComboBox1.Text + ",")
                sw.Write(ComboBox2.Text + ",")
                sw.Write(ComboBox3.Text + ",")
                sw.Write(ComboBox4.Text + ",")
                sw.Write(ComboBox5.Text + ",")
                sw.Write(ComboBox6.Text + ",")
                sw.Write(ComboBox7.Text + ",")
                sw.Write(ComboBox8.Text + ",")
                sw.Write(ComboBox9.Text + ",")
                sw.Write(ComboBox10.Text + ",")
                sw.Write(ComboBox11.Text + ",")
                sw.Write(ComboBox12.Text + ",")
                sw.Write(ComboBox13.Text + ",")
                sw.Write(ComboBox14.Text + ",")
                sw.Write(ComboBox15.Text + ",")
                sw.Write(ComboBox16.Text + ",")
                sw.Write(ComboBox17.Text + ",")
                sw.Write(ComboBox18.Text + ",")
                sw.Write(ComboBox19.Text + ",")
                sw.Write(ComboBox20.Text + ",")
            Catch ex As Exception
                ' Failures such as an invalid character in the name or a denied write are reported
                ' here. If the writer was opened, whatever was written before the failure stays in
                ' the file once Finally closes it.
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                If sw IsNot Nothing Then
                    ' Close flushes the buffered text to the file; without it the codes might
                    ' never be written.
                    sw.Close()
                    sw.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads a file written by Button8_Click into slots 1 to 20 from its first line. That line must
    ''' hold at least 20 comma-separated fields; with fewer, the index error is caught and shown,
    ''' but the earlier slots have already been set. An empty file makes ReadLine return Nothing,
    ''' and Split then throws, which is caught the same way.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        Dim strPath As String
        ' ストリームリーダーを宣言.
        Dim sr As System.IO.StreamReader = Nothing

        ' 読み込み先のフォルダー.
        strPath = System.IO.Path.GetFullPath(".\datar21\")

        ' Unlike saving, loading creates no folder. A missing folder or file raises an exception
        ' in the Try below.
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            ' The name is appended to the folder path as typed.
            strPath = strPath & ComboBox38.Text

            ' 例外処理開始 ※例外=異常.
            Try
                ' ファイルの読み込み.
                ' 文字コードはシフトjisを指定.
                sr = New System.IO.StreamReader(strPath, System.Text.Encoding.GetEncoding("shift_jis"))

                ' 読み込んだデータを配列に格納（1列ごとに格納）.
                Dim str() As String = sr.ReadLine().Split(",")

                ' 読込んだデータをコンボボックスにセット
                ComboBox1.Text = str(0)
                ComboBox2.Text = str(1)
                ComboBox3.Text = str(2)
                ComboBox4.Text = str(3)
                ComboBox5.Text = str(4)
                ComboBox6.Text = str(5)
                ComboBox7.Text = str(6)
                ComboBox8.Text = str(7)
                ComboBox9.Text = str(8)
                ComboBox10.Text = str(9)
                ComboBox11.Text = str(10)
                ComboBox12.Text = str(11)
                ComboBox13.Text = str(12)
                ComboBox14.Text = str(13)
                ComboBox15.Text = str(14)
                ComboBox16.Text = str(15)
                ComboBox17.Text = str(16)
                ComboBox18.Text = str(17)
                ComboBox19.Text = str(18)
                ComboBox20.Text = str(19)

            Catch ex As Exception
                ' 例外が発生した時の処理
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                ' ファイルを閉じる
                If Not sr Is Nothing Then
                    ' Closing the reader releases the file, so Button8_Click can overwrite it
                    ' later.
                    sr.Close()
                    sr.Dispose()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds both file lists from the datar21 folder on every mouse move over the box, creating
    ''' the folder if it is missing. Both lists get the same names, so either box can pick any saved
    ''' file.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        Dim strPath As String
        ' 読み込み先のフォルダー.
        strPath = System.IO.Path.GetFullPath(".\datar21\")

        ' 保存先のフォルダーが存在しない場合は作成する.
        If (System.IO.Directory.Exists(strPath) = False) Then
            ' This runs on a mouse move. Once the folder exists, later moves skip the message.
            MessageBox.Show("フォルダー[" & strPath & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(strPath)
        End If

        ' Both lists are cleared before refilling, so repeated mouse moves do not pile up
        ' duplicate names.
        With ComboBox37
            .Items.Clear()
        End With
        With ComboBox38
            .Items.Clear()
        End With

        ' GetFiles returns full paths of files directly in the folder, and no sort is applied.
        ' GetFileName keeps just the name, which the save and load handlers append back to the
        ' folder path.
        For Each filename As String In Directory.GetFiles(strPath)
            ComboBox37.Items.Add(Path.GetFileName(filename))
        Next

        For Each filename As String In Directory.GetFiles(strPath)
            ComboBox38.Items.Add(Path.GetFileName(filename))
        Next
    End Sub

    ''' <summary>
    ''' Does the same as ComboBox37_MouseMove.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        Dim strPath As String
        ' 読み込み先のフォルダー.
        strPath = System.IO.Path.GetFullPath(".\datar21\")

        ' 保存先のフォルダーが存在しない場合は作成する.
        If (System.IO.Directory.Exists(strPath) = False) Then
            MessageBox.Show("フォルダー[" & strPath & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(strPath)
        End If

        ' Both lists are rebuilt from either handler, so a file saved through ComboBox37 shows up
        ' in ComboBox38 the next time the mouse moves over either box.
        With ComboBox37
            .Items.Clear()
        End With
        With ComboBox38
            .Items.Clear()
        End With

        For Each filename As String In Directory.GetFiles(strPath)
            ComboBox37.Items.Add(Path.GetFileName(filename))
        Next

        For Each filename As String In Directory.GetFiles(strPath)
            ComboBox38.Items.Add(Path.GetFileName(filename))
        Next
    End Sub

    ''' <summary>
    ''' Replaces the designer's item lists with codes B1 to B7 and A1 to A7. Every code listed here
    ''' has a case in kensaku; a code added without one would reach mon1 as empty strings.
    ''' </summary>
    Private Sub Form25_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox5.Items.Clear()
        ComboBox6.Items.Clear()
        ComboBox7.Items.Clear()
        ComboBox8.Items.Clear()
        ComboBox9.Items.Clear()
        ComboBox10.Items.Clear()
        ComboBox11.Items.Clear()
        ComboBox12.Items.Clear()
        ComboBox13.Items.Clear()
        ComboBox14.Items.Clear()
        ComboBox15.Items.Clear()
        ComboBox16.Items.Clear()
        ComboBox17.Items.Clear()
        ComboBox18.Items.Clear()
        ComboBox19.Items.Clear()
        ComboBox20.Items.Clear()
        ComboBox31.Items.Clear()
        ComboBox32.Items.Clear()
        ComboBox33.Items.Clear()
        ComboBox34.Items.Clear()
        ComboBox39.Items.Clear()
        ' The B codes come before the A codes in every list. Each code here must keep a matching
        ' case in kensaku.
        Dim b As String() = {"B1", "B2", "B3", "B4", "B5", "B6", "B7", "A1", "A2", "A3", "A4", "A5",
                "A6", "A7"}
        ' The same array b fills all twenty slots and the five group selectors.
        ComboBox1.Items.AddRange(b)
        ComboBox2.Items.AddRange(b)
        ComboBox3.Items.AddRange(b)
        ComboBox4.Items.AddRange(b)
        ComboBox5.Items.AddRange(b)
        ComboBox6.Items.AddRange(b)
        ComboBox7.Items.AddRange(b)
        ComboBox8.Items.AddRange(b)
        ComboBox9.Items.AddRange(b)
        ComboBox10.Items.AddRange(b)
        ComboBox11.Items.AddRange(b)
        ComboBox12.Items.AddRange(b)
        ComboBox13.Items.AddRange(b)
        ComboBox14.Items.AddRange(b)
        ComboBox15.Items.AddRange(b)
        ComboBox16.Items.AddRange(b)
        ComboBox17.Items.AddRange(b)
        ComboBox18.Items.AddRange(b)
        ComboBox19.Items.AddRange(b)
        ComboBox20.Items.AddRange(b)
        ' The group selectors get the same codes, so copying a group with Button2 to Button5 or
        ' Button10 puts only known codes into the slots.
        ComboBox31.Items.AddRange(b)
        ComboBox32.Items.AddRange(b)
        ComboBox33.Items.AddRange(b)
        ComboBox34.Items.AddRange(b)
        ComboBox39.Items.AddRange(b)

    End Sub

End Class
