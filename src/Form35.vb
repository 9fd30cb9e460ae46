Imports System.IO
Imports System.Math
Imports System.Drawing.Drawing2D
''' <summary>
''' Form35 keeps twenty problem slots, each set by the code shown in ComboBox1 to ComboBox20. mon1
''' turns those codes into equations and answers through kensaku and stores them in the public
''' arrays mondai and monkotas, which are public and so readable from other forms. The codes can be
''' saved to a one-line text file in the datar31 folder and loaded back from it. gyou2 and gyou23
''' are text layout routines that draw marked-up formulas onto the public bitmaps img and img3.
''' </summary>
Public Class Form35
    ''' <summary>
    ''' A public 1300×1935 bitmap with the public Graphics gc bound to it. Both are created with the
    ''' form instance and last as long as it does.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' A 600×600 bitmap that is drawn through the private Graphics gc1 and has the same lifetime as
    ''' the form.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    ''' <summary>
    ''' A 600×50 strip bitmap that is drawn through the private Graphics g4c1.
    ''' </summary>
    Public g4can1 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)

    ''' <summary>
    ''' gyou2 draws onto g (img, 1300×600) and gyou23 draws onto g3 (img3, 230×600).
    ''' </summary>
    Public img As New Bitmap(1300, 600)
    ''' <summary>
    ''' g is created once with the form, and gyou2 never clears img, so each call draws over
    ''' whatever earlier calls left in the bitmap.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2, img4 and pic are private 600×600 working bitmaps. Each one gets its own Graphics
    ''' object when the form is constructed.
    ''' </summary>
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is only 230 px wide, so anything gyou23 draws at x = 230 or beyond falls outside the
    ''' bitmap and is not kept.
    ''' </summary>
    Public img3 As New Bitmap(230, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' The fonts are built once when the form is created and are shared by every drawing call, so
    ''' no font is created for each string drawn.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the 20 pt font that gyou2 and gyou23 use for every character without its own branch,
    ''' for the √ sign, for the bracket glyphs in the scratch bitmap and for the characters of
    ''' fractions that are not letters.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc is the italic font for variable letters. fntt is the small font used for the 2 and 3
    ''' exponents.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' These are black pens of width 1 to 4 and a red pen of width 1. pen1b draws every radical
    ''' overline, fraction bar and arc in gyou2 and gyou23.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()

    ''' <summary>
    ''' Returns the byte count in Shift_JIS: 1 for ASCII and half-width katakana, 2 for full-width
    ''' characters. gyou2 and gyou23 use it to tell narrow glyphs from wide ones.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' GetByteCount counts the bytes the string would take once encoded, without producing
        ' them. For one character it gives 1 or 2, and gyou2 compares that with the character
        ' count of 1. The encoding is looked up by name on every call.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than that. A
    ''' negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' For "abcde" and 2, the start index is 5 - 2 = 3, which gives "de". For 9 the test fails
        ' and "abcde" comes back unchanged. A Nothing string throws when .Length is read.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter than that. A
    ''' negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' For "abcde" and 2 this returns "ab". An iLength of 0 returns an empty string, and an
        ' iLength longer than the string returns the whole string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Draws one string of layout text onto g, starting at (xx, yy + 12). It reads the inline
    ''' markup handled below and wraps after su full-width characters. gyou23 is the same routine
    ''' drawing onto g3, so any change here must be made there too.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' hankakux is the pen's x offset from xx on the current line, and sumi is the number of
        ' half-width units used on that line. x, x1, sokax, syu, hankaku, buf1 and buf2 are
        ' scratch values for fraction layout. f, f1 and f2 hold the text cut out of a markup
        ' group.
        Dim hankakux, zikan, x, y, sumi, syu, sokax, hankaku, buf1, buf2, x1 As Integer
        Dim f, f1, f2 As String
        ' A 50×100 scratch bitmap for the enlarged brackets. It is created for each call and
        ' disposed when the call ends.
        Dim fimg As New Bitmap(50, 100)
        Dim fg As Graphics = Graphics.FromImage(fimg)

        ' y is the line pitch added to yy at every wrap.
        y = 40
        ' The 12 px offset makes fraction numerators, which are drawn at yy - 12, land on the
        ' caller's own yy. Denominators then sit 23 px below that.
        yy = 12 + yy
        hankakux = 0
        sumi = 0
        ' The bound st.Length is read once, here. st then shrinks by one character each pass. The
        ' branches that use up a whole group (&…&, @…@, ¢…¢, #…/…#) append spaces to st, so it
        ' keeps enough characters for the passes still to run. Those spaces are then drawn as
        ' blanks after the text.
        For zaseki As Integer = 1 To st.Length
            ' Lowercase a-z are drawn in the italic Times font, 15 px wide, except m and w, which
            ' take 22 px. Each letter counts as one unit toward the wrap limit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' yy - 6 + 2 sets letters 4 px higher than plain characters, which are drawn at yy
                ' itself.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + hankakux, yy - 6 + 2)
                ' For "mx" the pen moves 22 + 15 = 37 px and sumi rises by 2, so wide and narrow
                ' letters cost the same toward the unit limit but not toward the pixel limit.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    hankakux = hankakux + 22
                Else
                    hankakux = hankakux + 15
                End If
                sumi = sumi + 1
            Else

                If Strings.Left(st, 1) = "~" Then
                    ' The small 3 starts 3 px right of the pen, the same offset that ^ uses for
                    ' its small 2.
                    g.DrawString("3", fntt, Brushes.Black, xx + hankakux + 3, yy)
                    hankakux = hankakux + 12 '変更
                    sumi = sumi + 1
                Else
                    ' Brackets are drawn into the 50×100 scratch bitmap and stretched to 50×200,
                    ' so they come out twice as tall as the source glyph. The scratch bitmap is
                    ' filled white first because every bracket reuses it.
                    If Strings.Left(st, 1) = "Í" Then
                        fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        ' The x offsets of -7 for opening brackets and -4 for closing ones move
                        ' the glyph toward the scratch bitmap's left edge before the bitmap is
                        ' stretched.
                        fg.DrawString("(", fnt, Brushes.Black, -7, 0)
                        ' The destination box starts at yy - 12, the row where fraction numerators
                        ' are drawn, so the top of the stretched bracket lines up with a numerator
                        ' written next to it.
                        g.DrawImage(fimg, xx + hankakux + 5, yy - 12, 50, 200)
                        ' An opening bracket advances 14 - 3 = 11 px and a closing one 14 - 5 + 3
                        ' = 12 px. Each counts one unit, even though it is drawn twice as tall.
                        hankakux = hankakux + 14 - 3
                        sumi = sumi + 1
                    Else
                        If Strings.Left(st, 1) = "Ì" Then
                            fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            fg.DrawString(")", fnt, Brushes.Black, -4, 0)
                            ' A closing bracket is placed 3 px right of the pen, 2 px less than an
                            ' opening one, so it sits closer to the text before it.
                            g.DrawImage(fimg, xx + hankakux + 3, yy - 12, 50, 200)
                            hankakux = hankakux + 14 - 5 + 3
                            sumi = sumi + 1
                        Else
                            ' { and } are handled exactly like ( and ), with the same glyph
                            ' offsets, the same placement and the same advances.
                            If Strings.Left(st, 1) = "Ú" Then
                                fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                fg.DrawString("{", fnt, Brushes.Black, -7, 0)
                                g.DrawImage(fimg, xx + hankakux + 5, yy - 12, 50, 200)
                                hankakux = hankakux + 14 - 3
                                sumi = sumi + 1
                            Else
                                If Strings.Left(st, 1) = "Ù" Then
                                    fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    fg.DrawString("}", fnt, Brushes.Black, -4, 0)
                                    g.DrawImage(fimg, xx + hankakux + 3, yy - 12, 50, 200)
                                    hankakux = hankakux + 14 - 5 + 3
                                    sumi = sumi + 1
                                Else
                                    ' &text& draws a radical: the √ first, then the radicand 19 px
                                    ' to its right, then an overline over the last f.Length * 16
                                    ' px. For "12" the pen advances 2 * 16 + 24 = 56 px and sumi
                                    ' grows by 3.
                                    If Strings.Left(st, 1) = "&" Then
                                        ' "&12&x" becomes "12&x   " here. IndexOf then finds the
                                        ' closing & at index 2, so f is "12". If there is no
                                        ' closing &, IndexOf returns -1 and Strings.Left throws on
                                        ' the negative length.
                                        st = st.Remove(0, 1) + "   "
                                        buf1 = st.IndexOf("&")
                                        f = Strings.Left(st, buf1)
                                        f2 = ""
                                        For hokan As Integer = 1 To f.Length + 2
                                            f2 = f2 & " "
                                        Next
                                        ' Removing f and appending f.Length + 2 spaces leaves st
                                        ' starting at the closing &. For "&12&x", st is now "&x"
                                        ' followed by seven spaces, and the end-of-pass Remove
                                        ' drops the &, so x comes next.
                                        st = st.Remove(0, buf1) & f2
                                        ' The √ is drawn 3 px right of the pen, and the radicand
                                        ' is drawn 19 px after that. Both sit on the row's y.
                                        g.DrawString("√", fnt, Brushes.Black, xx + hankakux + 3, yy)
                                        g.DrawString(f, fnt, Brushes.Black, xx + hankakux + 3 + 19, yy)
                                        ' The fixed 24 px covers the √ and its gap. The radicand
                                        ' is costed at 16 px per character whatever the real glyph
                                        ' widths are. sumi counts one unit for the √ plus one unit
                                        ' per radicand character.
                                        hankakux = hankakux + f.Length * 16 + 24
                                        sumi = sumi + f.Length + 1
                                        ' The line is drawn after the advance, so both of its ends
                                        ' are measured back from the new pen position. It lies 1
                                        ' px below yy.
                                        g.DrawLine(pen1b, xx + hankakux - f.Length * 16, yy + 1, xx + hankakux, yy + 1)
                                    Else
                                        ' @text@ draws the enclosed text in one call. Markup
                                        ' inside it is not read and letters inside it are not set
                                        ' in italics. The pen advances 16 px per character.
                                        If Strings.Left(st, 1) = "@" Then
                                            ' The text is cut out the same way as for a radical:
                                            ' the opening @ is dropped, three spaces are appended
                                            ' and IndexOf looks for the closing @. That closing @
                                            ' must be present, or Strings.Left throws.
                                            st = st.Remove(0, 1) + "   "
                                            buf1 = st.IndexOf("@")
                                            f = Strings.Left(st, buf1)
                                            f2 = ""
                                            For hoka As Integer = 1 To f.Length + 2
                                                f2 = f2 & " "
                                            Next
                                            ' For "@ab@x", f is "ab" and st now begins with the
                                            ' closing @. The pen then moves 2 * 16 = 32 px and
                                            ' sumi rises by 2.
                                            st = st.Remove(0, buf1) & f2
                                            g.DrawString(f, fnt, Brushes.Black, xx + hankakux + 3, yy)
                                            hankakux = hankakux + f.Length * 16
                                            sumi = sumi + f.Length
                                        Else
                                            ' ¢text¢ draws the text in the same way as @text@,
                                            ' then adds a 170-degree arc that starts at 185
                                            ' degrees and has a 24 by 10 px box.
                                            If Strings.Left(st, 1) = "¢" Then
                                                ' A ¢ group is cut out and padded the same way as an
                                                ' @ group. The closing ¢ must follow the text.
                                                st = st.Remove(0, 1) + "   "
                                                buf1 = st.IndexOf("¢")
                                                f = Strings.Left(st, buf1)
                                                f2 = ""
                                                For hoka As Integer = 1 To f.Length + 2
                                                    f2 = f2 & " "
                                                Next
                                                st = st.Remove(0, buf1) & f2
                                                g.DrawString(f, fnt, Brushes.Black, xx + hankakux + 3, yy)
                                                hankakux = hankakux + f.Length * 16
                                                sumi = sumi + f.Length
                                                ' For n characters starting at pen P, the box's left
                                                ' edge is P + 16n - 8n - 8 = P + 8n - 8. For n = 1
                                                ' that is P, so the 24 px box runs from P to P + 24
                                                ' with its top at yy - 2. GDI+ measures angles
                                                ' clockwise, so sweeping from 185 to 355 degrees
                                                ' passes 270 and traces the upper part of the
                                                ' ellipse.
                                                g.DrawArc(pen1b, xx + hankakux - f.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                ' Æ draws + above - to form one plus-minus sign 17
                                                ' px wide.
                                                If Strings.Left(st, 1) = "Æ" Then
                                                    ' The + is raised 2 px and the - is lowered 8 px
                                                    ' from the row's y, so the two glyphs stack. Both
                                                    ' start 3 px right of the pen.
                                                    g.DrawString("+", fnt, Brushes.Black, xx + hankakux + 3, yy - 2)
                                                    g.DrawString("-", fnt, Brushes.Black, xx + hankakux + 3, yy + 8)
                                                    hankakux = hankakux + 17
                                                    sumi = sumi + 1
                                                Else
                                                    ' ^ and ~ draw a small 2 and 3 at the row's own y. Ò
                                                    ' and Ó draw the same digits 12 px higher. Each of
                                                    ' these takes 12 px and one unit.
                                                    If Strings.Left(st, 1) = "^" Then
                                                        g.DrawString("2", fntt, Brushes.Black, xx + hankakux + 3, yy)
                                                        hankakux = hankakux + 12 '変更
                                                        sumi = sumi + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ò" Then
                                                            ' yy - 12 is the height at which fraction numerators
                                                            ' are drawn, so Ò and Ó raise the small digit to
                                                            ' that level instead of leaving it on the row.
                                                            g.DrawString("2", fntt, Brushes.Black, xx + hankakux + 3, yy - 12)
                                                            hankakux = hankakux + 12 '変更
                                                            sumi = sumi + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                g.DrawString("3", fntt, Brushes.Black, xx + hankakux + 3, yy - 12)
                                                                hankakux = hankakux + 12 '変更
                                                                sumi = sumi + 1
                                                            Else
                                                                ' A fraction is written as #numerator/denominator#.
                                                                ' After this block, f1 holds the numerator, f2 the
                                                                ' denominator, and st starts with the closing #,
                                                                ' which the Remove at the end of the pass uses up.
                                                                If Strings.Left(st, 1) = "#" Then   '分数を作る
                                                                    ' For "#1/2#", the # is dropped and two spaces are
                                                                    ' added, giving "1/2#  ". IndexOf("/") is then 1, so
                                                                    ' f1 is "1". A fraction with no / makes IndexOf
                                                                    ' return -1, and Strings.Left throws.
                                                                    st = st.Remove(0, 1) + "  "
                                                                    buf1 = st.IndexOf("/")
                                                                    f1 = Strings.Left(st, buf1)
                                                                    ' Removing f1 and the / and then appending padding
                                                                    ' leaves st as "2#" followed by spaces. The closing
                                                                    ' # is therefore found at index 1, and f2 is "2".
                                                                    ' The padding keeps st long enough for the passes
                                                                    ' that the group used up.
                                                                    st = st.Remove(0, buf1 + 1) + "                   　  "
                                                                    buf1 = st.IndexOf("#")
                                                                    f2 = Strings.Left(st, buf1)
                                                                    st = st.Remove(0, buf1) + "                    　 "
                                                                    ' Every fraction starts 2 px right of the pen,
                                                                    ' including the shortcuts for "0" and for a
                                                                    ' denominator of "1".
                                                                    hankakux = hankakux + 2
                                                                    ' Only a numerator of exactly "0" is drawn as a
                                                                    ' plain 0; the denominator is then ignored. Only a
                                                                    ' denominator of exactly "1" draws the numerator
                                                                    ' alone. Both tests compare the whole text, so "00"
                                                                    ' or "01" still build a fraction.
                                                                    If f1 = "0" Then
                                                                        g.DrawString("0", fnt, Brushes.Black, xx + hankakux, yy)
                                                                        ' The lone 0 takes 15 px and one unit, the same as a
                                                                        ' one-digit number.
                                                                        hankakux = hankakux + 15
                                                                        sumi = sumi + 1                  '0　のときは分数を表さず
                                                                    Else
                                                                        If f2 = "1" Then
                                                                            ' f1 is drawn in one call at 15 px per character, so
                                                                            ' "#12/1#" advances 30 px and adds 2 units. Markup
                                                                            ' inside f1 is not read on this path.
                                                                            g.DrawString(f1, fnt, Brushes.Black, xx + hankakux, yy)
                                                                            hankakux = hankakux + f1.Length * 15
                                                                            sumi = sumi + f1.Length
                                                                        Else
                                                                            ' The shorter part is centred by shifting it 7 px
                                                                            ' per missing character. Numerator "1" over
                                                                            ' denominator "12" gives sokax = 7. In this branch
                                                                            ' the denominator starts at the left edge and the
                                                                            ' numerator is shifted.
                                                                            If f1.Length < f2.Length Then '1の長さが２より小さい時
                                                                                ' This branch runs only when the denominator is
                                                                                ' strictly longer. Equal lengths give sokax = 0 in
                                                                                ' the other branch.
                                                                                sokax = (f2.Length - f1.Length) * 7
                                                                                ' x is the numerator pen. It starts 5 px right of
                                                                                ' the fraction's start, and each glyph moves it by a
                                                                                ' set amount: 17 px for √, 10 px for ^ and 14 px for
                                                                                ' any other character, ± included.
                                                                                x = xx + hankakux + 5
                                                                                syu = 0
                                                                                x1 = 0
                                                                                buf1 = 0
                                                                                buf2 = 0
                                                                                hankaku = 0
                                                                                For zaseki1 As Integer = 0 To f1.Length - 1
                                                                                    ' In this branch the √ glyph is drawn at x without
                                                                                    ' the sokax shift that the other numerator
                                                                                    ' characters get.
                                                                                    If f1.Substring(zaseki1, 1) = "√" Then
                                                                                        g.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                                                                                        x1 = x + 15 + 5
                                                                                        x = x + 15 + 2
                                                                                        syu = 6
                                                                                        buf2 = 2
                                                                                    Else
                                                                                        If f1.Substring(zaseki1, 1) = "Æ" Then
                                                                                            ' This is the same stacked ± used within a line,
                                                                                            ' drawn at the numerator row and shifted by sokax.
                                                                                            g.DrawString("+", fnt, Brushes.Black, x + sokax, yy - 14)
                                                                                            g.DrawString("-", fnt, Brushes.Black, x + sokax, yy - 4)
                                                                                            x = x + 17 - 3
                                                                                        Else
                                                                                            If f1.Substring(zaseki1, 1) = "^" Then
                                                                                                ' A ^ in the numerator adds a small 2 placed 4 px
                                                                                                ' right of the shifted pen and takes 10 px.
                                                                                                g.DrawString("2", fntt, Brushes.Black, x + sokax + 4, yy - 12)
                                                                                                x = x + 10

                                                                                            Else
                                                                                                If f1.Substring(zaseki1, 1) >= "a" And f1.Substring(zaseki1, 1) <= "z" Then
                                                                                                    ' For numerator "ab" over "123", sokax = (3 - 2) * 7
                                                                                                    ' = 7. With S = xx + hankakux, the letters land at S
                                                                                                    ' + 12 and S + 26, 3 px above where digits would be
                                                                                                    ' drawn.
                                                                                                    g.DrawString(f1.Substring(zaseki1, 1), fntcc, Brushes.Black, x + sokax, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g.DrawString(f1.Substring(zaseki1, 1), fnt, Brushes.Black, x + sokax, yy - 12)
                                                                                                End If
                                                                                                x = x + 17 - 3
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    If syu = 6 Then
                                                                                        If f1.Substring(zaseki1, 1) = "+" Or f1.Substring(zaseki1, 1) = "-" Then
                                                                                            hankaku = x + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next

                                                                                ' In the denominator, characters such as ^, √ or Æ
                                                                                ' get no special handling and are drawn as they are,
                                                                                ' each in its own 15 px cell.
                                                                                For zaseki1 As Integer = 0 To f2.Length - 1
                                                                                    ' Denominator characters sit 23 px below the
                                                                                    ' numerator row and are spaced 15 px apart. Letters
                                                                                    ' use the italic font and are set 3 px higher than
                                                                                    ' digits.
                                                                                    If f2.Substring(zaseki1, 1) >= "a" And f2.Substring(zaseki1, 1) <= "z" Then
                                                                                        ' For the denominator "123" starting at S = xx +
                                                                                        ' hankakux, the characters sit at S + 5, S + 20 and
                                                                                        ' S + 35.
                                                                                        g.DrawString(f2.Substring(zaseki1, 1), fntcc, Brushes.Black, xx + hankakux + 5 + 15 * zaseki1, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g.DrawString(f2.Substring(zaseki1, 1), fnt, Brushes.Black, xx + hankakux + 5 + 15 * zaseki1, 23 + yy - 12)
                                                                                    End If
                                                                                Next
                                                                                ' Here the bar width follows the denominator. For a
                                                                                ' two-character denominator, zikan = 2 * 13 + 5 =
                                                                                ' 31. The bar runs from 5 px to 44 px past the
                                                                                ' start, and the pen advances 31 + 7 + 5 = 43 px.
                                                                                zikan = f2.Length * 13 + 5
                                                                                ' The bar is drawn 1 px below the numerator row's y
                                                                                ' + 12, between the numerator and the denominator.
                                                                                g.DrawLine(pen1b, xx + hankakux + 5, 25 + yy - 12, xx + hankakux + zikan + 13, 25 + yy - 12)
                                                                                hankakux = hankakux + zikan + 7 + 5 '分数の中の数字の長さの調整0524
                                                                                ' For "1" over "12", sumi grows by 2 + 1 = 3 units,
                                                                                ' so a fraction costs one unit more than its longer
                                                                                ' part.
                                                                                sumi = sumi + f2.Length + 1


                                                                            Else                                   '1の長さが２より大きい時
                                                                                ' In this branch the numerator is at least as long
                                                                                ' as the denominator. The denominator is shifted
                                                                                ' right by sokax, plus buf2 = 2 when the numerator
                                                                                ' holds a √.
                                                                                sokax = (f1.Length - f2.Length) * 7
                                                                                x = xx + hankakux + 5
                                                                                ' All the scratch values are reset for each
                                                                                ' fraction, so nothing from an earlier fraction on
                                                                                ' the same line carries into this one.
                                                                                syu = 0
                                                                                x1 = 0
                                                                                buf1 = 0
                                                                                buf2 = 0
                                                                                hankaku = 0
                                                                                For zaseki1 As Integer = 0 To f1.Length - 1
                                                                                    ' A √ in the numerator sets syu = 6, which widens
                                                                                    ' both the bar and the advance by 6 px. x1 marks
                                                                                    ' where the radical's overline begins.
                                                                                    If f1.Substring(zaseki1, 1) = "√" Then
                                                                                        ' The √ is drawn at x with no shift, because in this
                                                                                        ' branch sokax only moves the denominator.
                                                                                        g.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                                                                                        x1 = x + 15 + 5
                                                                                        x = x + 15 + 2
                                                                                        syu = 6
                                                                                        buf2 = 2
                                                                                    Else
                                                                                        If f1.Substring(zaseki1, 1) = "Æ" Then
                                                                                            ' The stacked ± is drawn at x itself, with no shift,
                                                                                            ' and advances 14 px, the same amount the
                                                                                            ' shorter-numerator branch gets from 17 - 3.
                                                                                            g.DrawString("+", fnt, Brushes.Black, x, yy - 14)
                                                                                            g.DrawString("-", fnt, Brushes.Black, x, yy - 4)
                                                                                            x = x + 14
                                                                                        Else
                                                                                            If f1.Substring(zaseki1, 1) = "^" Then
                                                                                                g.DrawString("2", fntt, Brushes.Black, x + 4, yy - 12)
                                                                                                x = x + 10
                                                                                            Else
                                                                                                ' Letters in the numerator use the italic font and
                                                                                                ' sit 3 px above the digits, matching the offset
                                                                                                ' used in the denominator.
                                                                                                If f1.Substring(zaseki1, 1) >= "a" And f1.Substring(zaseki1, 1) <= "z" Then
                                                                                                    g.DrawString(f1.Substring(zaseki1, 1), fntcc, Brushes.Black, x, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g.DrawString(f1.Substring(zaseki1, 1), fnt, Brushes.Black, x, yy - 12)
                                                                                                End If
                                                                                                x = x + 17 - 3
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    ' Once a √ has been seen, each later + or - sets
                                                                                    ' hankaku to just before that sign. The overline
                                                                                    ' then covers only the radicand and not the term
                                                                                    ' that follows.
                                                                                    If syu = 6 Then
                                                                                        If f1.Substring(zaseki1, 1) = "+" Or f1.Substring(zaseki1, 1) = "-" Then
                                                                                            hankaku = x + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' The overline ends at hankaku when a sign followed
                                                                                ' the √, and otherwise at the end of the numerator.
                                                                                ' hankaku stays 0 when no sign was found, which is
                                                                                ' why the test also needs hankaku > 0.
                                                                                If syu = 6 Then
                                                                                    ' For numerator "√3+1" starting at S = xx +
                                                                                    ' hankakux, x1 becomes S + 25, the + sets hankaku to
                                                                                    ' S + 41, and x ends at S + 64. buf1 = S + 69 is
                                                                                    ' greater than hankaku, so the overline runs from S
                                                                                    ' + 25 to S + 41 and covers only the 3.
                                                                                    buf1 = x + 5
                                                                                    If buf1 > hankaku And hankaku > 0 Then
                                                                                        g.DrawLine(pen1b, x1, yy - 11, hankaku, yy - 11)
                                                                                    Else
                                                                                        g.DrawLine(pen1b, x1, yy - 11, buf1, yy - 11)
                                                                                    End If
                                                                                End If
                                                                                ' For "√3+1" over "2", sokax = (4 - 1) * 7 = 21 and
                                                                                ' buf2 = 2, so the 2 is drawn at S + 5 + 21 + 2 = S
                                                                                ' + 28.
                                                                                For zaseki1 As Integer = 0 To f2.Length - 1
                                                                                    If f2.Substring(zaseki1, 1) >= "a" And f2.Substring(zaseki1, 1) <= "z" Then
                                                                                        g.DrawString(f2.Substring(zaseki1, 1), fntcc, Brushes.Black, xx + hankakux + 5 + sokax + buf2 + 15 * zaseki1, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g.DrawString(f2.Substring(zaseki1, 1), fnt, Brushes.Black, xx + hankakux + 5 + sokax + buf2 + 15 * zaseki1, 23 + yy - 12)
                                                                                    End If
                                                                                Next
                                                                                ' Worked numbers for a three-character numerator
                                                                                ' with no √: zikan = 3 * 14 + 5 = 47, the bar ends
                                                                                ' 54 px past the start, and the pen advances 47 + 7
                                                                                ' + 5 - 5 = 54 px. With a √, the bar end and the
                                                                                ' advance both grow by syu = 6.
                                                                                zikan = f1.Length * 14 + 5
                                                                                ' For "√3+1", zikan = 4 * 14 + 5 = 61, so the bar
                                                                                ' runs from S + 5 to S + 61 + 7 + 6 = S + 74.
                                                                                g.DrawLine(pen1b, xx + hankakux + 5, 25 + yy - 12, xx + hankakux + zikan + 7 + syu, 25 + yy - 12)
                                                                                ' For "√3+1" over "2", the pen advances 61 + 7 + 5 +
                                                                                ' 6 - 5 = 74 px, which puts it exactly at the bar's
                                                                                ' right end.
                                                                                hankakux = hankakux + zikan + 7 + 5 + syu - 5   '√の有無の分幅を調整0723
                                                                                ' In this branch the numerator length sets the cost:
                                                                                ' "√3+1" adds 4 + 1 = 5 units.
                                                                                sumi = sumi + f1.Length + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Else
                                                                    ' This branch also draws the padding spaces left
                                                                    ' behind by the group branches. Each space is ASCII,
                                                                    ' so it costs 14 px and one unit and can itself
                                                                    ' cause a wrap.
                                                                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + hankakux, yy)
                                                                    ' A character whose Shift_JIS byte count equals its
                                                                    ' length is single-byte and counts as one unit at 14
                                                                    ' px. Any other character counts as two units at 28
                                                                    ' px, except °, which advances only 12 px but still
                                                                    ' counts two units.
                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then 'LenB(８)=1
                                                                        ' For "8" both lengths are 1, so it takes 14 px and
                                                                        ' one unit. For a full-width character LenB is 2, so
                                                                        ' it takes 28 px and two units.
                                                                        hankakux = hankakux + 14  '半角カナ
                                                                        sumi = sumi + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "°" Then

                                                                            hankakux = hankakux + 12 '半角カナ
                                                                        Else
                                                                            hankakux = hankakux + 28  '全角
                                                                        End If

                                                                        sumi = sumi + 2
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
            ' su is the line width in full-width characters. sumi counts half-width units: letters
            ' and ASCII count 1, full-width characters count 2. hankakux counts pixels. With su =
            ' 15, the line breaks after 30 units or once the pen passes 405 px, whichever comes
            ' first. Each new line starts y = 40 px lower at the left edge.
            If sumi >= su * 2 Or hankakux > (27 * su) Then
                ' The current character stays at position 1 until the Remove at the end of the
                ' pass, so Mid(st, 2, 1) is the next character. Closing punctuation that would
                ' start the next line is drawn at the end of this one instead.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current pen, which is already past the
                    ' limit, so a line can end a little beyond 27 * su px.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + hankakux, yy)
                    ' Adding a space and dropping the current character moves the punctuation to
                    ' the front. The Remove at the end of the pass then uses it up, so it is not
                    ' drawn a second time on the new line. The space keeps the length the loop
                    ' count needs.
                    st = st + " "
                    ' Because one space was appended first, st keeps the length the loop count
                    ' expects even though two characters are used up in this pass.
                    st = st.Remove(0, 1)
                End If
                syu = hankakux
                ' sumi and hankakux start again from zero on the new line, and the pen returns to
                ' xx with no indent.
                sumi = 0
                ' yy moves down by the 40 px pitch. Rows placed below img's 600 px height fall
                ' outside the bitmap.
                yy = yy + y
                hankakux = 0
            End If
            ' Every pass drops exactly one leading character from st. Because of the padding added
            ' by the group branches, this Remove does not run on an empty string.
            st = st.Remove(0, 1)
        Next

        ' Only the scratch bitmap and its Graphics are freed. g stays open for later calls.
        fg.Dispose()
        fimg.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout routine as gyou2, drawing onto g3 (the 230×600 bitmap) instead of g. Keep the
    ''' two in step.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' The locals match gyou2 one for one, and so does their use, so a change to one routine
        ' can be copied to the other line by line.
        Dim hankakux, zikan, x, y, sumi, syu, sokax, hankaku, buf1, buf2, x1 As Integer
        Dim f, f1, f2 As String
        Dim fimg As New Bitmap(50, 100)
        Dim fg As Graphics = Graphics.FromImage(fimg)

        y = 40
        ' Rows start 12 px below the caller's yy, as in gyou2. With img3 only 230 px wide and xx =
        ' 0, the 27 * su wrap limit stays inside the bitmap only while su is 8 or less, since 27 *
        ' 8 = 216.
        yy = 12 + yy
        hankakux = 0
        sumi = 0
        ' The pass count is read from st once, and the group branches below pad st so that this
        ' count stays valid.
        For zaseki As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Letters are raised 4 px and advance 15 px, or 22 px for m and w, exactly as in
                ' gyou2.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + hankakux, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    hankakux = hankakux + 22
                Else
                    hankakux = hankakux + 15
                End If
                sumi = sumi + 1
            Else

                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + hankakux + 3, yy)
                    hankakux = hankakux + 12 '変更
                    sumi = sumi + 1
                Else
                    ' The brackets reuse the same per-call scratch bitmap and are stretched to
                    ' double height onto g3.
                    If Strings.Left(st, 1) = "Í" Then
                        fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        fg.DrawString("(", fnt, Brushes.Black, -7, 0)
                        g3.DrawImage(fimg, xx + hankakux + 5, yy - 12, 50, 200)
                        hankakux = hankakux + 14 - 3
                        sumi = sumi + 1
                    Else
                        If Strings.Left(st, 1) = "Ì" Then
                            fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            fg.DrawString(")", fnt, Brushes.Black, -4, 0)
                            g3.DrawImage(fimg, xx + hankakux + 3, yy - 12, 50, 200)
                            hankakux = hankakux + 14 - 5 + 3
                            sumi = sumi + 1
                        Else
                            If Strings.Left(st, 1) = "Ú" Then
                                fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                fg.DrawString("{", fnt, Brushes.Black, -7, 0)
                                g3.DrawImage(fimg, xx + hankakux + 5, yy - 12, 50, 200)
                                hankakux = hankakux + 14 - 3
                                sumi = sumi + 1
                            Else
                                If Strings.Left(st, 1) = "Ù" Then
                                    fg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    fg.DrawString("}", fnt, Brushes.Black, -4, 0)
                                    g3.DrawImage(fimg, xx + hankakux + 3, yy - 12, 50, 200)
                                    hankakux = hankakux + 14 - 5 + 3
                                    sumi = sumi + 1
                                Else
                                    ' &text& radical; see the worked numbers in gyou2: "12"
                                    ' advances 56 px and adds 3 units.
                                    If Strings.Left(st, 1) = "&" Then
                                        ' A missing closing & makes IndexOf return -1, and
                                        ' Strings.Left then throws, the same as in gyou2.
                                        st = st.Remove(0, 1) + "   "
                                        buf1 = st.IndexOf("&")
                                        f = Strings.Left(st, buf1)
                                        f2 = ""
                                        For hokan As Integer = 1 To f.Length + 2
                                            f2 = f2 & " "
                                        Next
                                        st = st.Remove(0, buf1) & f2
                                        g3.DrawString("√", fnt, Brushes.Black, xx + hankakux + 3, yy)
                                        g3.DrawString(f, fnt, Brushes.Black, xx + hankakux + 3 + 19, yy)
                                        hankakux = hankakux + f.Length * 16 + 24
                                        sumi = sumi + f.Length + 1
                                        g3.DrawLine(pen1b, xx + hankakux - f.Length * 16, yy + 1, xx + hankakux, yy + 1)
                                    Else
                                        If Strings.Left(st, 1) = "@" Then
                                            ' The @ group is drawn in one call at 16 px per
                                            ' character, and markup inside it is not read.
                                            st = st.Remove(0, 1) + "   "
                                            buf1 = st.IndexOf("@")
                                            f = Strings.Left(st, buf1)
                                            f2 = ""
                                            For hoka As Integer = 1 To f.Length + 2
                                                f2 = f2 & " "
                                            Next
                                            st = st.Remove(0, buf1) & f2
                                            g3.DrawString(f, fnt, Brushes.Black, xx + hankakux + 3, yy)
                                            hankakux = hankakux + f.Length * 16
                                            sumi = sumi + f.Length
                                        Else
                                            If Strings.Left(st, 1) = "¢" Then
                                                st = st.Remove(0, 1) + "   "
                                                buf1 = st.IndexOf("¢")
                                                f = Strings.Left(st, buf1)
                                                f2 = ""
                                                For hoka As Integer = 1 To f.Length + 2
                                                    f2 = f2 & " "
                                                Next
                                                st = st.Remove(0, buf1) & f2
                                                g3.DrawString(f, fnt, Brushes.Black, xx + hankakux + 3, yy)
                                                hankakux = hankakux + f.Length * 16
                                                sumi = sumi + f.Length
                                                ' The arc's 24 px box for n characters starts at the
                                                ' pen's old position plus 8n - 8, as traced in
                                                ' gyou2.
                                                g3.DrawArc(pen1b, xx + hankakux - f.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                ' The stacked ± is 17 px wide and costs one unit.
                                                If Strings.Left(st, 1) = "Æ" Then
                                                    g3.DrawString("+", fnt, Brushes.Black, xx + hankakux + 3, yy - 2)
                                                    g3.DrawString("-", fnt, Brushes.Black, xx + hankakux + 3, yy + 8)
                                                    hankakux = hankakux + 17
                                                    sumi = sumi + 1
                                                Else
                                                    If Strings.Left(st, 1) = "^" Then
                                                        g3.DrawString("2", fntt, Brushes.Black, xx + hankakux + 3, yy)
                                                        hankakux = hankakux + 12 '変更
                                                        sumi = sumi + 1
                                                    Else
                                                        ' Ò and Ó raise the small digit to the numerator row
                                                        ' at yy - 12.
                                                        If Strings.Left(st, 1) = "Ò" Then
                                                            g3.DrawString("2", fntt, Brushes.Black, xx + hankakux + 3, yy - 12)
                                                            hankakux = hankakux + 12 '変更
                                                            sumi = sumi + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                g3.DrawString("3", fntt, Brushes.Black, xx + hankakux + 3, yy - 12)
                                                                hankakux = hankakux + 12 '変更
                                                                sumi = sumi + 1
                                                            Else
                                                                ' #numerator/denominator# fraction, laid out exactly
                                                                ' as in gyou2.
                                                                If Strings.Left(st, 1) = "#" Then   '分数を作る
                                                                    ' For "#1/2#", f1 becomes "1" and f2 becomes "2",
                                                                    ' and st is left starting with the closing #. A
                                                                    ' group without / or without a closing # throws.
                                                                    st = st.Remove(0, 1) + "  "
                                                                    buf1 = st.IndexOf("/")
                                                                    f1 = Strings.Left(st, buf1)
                                                                    st = st.Remove(0, buf1 + 1) + "                   　  "
                                                                    buf1 = st.IndexOf("#")
                                                                    f2 = Strings.Left(st, buf1)
                                                                    st = st.Remove(0, buf1) + "                    　 "
                                                                    hankakux = hankakux + 2
                                                                    ' Only a numerator of exactly "0" takes this
                                                                    ' shortcut, and the denominator is then ignored.
                                                                    If f1 = "0" Then
                                                                        g3.DrawString("0", fnt, Brushes.Black, xx + hankakux, yy)
                                                                        hankakux = hankakux + 15
                                                                        sumi = sumi + 1                  '0　のときは分数を表さず
                                                                    Else
                                                                        ' A denominator of exactly "1" draws the numerator
                                                                        ' alone at 15 px per character.
                                                                        If f2 = "1" Then
                                                                            g3.DrawString(f1, fnt, Brushes.Black, xx + hankakux, yy)
                                                                            hankakux = hankakux + f1.Length * 15
                                                                            sumi = sumi + f1.Length
                                                                        Else
                                                                            If f1.Length < f2.Length Then '1の長さが２より小さい時
                                                                                ' The denominator is longer here, so it starts at
                                                                                ' the fraction's left edge and the numerator is
                                                                                ' shifted by sokax.
                                                                                sokax = (f2.Length - f1.Length) * 7
                                                                                x = xx + hankakux + 5
                                                                                syu = 0
                                                                                x1 = 0
                                                                                buf1 = 0
                                                                                buf2 = 0
                                                                                hankaku = 0
                                                                                For zaseki1 As Integer = 0 To f1.Length - 1
                                                                                    If f1.Substring(zaseki1, 1) = "√" Then
                                                                                        g3.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                                                                                        x1 = x + 15 + 5
                                                                                        x = x + 15 + 2
                                                                                        syu = 6
                                                                                        buf2 = 2
                                                                                    Else
                                                                                        If f1.Substring(zaseki1, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fnt, Brushes.Black, x + sokax, yy - 14)
                                                                                            g3.DrawString("-", fnt, Brushes.Black, x + sokax, yy - 4)
                                                                                            x = x + 17 - 3
                                                                                        Else
                                                                                            If f1.Substring(zaseki1, 1) = "^" Then
                                                                                                g3.DrawString("2", fntt, Brushes.Black, x + sokax + 4, yy - 12)
                                                                                                x = x + 10

                                                                                            Else
                                                                                                If f1.Substring(zaseki1, 1) >= "a" And f1.Substring(zaseki1, 1) <= "z" Then
                                                                                                    g3.DrawString(f1.Substring(zaseki1, 1), fntcc, Brushes.Black, x + sokax, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(f1.Substring(zaseki1, 1), fnt, Brushes.Black, x + sokax, yy - 12)
                                                                                                End If
                                                                                                x = x + 17 - 3
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    If syu = 6 Then
                                                                                        If f1.Substring(zaseki1, 1) = "+" Or f1.Substring(zaseki1, 1) = "-" Then
                                                                                            hankaku = x + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next

                                                                                For zaseki1 As Integer = 0 To f2.Length - 1
                                                                                    If f2.Substring(zaseki1, 1) >= "a" And f2.Substring(zaseki1, 1) <= "z" Then
                                                                                        g3.DrawString(f2.Substring(zaseki1, 1), fntcc, Brushes.Black, xx + hankakux + 5 + 15 * zaseki1, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g3.DrawString(f2.Substring(zaseki1, 1), fnt, Brushes.Black, xx + hankakux + 5 + 15 * zaseki1, 23 + yy - 12)
                                                                                    End If
                                                                                Next
                                                                                zikan = f2.Length * 13 + 5
                                                                                ' The bar spans zikan + 13 - 5 px. For a
                                                                                ' two-character denominator that is 31 + 8 = 39 px.
                                                                                g3.DrawLine(pen1b, xx + hankakux + 5, 25 + yy - 12, xx + hankakux + zikan + 13, 25 + yy - 12)
                                                                                hankakux = hankakux + zikan + 7 + 5 '分数の中の数字の長さの調整0524
                                                                                sumi = sumi + f2.Length + 1


                                                                            Else                                   '1の長さが２より大きい時
                                                                                ' Here the numerator is at least as long as the
                                                                                ' denominator, so the denominator is shifted right
                                                                                ' instead.
                                                                                sokax = (f1.Length - f2.Length) * 7
                                                                                x = xx + hankakux + 5
                                                                                syu = 0
                                                                                x1 = 0
                                                                                buf1 = 0
                                                                                buf2 = 0
                                                                                hankaku = 0
                                                                                For zaseki1 As Integer = 0 To f1.Length - 1
                                                                                    ' A √ widens the bar by syu = 6 and shifts the
                                                                                    ' denominator by buf2 = 2, as in gyou2.
                                                                                    If f1.Substring(zaseki1, 1) = "√" Then
                                                                                        g3.DrawString("√", fnt, Brushes.Black, x, yy - 12)
                                                                                        x1 = x + 15 + 5
                                                                                        x = x + 15 + 2
                                                                                        syu = 6
                                                                                        buf2 = 2
                                                                                    Else
                                                                                        If f1.Substring(zaseki1, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fnt, Brushes.Black, x, yy - 14)
                                                                                            g3.DrawString("-", fnt, Brushes.Black, x, yy - 4)
                                                                                            x = x + 14
                                                                                        Else
                                                                                            If f1.Substring(zaseki1, 1) = "^" Then
                                                                                                g3.DrawString("2", fntt, Brushes.Black, x + 4, yy - 12)
                                                                                                x = x + 10
                                                                                            Else
                                                                                                If f1.Substring(zaseki1, 1) >= "a" And f1.Substring(zaseki1, 1) <= "z" Then
                                                                                                    g3.DrawString(f1.Substring(zaseki1, 1), fntcc, Brushes.Black, x, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(f1.Substring(zaseki1, 1), fnt, Brushes.Black, x, yy - 12)
                                                                                                End If
                                                                                                x = x + 17 - 3
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    If syu = 6 Then
                                                                                        If f1.Substring(zaseki1, 1) = "+" Or f1.Substring(zaseki1, 1) = "-" Then
                                                                                            hankaku = x + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' The overline stops before the first + or - after
                                                                                ' the √ when there is one, and otherwise at the end
                                                                                ' of the numerator.
                                                                                If syu = 6 Then
                                                                                    buf1 = x + 5
                                                                                    If buf1 > hankaku And hankaku > 0 Then
                                                                                        g3.DrawLine(pen1b, x1, yy - 11, hankaku, yy - 11)
                                                                                    Else
                                                                                        g3.DrawLine(pen1b, x1, yy - 11, buf1, yy - 11)
                                                                                    End If
                                                                                End If
                                                                                For zaseki1 As Integer = 0 To f2.Length - 1
                                                                                    If f2.Substring(zaseki1, 1) >= "a" And f2.Substring(zaseki1, 1) <= "z" Then
                                                                                        g3.DrawString(f2.Substring(zaseki1, 1), fntcc, Brushes.Black, xx + hankakux + 5 + sokax + buf2 + 15 * zaseki1, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g3.DrawString(f2.Substring(zaseki1, 1), fnt, Brushes.Black, xx + hankakux + 5 + sokax + buf2 + 15 * zaseki1, 23 + yy - 12)
                                                                                    End If
                                                                                Next
                                                                                zikan = f1.Length * 14 + 5
                                                                                ' For "√3+1" the bar runs 69 px, from S + 5 to S +
                                                                                ' 74, where S = xx + hankakux.
                                                                                g3.DrawLine(pen1b, xx + hankakux + 5, 25 + yy - 12, xx + hankakux + zikan + 7 + syu, 25 + yy - 12)
                                                                                hankakux = hankakux + zikan + 7 + 5 + syu - 5   '√の有無の分幅を調整0723
                                                                                sumi = sumi + f1.Length + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Else
                                                                    ' Any other character is drawn as it is and costs 14
                                                                    ' px and one unit if it is single-byte in Shift_JIS,
                                                                    ' or 28 px and two units if not.
                                                                    g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + hankakux, yy)
                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then 'LenB(８)=1
                                                                        hankakux = hankakux + 14  '半角カナ
                                                                        sumi = sumi + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "°" Then

                                                                            hankakux = hankakux + 12 '半角カナ
                                                                        Else
                                                                            hankakux = hankakux + 28  '全角
                                                                        End If

                                                                        sumi = sumi + 2
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
            ' Same wrap rule as gyou2: with su = 15, the line breaks after 30 units or past 405
            ' px.
            If sumi >= su * 2 Or hankakux > (27 * su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' Closing punctuation that would start the next line is placed at the end of
                    ' this one instead.
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + hankakux, yy)
                    ' The space and the Remove move the punctuation to the front, where the
                    ' end-of-pass Remove uses it up.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                syu = hankakux
                sumi = 0
                ' yy moves down 40 px. img3 is 600 px tall, so about fourteen rows fit below a
                ' start at yy = 0.
                yy = yy + y
                hankakux = 0
            End If
            st = st.Remove(0, 1)
        Next

        ' The scratch bitmap is freed, and g3 stays open.
        fg.Dispose()
        fimg.Dispose()
    End Sub
    ''' <summary>
    ''' Slot n stores its first equation at index n and its second at n + 30, so the twenty slots
    ''' use indices 1-20 and 31-50. monkotas uses the same layout for the two answer parts.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' Fills the twenty slots from the codes chosen in ComboBox1-20. For each slot it asks kensaku
    ''' for a newly generated pair of equations with their answers, and asks again while the
    ''' pair equals one already stored.
    ''' </summary>
    Sub mon1()
        ' buf2 is the storage index, buf3 is the slot count, buf is the code read from a slot's
        ' ComboBox and buf1 is the duplicate-check key.
        Dim buf2, buf3 As Integer
        Dim buf, buf1 As String
        Dim monn1, monn2, monn3, monn4 As String
        ' s is replaced by the array kensaku returns on every try.
        Dim s(4) As String
        Dim kioks As Boolean
        buf = ""
        ' Twenty slots, one for each of ComboBox1 to ComboBox20.
        buf3 = 20

        ' Only indices 1-20 are cleared here. Indices 31-50 are overwritten slot by slot below.
        For zz As Integer = 1 To buf3
            mondai(zz) = ""
        Next
        ' buf2 starts at 0 and is raised before its first use, so the first slot goes to index 1.
        buf2 = 0
        ' buf2 rises in step with ii, so slot ii is always written at index ii.
        For ii As Integer = 1 To buf3
            buf2 = buf2 + 1

            ' The Do body always runs at least once. It repeats only while the newly returned pair
            ' matches one already stored, and each repeat calls the generator again.
            Do
                monn1 = ""
                monn2 = ""
                monn3 = ""
                monn4 = ""
                ' kioks is cleared on every try, so only the newest pair decides whether to try
                ' again.
                kioks = False
                ' Slot ii reads ComboBox ii. Every Case runs the same steps, from reading the code
                ' to copying kensaku's four results into monn1 to monn4.
                Select Case ii
                    Case 1
                        buf = ComboBox1.Text
                        ' kensaku runs the generator for the code each time it is called, so a
                        ' retry gets a newly generated pair instead of the same one.
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 2
                        buf = ComboBox2.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 3
                        buf = ComboBox3.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 4
                        buf = ComboBox4.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 5
                        buf = ComboBox5.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 6
                        buf = ComboBox6.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 7
                        buf = ComboBox7.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 8
                        buf = ComboBox8.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 9
                        buf = ComboBox9.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 10
                        buf = ComboBox10.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 11
                        buf = ComboBox11.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 12
                        buf = ComboBox12.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 13
                        buf = ComboBox13.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 14
                        buf = ComboBox14.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 15
                        buf = ComboBox15.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 16
                        buf = ComboBox16.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 17
                        buf = ComboBox17.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 18
                        buf = ComboBox18.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 19
                        buf = ComboBox19.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                    Case 20
                        buf = ComboBox20.Text
                        s = kensaku(buf)
                        monn1 = s(0)
                        monn2 = s(1)
                        monn3 = s(2)
                        monn4 = s(3)
                End Select
                ' A slot that repeats both equations of a stored slot is drawn again. An empty key,
                ' which is what an unknown code returns, never counts as a duplicate, so that slot
                ' is stored empty instead of being retried.
                buf1 = monn1 & monn2
                ' Indices 1-19 are scanned. Entries not yet filled in this run are empty and
                ' cannot match a non-empty key.
                For ss As Integer = 1 To buf3 - 1
                    ' If slot 3 gets the same two equations as slot 1, both mondai(1) and
                    ' mondai(31) match, kioks becomes True and slot 3 is tried again. A pair that
                    ' matches only one equation of a stored slot is kept.
                    If monn1 = mondai(ss) And monn2 = mondai(ss + 30) And buf1 <> "" Then
                        ' One match is enough. The flag is not cleared inside this scan and is
                        ' reset only at the top of the next try.
                        kioks = True
                    End If
                Next
            Loop While kioks = True
            ' The loop has ended without a match, so this pair is stored together with its two
            ' answer parts.
            mondai(buf2) = monn1
            ' The second equation is stored 30 places higher, so for slot 20 it lands at index 50.
            mondai(buf2 + 30) = monn2
            ' The two answer parts are stored in monkotas with the same index pattern as the
            ' equations.
            monkotas(buf2) = monn3
            monkotas(buf2 + 30) = monn4
        Next
    End Sub
    ''' <summary>
    ''' Maps a code to its generator: A codes to Form11, B codes to Form21, C codes to Form31. The
    ''' generator runs on that form's default instance, and dai1, dai2, kota1 and kota2 are read
    ''' straight after the call. Any other code, including an empty one, returns four empty strings.
    ''' </summary>
    Public Function kensaku(ByVal st As String) As String()
        ' buf1 to buf4 start empty and stay empty when no Case matches.
        Dim buf1, buf2, buf3, buf4 As String
        ' f(4) has five elements. Only 0-3 are filled, and callers read only those.
        Dim f(4) As String
        ' The buffers are set before the Select, so every path returns four non-Nothing strings.
        buf1 = ""
        buf2 = ""
        buf3 = ""
        buf4 = ""

        ' The whole code is compared with each label, so the combo text must be one of the listed
        ' codes exactly for any generator to run.
        Select Case st
            ' A1 to A7 call renritu01 to renritu07 on Form11, and then its four output fields are
            ' read.
            Case "A1"
                Form11.renritu01()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2
            Case "A2"
                Form11.renritu02()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2
            Case "A3"
                Form11.renritu03()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2
            Case "A4"
                Form11.renritu04()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2
            Case "A5"
                Form11.renritu05()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2
            Case "A6"
                Form11.renritu06()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2
            Case "A7"
                Form11.renritu07()

                buf1 = Form11.dai1
                buf2 = Form11.dai2
                buf3 = Form11.kota1
                buf4 = Form11.kota2

            ' B1 to B7 call renritu11 to renritu17 on Form21, and then its four output fields are
            ' read.
            Case "B1"
                Form21.renritu11()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2
            Case "B2"
                Form21.renritu12()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2
            Case "B3"
                Form21.renritu13()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2
            Case "B4"
                Form21.renritu14()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2
            Case "B5"
                Form21.renritu15()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2
            Case "B6"
                Form21.renritu16()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2
            Case "B7"
                Form21.renritu17()

                buf1 = Form21.dai1
                buf2 = Form21.dai2
                buf3 = Form21.kota1
                buf4 = Form21.kota2

            ' C1 to C7 call renritu21 to renritu27 on Form31, and then its four output fields are
            ' read.
            Case "C1"
                Form31.renritu21()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            Case "C2"
                Form31.renritu22()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            Case "C3"
                Form31.renritu23()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            Case "C4"
                Form31.renritu24()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            Case "C5"
                Form31.renritu25()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            Case "C6"
                Form31.renritu26()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            Case "C7"
                Form31.renritu27()

                buf1 = Form31.dai1
                buf2 = Form31.dai2
                buf3 = Form31.kota1
                buf4 = Form31.kota2
            ' No generator runs here, and the buffers keep their empty values.
            Case Else

        End Select
        ' The order is fixed: first equation, second equation, then the two answer parts. mon1
        ' reads them as s(0) to s(3).
        f(0) = buf1
        f(1) = buf2
        f(2) = buf3
        f(3) = buf4
        ' Assigning to the function name sets the value that is returned.
        kensaku = f
    End Function
    Public za(100) As String
    ''' <summary>
    ''' These public fields have the same names as the Form11, Form21 and Form31 fields that kensaku
    ''' reads, but kensaku reads those forms' fields and never these.
    ''' </summary>
    Public dai, kota, dai1, dai2, zan1, zan2 As String
    Public kota1, kota2, kota11, kota22 As String
    ''' <summary>
    ''' The problems are generated first so the print forms see the new set. Each print form is
    ''' closed before Show, so Show opens a newly built form instead of bringing back the window
    ''' already on screen.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
        ' Form36 is closed and shown again only after mon1 has finished, so it is rebuilt from the
        ' new mondai and monkotas contents. Form37 follows in the same way.
        Form36.Close()
        Form36.Show()
        Form37.Close()
        Form37.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes both print forms.
    ''' </summary>
    Private Sub Form35_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form36.Close()
        Form37.Close()

    End Sub

    ''' <summary>
    ''' Copies a group's chosen code into the four slots of its row: Button2 fills slots 1-4,
    ''' Button3 5-8, Button4 9-12, Button5 13-16 and Button10 17-20.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Only the Text is copied, so a code typed into the group box that is not in the list
        ' passes into the slots unchanged.
        ComboBox1.Text = ComboBox31.Text
        ComboBox2.Text = ComboBox31.Text
        ComboBox3.Text = ComboBox31.Text
        ComboBox4.Text = ComboBox31.Text
    End Sub

    ''' <summary>
    ''' ComboBox32 sets slots 5 to 8. Slots outside this row keep their current codes.
    ''' </summary>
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

    ''' <summary>
    ''' ComboBox39 is the selector for the last row, slots 17 to 20.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ComboBox17.Text = ComboBox39.Text
        ComboBox18.Text = ComboBox39.Text
        ComboBox19.Text = ComboBox39.Text
        ComboBox20.Text = ComboBox39.Text
    End Sub

    ''' <summary>
    ''' Saves the twenty slot codes as one comma-separated line to the file named in ComboBox37,
    ''' inside the datar31 folder.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' sr starts as Nothing so that the Finally block can tell whether the file was ever
        ' opened.
        Dim sr As StreamWriter = Nothing
        Dim d As String
        ' GetFullPath resolves against the current working directory, not the folder of the
        ' executable. The data folder therefore moves if the program is started from somewhere
        ' else.
        d = IO.Path.GetFullPath(".\datar31\")
        ' The folder is checked before the file name, so a missing folder is created even when the
        ' save is then refused for an empty name.
        If System.IO.Directory.Exists(d) = False Then
            '存在しない場合、すべてのディレクトリを作成します。

            MessageBox.Show("フォルダー[" & d & "]は存在しませんので，作成します。")
            ' CreateDirectory also creates any missing parent folders.
            System.IO.Directory.CreateDirectory(d)
        End If


        ' An empty name is refused. Any other text is used as the file name as typed, with no
        ' extension added.
        If ComboBox37.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else

            ' The writer is opened inside Try, so a failure to open the file is reported in the
            ' same way as a failure to write.
            Try
                ' False overwrites an existing file of the same name. The Shift_JIS encoding here
                ' must match the one used in Button9_Click.
                sr = New StreamWriter(d & ComboBox37.Text, False,
                System.Text.Encoding.GetEncoding("shift_jis"))

                '1行目の書き込み
                sr.Write(ComboBox1.Text & ",")
                ' The twenty codes go on one line, each followed by a comma, with no line break,
                ' for example "C1,C1,...,C5,". Split on commas this gives 21 fields, the last one
                ' empty, and the loader reads only the first 20.
                sr.Write(ComboBox2.Text & ",")
                sr.Write(ComboBox3.Text & ",")
                sr.Write(ComboBox4.Text & ",")
                sr.Write(ComboBox5.Text & ",")
                sr.Write(ComboBox6.Text & ",")
                sr.Write(ComboBox7.Text & ",")

                sr.Write(ComboBox8.Text & ",")
                sr.Write(ComboBox9.Text & ",")
                sr.Write(ComboBox10.Text & ",")
                sr.Write(ComboBox11.Text & ",")
                sr.Write(ComboBox12.Text & ",")
                sr.Write(ComboBox13.Text & ",")
                sr.Write(ComboBox14.Text & ",")
                sr.Write(ComboBox15.Text & ",")
                sr.Write(ComboBox16.Text & ",")
                sr.Write(ComboBox17.Text & ",")
                sr.Write(ComboBox18.Text & ",")
                sr.Write(ComboBox19.Text & ",")
                sr.Write(ComboBox20.Text & ",")


            Catch ex As Exception
                ' Any failure, such as an invalid file name or a denied path, is reported here,
                ' and no other action is taken.
                MessageBox.Show(ex.Message, "保存できませんでした。")

            Finally
                '閉じる
                If Not sr Is Nothing Then
                    ' Close flushes the buffered text to the file, and the Dispose after it has no
                    ' further effect on a writer that is already closed.
                    sr.Close()
                    sr.Dispose()
                End If

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads twenty slot codes from the file named in ComboBox38 and places them in ComboBox1 to
    ''' ComboBox20.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim d As String
        Dim sr As StreamReader = Nothing
        ' This handler does not create the folder. A missing folder or file raises an exception,
        ' and the Catch reports it.
        d = IO.Path.GetFullPath(".\datar31\")
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            ' The selected name is appended to the folder path as it stands, matching how Button8
            ' builds the path when saving.
            d = d & ComboBox38.Text
            ' Opening, reading and assigning all happen inside Try, so any of them failing ends
            ' the load at that point.
            Try
                'Shift JISで読み込む
                sr = New StreamReader(d,
                    System.Text.Encoding.GetEncoding("shift_jis"))

                ' Only the first line is read. An empty file makes ReadLine return Nothing, and a
                ' line with fewer than 20 fields throws part way through. Both cases land in the
                ' Catch, and slots already assigned keep their new codes.
                Dim buf As String() = sr.ReadLine().Split(","c)

                ' Fields are written to Text, so a code that is not in the list is accepted as it
                ' stands. kensaku then yields empty problems for it.
                ComboBox1.Text = buf(0)
                ' Field n goes to ComboBox n + 1. The 21st field, left empty by the trailing
                ' comma, is never read.
                ComboBox2.Text = buf(1)
                ComboBox3.Text = buf(2)
                ComboBox4.Text = buf(3)
                ComboBox5.Text = buf(4)
                ComboBox6.Text = buf(5)
                ComboBox7.Text = buf(6)
                ComboBox8.Text = buf(7)
                ComboBox9.Text = buf(8)
                ComboBox10.Text = buf(9)
                ComboBox11.Text = buf(10)
                ComboBox12.Text = buf(11)
                ComboBox13.Text = buf(12)
                ComboBox14.Text = buf(13)
                ComboBox15.Text = buf(14)
                ComboBox16.Text = buf(15)
                ComboBox17.Text = buf(16)
                ComboBox18.Text = buf(17)
                ComboBox19.Text = buf(18)
                ' A line with more than 21 fields loads without error, and everything after the
                ' twentieth field is ignored.
                ComboBox20.Text = buf(19)


            Catch ex As Exception
                ' The message shows the exception text. Slots assigned before the failure keep
                ' their new codes.
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                ' The reader is closed only if the constructor succeeded and assigned it.
                If Not sr Is Nothing Then
                    sr.Close()
                    sr.Dispose()
                End If
            End Try
        End If


    End Sub

    ''' <summary>
    ''' The file list is rebuilt on every mouse move over the box, and the data folder is created if
    ''' it is missing. Both handlers fill both the save and the load boxes.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        ' Runs on every mouse move over the save box, so the folder is listed many times while the
        ' pointer moves.
        Dim d As String
        Dim files As String()
        ' The path resolves against the current working directory, the same way as in Button8 and
        ' Button9, so all of them use the same folder.
        d = IO.Path.GetFullPath(".\datar31\")
        If System.IO.Directory.Exists(d) = False Then
            '存在しない場合、すべてのディレクトリを作成します。

            MessageBox.Show("フォルダー[" & d & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(d)
        End If

        ' Both lists are emptied before they are refilled, so repeated mouse moves do not pile up
        ' duplicate names.
        ComboBox37.Items.Clear()
        ComboBox38.Items.Clear()
        ' GetFiles returns full paths and lists only files, not subfolders. GetFileName cuts each
        ' one down to the bare name that the save and load handlers append to the folder.
        files = Directory.GetFiles(d)

        For Each file As String In files
            'ファイル名の取得 
            ComboBox37.Items.Add(Path.GetFileName(file))
        Next

        ' The folder is read a second time to fill the load list.
        files = Directory.GetFiles(d)
        For Each file As String In files
            'ファイル名の取得 
            ComboBox38.Items.Add(Path.GetFileName(file))
        Next
    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox37_MouseMove.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        ' Identical body to ComboBox37_MouseMove: it creates the folder if needed and refills both
        ' lists.
        Dim d As String

        Dim files As String()
        ' The path resolves against the current working directory, the same way as in the other
        ' handlers.
        d = IO.Path.GetFullPath(".\datar31\")
        If System.IO.Directory.Exists(d) = False Then
            '存在しない場合、すべてのディレクトリを作成します。

            MessageBox.Show("フォルダー[" & d & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(d)
        End If

        ComboBox37.Items.Clear()
        ComboBox38.Items.Clear()
        files = Directory.GetFiles(d)

        For Each file As String In files
            'ファイル名の取得 
            ComboBox37.Items.Add(Path.GetFileName(file))
        Next

        files = Directory.GetFiles(d)
        For Each file As String In files
            'ファイル名の取得 
            ComboBox38.Items.Add(Path.GetFileName(file))
        Next
    End Sub

    ''' <summary>
    ''' Replaces the design-time items with the 21 codes kensaku handles, for the twenty slots and
    ''' the five group selectors.
    ''' </summary>
    Private Sub Form35_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The lists are emptied first so that each box holds only the codes added below.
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

        ' Every code in this list needs a matching Case in kensaku. A code without one produces
        ' empty problems.
        Dim mymon() As String = New String() {"C1", "C2", "C3", "C4", "C5", "C6", "C7",
                                     "B1", "B2", "B3", "B4", "B5", "B6", "B7", "A1", "A2", "A3", "A4", "A5", "A6", "A7"}

        ' The drop-down shows the codes in array order, C1 to C7, then B1 to B7, then A1 to A7.
        ComboBox1.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox2.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox3.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox4.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox5.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox6.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox7.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox8.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox9.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox10.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox11.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox12.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox13.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox14.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox15.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox16.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox17.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox18.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox19.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox20.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox31.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox32.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox33.Items.AddRange(mymon)         'コンボボックスに追加
        ComboBox34.Items.AddRange(mymon)         'コンボボックスに追加
        ' The five group selectors get the same list as the slots, so anything they copy into a
        ' row is a code that kensaku handles.
        ComboBox39.Items.AddRange(mymon)         'コンボボックスに追加
    End Sub


End Class
