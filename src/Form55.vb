' Lets the user assign one of 35 codes (A1 to E7) to each of twenty ComboBox slots, then turns
' those choices into paired strings by calling routines on Form11, Form21, Form31, Form41 and
' Form51 through kensaku, with mon1 storing the results in the public arrays mondai and monkotas.
' Button1 runs mon1 and then reopens Form56 and Form57, so those forms are loaded only after the
' arrays are filled. The twenty slot choices can be saved to and reloaded from a one-line,
' comma-separated Shift_JIS file in the datar51 folder under the current directory. gyou2 and
' gyou23 lay out a string written in a small markup of single marker characters (fractions,
' radicals, raised digits, stacked signs, tall brackets) onto the bitmaps img and img3, wrapping
' lines by a column count and a pixel width. The two layout routines share the fonts, pens and
' Graphics objects declared as fields, and the selection code shares the public arrays.
Imports System.Drawing.Printing 'PrintDocumentオブジェクトを使うのに必要
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class Form55
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)
    ''' <summary>
    ''' img is the bitmap gyou2 draws on through g, and it is public, so other code can take the
    ''' finished picture from it.
    ''' </summary>
    Public img As New Bitmap(1300, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3, drawn on through g3, is the target of gyou23; at 230 pixels wide it takes much shorter
    ''' lines than img.
    ''' </summary>
    Public img3 As New Bitmap(230, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' In the layout routines, fnt is the font for ordinary glyphs, fractions and radicals, fntcc
    ''' is the italic font for the letters a to z, and fntt is the small font for the raised or
    ''' inline digits.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b is the 1-pixel pen that gyou2 and gyou23 use for fraction bars, radical overlines and
    ''' the arc drawn by the ¢ marker.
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
    ''' mon1 fills monkotas at index i and i + 30 for slots 1 to 20, so entries 21 to 30 and above
    ''' 50 are never written by the code shown.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    ''' <summary>
    ''' mon1 keeps the first string of each slot at indexes 1 to 20 and the second at 31 to 50; the
    ''' offset of 30 keeps the two halves apart because there are at most 20 slots.
    ''' </summary>
    Public mondai(120) As String
    Public monnum As Integer
    Public dai As String
    Public kota As String
    Public dai1 As String
    Public dai2 As String
    Public zan1 As String
    Public zan2 As String
    Public za(100) As String
    Public kota1 As String
    Public kota2 As String
    Public kota11 As String
    Public kota22 As String

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS; for one character this tells half-width (1
    ''' byte, equal to its Length) from full-width (2 bytes), which gyou2 uses to choose a glyph's
    ''' advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length; for example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        End If

        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' sLeft("abcde", 3) gives "abc".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength > stTarget.Length Then
            Return stTarget
        End If

        Return stTarget.Substring(0, iLength)
    End Function

    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x As Integer
        Dim n As Integer
        Dim kugiri As Integer
        Dim lokori As Integer
        Dim kugiri3 As Integer
        Dim cut2 As Integer
        Dim kuri As Integer
        Dim fron As String
        Dim bak As String
        Dim kara As Integer
        ' ita is a 50×100 scratch bitmap for a single bracket glyph; it is stretched when copied
        ' so the bracket is twice as tall as normal text.
        Dim ita As Bitmap = New Bitmap(50, 100)
        Dim itag As Graphics = Graphics.FromImage(ita)
        Dim itax As Integer
        Dim nn As Integer
        Dim ww As Integer
        Dim kk As Integer
        Dim cut As Integer
        Dim work1 As String, work2 As String
        Dim kugiryou As Integer

        ' Lines are 40 pixels apart, and the 12-pixel shift of yy leaves room above the first line
        ' for fraction numerators, which are drawn 12 pixels above the baseline.
        kugiryou = 40
        yy = 12 + yy
        x = 0
        n = 0
        ' The loop count is fixed from the original length because VB evaluates the To bound once;
        ' every pass removes at least one leading character, and multi-character markers pad st
        ' with spaces so that Remove(0, 1) never runs on an empty string before the passes end.
        For i As Integer = 1 To st.Length
            ' The letters a to z use the italic font, moved 4 pixels up to line up with fnt; m and
            ' w advance 22 pixels and the others 15, and each counts as one column.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                n = n + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(ita, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(ita, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(ita, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(ita, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                n = n + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                ww = st.IndexOf("&")
                work1 = Strings.Left(st, ww)
                work2 = ""
                For sp As Integer = 1 To work1.Length + 2
                    work2 += " "
                Next sp
                ' Cutting st back to the closing & leaves that marker for the Remove at the end of
                ' the pass; the work1.Length + 2 added spaces cover the extra passes that the
                ' fixed loop will still make.
                st = st.Remove(0, ww) + work2
                g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                g.DrawString(work1, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                x = x + work1.Length * 16 + 24
                n = n + work1.Length + 1
                ' The overline covers only the radicand (work1.Length × 16 pixels ending at the
                ' new x), 1 pixel below yy, which puts it near the top of the glyphs.
                g.DrawLine(pen1b, xx + x - work1.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ww = st.IndexOf("@")
                work1 = Strings.Left(st, ww)
                work2 = ""
                For sp As Integer = 1 To work1.Length + 2
                    work2 += " "
                Next sp
                st = st.Remove(0, ww) + work2
                g.DrawString(work1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + work1.Length * 16
                n = n + work1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ww = st.IndexOf("¢")
                work1 = Strings.Left(st, ww)
                work2 = ""
                For sp As Integer = 1 To work1.Length + 2
                    work2 += " "
                Next sp
                st = st.Remove(0, ww) + work2
                g.DrawString(work1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + work1.Length * 16
                n = n + work1.Length
                g.DrawArc(pen1b, xx + x - work1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                n = n + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                kugiri = st.IndexOf("/")
                fron = Strings.Left(st, kugiri)
                ' The padding here and on the next cut (including one full-width space) again
                ' keeps st longer than the number of passes left.
                st = st.Remove(0, kugiri + 1) + "                   　  "
                kugiri = st.IndexOf("#")
                bak = Strings.Left(st, kugiri)
                st = st.Remove(0, kugiri) + "                    　 "
                x = x + 2
                ' A numerator of "0" is drawn as a single 0, and a denominator of "1" draws the
                ' numerator inline at 15 pixels per character; neither of these has a bar.
                If fron = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    n = n + 1
                ElseIf bak = "1" Then
                    g.DrawString(fron, fnt, Brushes.Black, xx + x, yy)
                    x = x + fron.Length * 15
                    n = n + fron.Length
                ElseIf fron.Length < bak.Length Then
                    nn = (bak.Length - fron.Length) * 7
                    itax = xx + x + 5
                    kk = 0
                    cut = 0
                    lokori = 0
                    cut2 = 0
                    kugiri3 = 0
                    ' The numerator sits 12 pixels above the line. √ advances 17 pixels, records
                    ' where an overline would start (cut), sets kk to 6 to widen the bar and sets
                    ' cut2 to 2 to move the denominator, while ^ and Æ give the compact forms used
                    ' inline.
                    For j = 0 To fron.Length - 1
                        If fron.Substring(j, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, itax, yy - 12)
                            cut = itax + 15 + 5
                            itax = itax + 15 + 2
                            kk = 6
                            cut2 = 2
                        ElseIf fron.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, itax + nn, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, itax + nn, yy - 4)
                            itax = itax + 14
                        ElseIf fron.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, itax + nn + 4, yy - 12)
                            itax = itax + 10
                        ElseIf fron.Substring(j, 1) >= "a" And fron.Substring(j, 1) <= "z" Then
                            g.DrawString(fron.Substring(j, 1), fntcc, Brushes.Black, itax + nn, yy - 12 - 5 + 2)
                            itax = itax + 14
                        Else
                            g.DrawString(fron.Substring(j, 1), fnt, Brushes.Black, itax + nn, yy - 12)
                            itax = itax + 14
                        End If
                        ' After a √, the first + or - sets kugiri3 to a point 9 pixels left of the
                        ' new itax, which lets the overline stop before that sign.
                        If kk = 6 Then
                            If fron.Substring(j, 1) = "+" Or fron.Substring(j, 1) = "-" Then
                                kugiri3 = itax + 5 - 14
                            End If
                        End If
                    Next j
                    ' Denominator glyphs sit 11 pixels below the line at a fixed 15-pixel spacing,
                    ' starting at the fraction's left edge.
                    For j = 0 To bak.Length - 1
                        If bak.Substring(j, 1) >= "a" And bak.Substring(j, 1) <= "z" Then
                            g.DrawString(bak.Substring(j, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g.DrawString(bak.Substring(j, 1), fnt, Brushes.Black, xx + x + 5 + 15 * j, 23 + yy - 12)
                        End If
                    Next j
                    ' The bar runs 13 pixels below the line, from 5 pixels in to kara + 13 pixels,
                    ' where kara is 13 pixels per denominator character plus 5.
                    kara = bak.Length * 13 + 5
                    g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + kara + 13, 25 + yy - 12)
                    x = x + kara + 7 + 5
                    n = n + bak.Length + 1
                Else
                    nn = (fron.Length - bak.Length) * 7
                    itax = xx + x + 5
                    kk = 0
                    cut = 0
                    lokori = 0
                    cut2 = 0
                    kugiri3 = 0
                    For j = 0 To fron.Length - 1
                        If fron.Substring(j, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, itax, yy - 12)
                            cut = itax + 15 + 5
                            itax = itax + 15 + 2
                            kk = 6
                            cut2 = 2
                        ElseIf fron.Substring(j, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, itax, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, itax, yy - 4)
                            itax = itax + 14
                        ElseIf fron.Substring(j, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, itax + 4, yy - 12)
                            itax = itax + 10
                        ElseIf fron.Substring(j, 1) >= "a" And fron.Substring(j, 1) <= "z" Then
                            g.DrawString(fron.Substring(j, 1), fntcc, Brushes.Black, itax, yy - 12 - 5 + 2)
                            itax = itax + 14
                        Else
                            g.DrawString(fron.Substring(j, 1), fnt, Brushes.Black, itax, yy - 12)
                            itax = itax + 14
                        End If
                        If kk = 6 Then
                            If fron.Substring(j, 1) = "+" Or fron.Substring(j, 1) = "-" Then
                                kugiri3 = itax + 5 - 14
                            End If
                        End If
                    Next j
                    ' For fron "√3+1" with X = xx + x: cut = X + 25 and the + sets kugiri3 = X +
                    ' 41, so the overline covers only the 3; without a sign it runs to lokori =
                    ' itax + 5, the end of the numerator.
                    If kk = 6 Then
                        lokori = itax + 5
                        If lokori > kugiri3 And kugiri3 > 0 Then
                            g.DrawLine(pen1b, cut, yy - 11, kugiri3, yy - 11)
                        Else
                            g.DrawLine(pen1b, cut, yy - 11, lokori, yy - 11)
                        End If
                    End If
                    ' Each denominator glyph moves right by nn to center it under the numerator,
                    ' plus cut2 (2 pixels) when the numerator holds a radical.
                    For j = 0 To bak.Length - 1
                        If bak.Substring(j, 1) >= "a" And bak.Substring(j, 1) <= "z" Then
                            g.DrawString(bak.Substring(j, 1), fntcc, Brushes.Black, xx + x + 5 + nn + cut2 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g.DrawString(bak.Substring(j, 1), fnt, Brushes.Black, xx + x + 5 + nn + cut2 + 15 * j, 23 + yy - 12)
                        End If
                    Next j
                    ' For "#1/2#": kara = 1 × 14 + 5 = 19, the bar runs from x + 5 to x + 26, and
                    ' x advances 26, or 28 with the earlier 2; a radical adds kk = 6 to both the
                    ' bar and the advance.
                    kara = fron.Length * 14 + 5
                    g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + kara + 7 + kk, 25 + yy - 12)
                    x = x + kara + 7 + 5 + kk - 5
                    n = n + fron.Length + 1
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    n = n + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    n = n + 2
                End If
            End If
            ' A line wraps once the column count reaches twice su or the pixel offset exceeds 27 ×
            ' su; with su = 20 that is 40 half-width columns or more than 540 pixels.
            If n >= su * 2 Or x > 27 * su Then
                ' When the character after the wrap point is one of the four listed punctuation
                ' marks, it is drawn at the end of the current line, and the current character is
                ' removed here so that the Remove below consumes the mark, keeping it off the
                ' start of the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                kuri = x
                n = 0
                yy = yy + kugiryou
                x = 0
            End If
            ' This removes the character handled in this pass; for multi-character markers it
            ' removes their closing marker.
            st = st.Remove(0, 1)
        Next i
        ' Only the scratch bracket bitmap and its Graphics are disposed; g and the fonts are
        ' fields shared with gyou23 and later calls.
        itag.Dispose()
        ita.Dispose()
    End Sub
    ''' <summary>
    ''' Performs the same layout and markup handling as gyou2, step for step, but draws on g3, so
    ''' the result lands in img3.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x As Integer
        Dim n As Integer
        Dim kugiri As Integer
        Dim lokori As Integer
        Dim kugiri3 As Integer
        Dim cut2 As Integer
        Dim kuri As Integer
        Dim fron As String
        Dim bak As String
        Dim kara As Integer
        Dim ita As Bitmap = New Bitmap(50, 100)
        Dim itag As Graphics = Graphics.FromImage(ita)
        Dim itax As Integer
        Dim nn As Integer
        Dim ww As Integer
        Dim kk As Integer
        Dim cut As Integer
        Dim work1 As String, work2 As String
        Dim kugiryou As Integer

        kugiryou = 40
        yy = 12 + yy
        x = 0
        n = 0
        ' The loop count is again fixed, and the same padding keeps st from running empty before
        ' the passes end.
        For i As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                n = n + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The stretched 50×200 bracket image covers a large part of img3's 230-pixel
                ' width, painting that area white before later glyphs are drawn over it.
                g3.DrawImage(ita, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(ita, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(ita, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                itag.FillRectangle(Brushes.White, 0, 0, 50, 100)
                itag.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(ita, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                n = n + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                ww = st.IndexOf("&")
                work1 = Strings.Left(st, ww)
                work2 = ""
                For sp As Integer = 1 To work1.Length + 2
                    work2 += " "
                Next sp
                st = st.Remove(0, ww) + work2
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                g3.DrawString(work1, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                x = x + work1.Length * 16 + 24
                n = n + work1.Length + 1
                g3.DrawLine(pen1b, xx + x - work1.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ww = st.IndexOf("@")
                work1 = Strings.Left(st, ww)
                work2 = ""
                For sp As Integer = 1 To work1.Length + 2
                    work2 += " "
                Next sp
                st = st.Remove(0, ww) + work2
                g3.DrawString(work1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + work1.Length * 16
                n = n + work1.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ww = st.IndexOf("¢")
                work1 = Strings.Left(st, ww)
                work2 = ""
                For sp As Integer = 1 To work1.Length + 2
                    work2 += " "
                Next sp
                st = st.Remove(0, ww) + work2
                g3.DrawString(work1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + work1.Length * 16
                n = n + work1.Length
                g3.DrawArc(pen1b, xx + x - work1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                n = n + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                n = n + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                kugiri = st.IndexOf("/")
                fron = Strings.Left(st, kugiri)
                ' The same fraction parsing as gyou2 applies: a missing slash or closing # makes
                ' IndexOf return -1 and Strings.Left throw.
                st = st.Remove(0, kugiri + 1) + "                   　  "
                kugiri = st.IndexOf("#")
                bak = Strings.Left(st, kugiri)
                st = st.Remove(0, kugiri) + "                    　 "
                x = x + 2
                If fron = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    n = n + 1
                ElseIf bak = "1" Then
                    g3.DrawString(fron, fnt, Brushes.Black, xx + x, yy)
                    x = x + fron.Length * 15
                    n = n + fron.Length
                ElseIf fron.Length < bak.Length Then
                    nn = (bak.Length - fron.Length) * 7
                    itax = xx + x + 5
                    kk = 0
                    cut = 0
                    lokori = 0
                    cut2 = 0
                    kugiri3 = 0
                    For j = 0 To fron.Length - 1
                        If fron.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, itax, yy - 12)
                            cut = itax + 15 + 5
                            itax = itax + 15 + 2
                            kk = 6
                            cut2 = 2
                        ElseIf fron.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, itax + nn, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, itax + nn, yy - 4)
                            itax = itax + 14
                        ElseIf fron.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, itax + nn + 4, yy - 12)
                            itax = itax + 10
                        ElseIf fron.Substring(j, 1) >= "a" And fron.Substring(j, 1) <= "z" Then
                            g3.DrawString(fron.Substring(j, 1), fntcc, Brushes.Black, itax + nn, yy - 12 - 5 + 2)
                            itax = itax + 14
                        Else
                            g3.DrawString(fron.Substring(j, 1), fnt, Brushes.Black, itax + nn, yy - 12)
                            itax = itax + 14
                        End If
                        If kk = 6 Then
                            If fron.Substring(j, 1) = "+" Or fron.Substring(j, 1) = "-" Then
                                kugiri3 = itax + 5 - 14
                            End If
                        End If
                    Next j
                    For j = 0 To bak.Length - 1
                        If bak.Substring(j, 1) >= "a" And bak.Substring(j, 1) <= "z" Then
                            g3.DrawString(bak.Substring(j, 1), fntcc, Brushes.Black, xx + x + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bak.Substring(j, 1), fnt, Brushes.Black, xx + x + 5 + 15 * j, 23 + yy - 12)
                        End If
                    Next j
                    kara = bak.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + kara + 13, 25 + yy - 12)
                    x = x + kara + 7 + 5
                    n = n + bak.Length + 1
                Else
                    nn = (fron.Length - bak.Length) * 7
                    itax = xx + x + 5
                    kk = 0
                    cut = 0
                    lokori = 0
                    cut2 = 0
                    kugiri3 = 0
                    For j = 0 To fron.Length - 1
                        If fron.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, itax, yy - 12)
                            cut = itax + 15 + 5
                            itax = itax + 15 + 2
                            kk = 6
                            cut2 = 2
                        ElseIf fron.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, itax, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, itax, yy - 4)
                            itax = itax + 14
                        ElseIf fron.Substring(j, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, itax + 4, yy - 12)
                            itax = itax + 10
                        ElseIf fron.Substring(j, 1) >= "a" And fron.Substring(j, 1) <= "z" Then
                            g3.DrawString(fron.Substring(j, 1), fntcc, Brushes.Black, itax, yy - 12 - 5 + 2)
                            itax = itax + 14
                        Else
                            g3.DrawString(fron.Substring(j, 1), fnt, Brushes.Black, itax, yy - 12)
                            itax = itax + 14
                        End If
                        If kk = 6 Then
                            If fron.Substring(j, 1) = "+" Or fron.Substring(j, 1) = "-" Then
                                kugiri3 = itax + 5 - 14
                            End If
                        End If
                    Next j
                    If kk = 6 Then
                        lokori = itax + 5
                        If lokori > kugiri3 And kugiri3 > 0 Then
                            g3.DrawLine(pen1b, cut, yy - 11, kugiri3, yy - 11)
                        Else
                            g3.DrawLine(pen1b, cut, yy - 11, lokori, yy - 11)
                        End If
                    End If
                    For j = 0 To bak.Length - 1
                        If bak.Substring(j, 1) >= "a" And bak.Substring(j, 1) <= "z" Then
                            g3.DrawString(bak.Substring(j, 1), fntcc, Brushes.Black, xx + x + 5 + nn + cut2 + 15 * j, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(bak.Substring(j, 1), fnt, Brushes.Black, xx + x + 5 + nn + cut2 + 15 * j, 23 + yy - 12)
                        End If
                    Next j
                    kara = fron.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + kara + 7 + kk, 25 + yy - 12)
                    x = x + kara + 7 + 5 + kk - 5
                    n = n + fron.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    n = n + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    n = n + 2
                End If
            End If
            ' img3 is 230 pixels wide, and a line can run to just past 27 × su pixels from xx, so
            ' the su passed here has to be small (su = 8 already allows about 216 pixels) for
            ' lines to stay on the bitmap.
            If n >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                kuri = x
                n = 0
                yy = yy + kugiryou
                x = 0
            End If
            st = st.Remove(0, 1)
        Next i
        itag.Dispose()
        ita.Dispose()
    End Sub

    ''' <summary>
    ''' Builds twenty entries: for slot i it reads ComboBox i, asks kensaku for four strings, and
    ''' stores the first two in mondai and the last two in monkotas at indexes i and i + 30.
    ''' </summary>
    Sub mon1()
        Dim monn2 As Integer
        Dim monn As Integer
        Dim moto As String
        Dim aaa As String
        Dim bbb As String
        Dim ccc As String
        Dim ddd As String
        Dim monk(4) As String
        Dim stud As String
        Dim kensh As Boolean
        moto = ""
        ' The slot count is fixed at 20, matching ComboBox1 to ComboBox20 in the Select Case
        ' below.
        monn = 20

        ' Only indexes 1 to 20 are emptied here; the entries at 31 to 50 keep their values from
        ' the previous run until each slot overwrites its own.
        For i = 1 To monn
            mondai(i) = ""
        Next i

        monn2 = 0
        For i = 1 To monn
            monn2 = monn2 + 1
            ' kensaku is called again for the same code whenever the pair it returns equals a pair
            ' already stored, so the loop ends only when a call gives a different pair or the pair
            ' is empty.
            Do
                aaa = ""
                bbb = ""
                ccc = ""
                ddd = ""
                kensh = False
                ' Case i reads ComboBox i, so slot numbers and box numbers must stay aligned; an
                ' empty or unknown box text gives four empty strings.
                Select Case i
                    Case 1
                        moto = ComboBox1.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 2
                        moto = ComboBox2.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 3
                        moto = ComboBox3.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 4
                        moto = ComboBox4.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 5
                        moto = ComboBox5.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 6
                        moto = ComboBox6.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 7
                        moto = ComboBox7.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 8
                        moto = ComboBox8.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)

                        ccc = monk(2)
                        ddd = monk(3)
                    Case 9
                        moto = ComboBox9.Text

                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)

                    Case 10
                        moto = ComboBox10.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 11
                        moto = ComboBox11.Text

                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)

                    Case 12
                        moto = ComboBox12.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)

                    Case 13
                        moto = ComboBox13.Text

                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)

                    Case 14
                        moto = ComboBox14.Text

                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)

                    Case 15
                        moto = ComboBox15.Text

                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 16
                        moto = ComboBox16.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 17
                        moto = ComboBox17.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 18
                        moto = ComboBox18.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 19
                        moto = ComboBox19.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                    Case 20
                        moto = ComboBox20.Text
                        monk = kensaku(moto)
                        aaa = monk(0)
                        bbb = monk(1)
                        ccc = monk(2)
                        ddd = monk(3)
                End Select
                ' stud joins the two strings only so the check below can skip empty results; two
                ' empty strings never count as a repeat, so empty slots are stored without
                ' retrying.
                stud = aaa + bbb

                ' Each stored pair (j, j + 30) is compared with the candidate; entries not yet
                ' written in this run are empty at j but can still hold old values at j + 30.
                For j As Integer = 1 To monn - 1

                    If aaa = mondai(j) And bbb = mondai(j + 30) And stud <> "" Then
                        kensh = True

                    End If
                Next
            Loop While kensh = True
            ' monn2 counts up together with i, so each slot's results land at its own index, and
            ' the same index plus 30 holds the second string.
            mondai(monn2) = aaa
            mondai(monn2 + 30) = bbb
            monkotas(monn2) = ccc
            monkotas(monn2 + 30) = ddd
        Next i
    End Sub
    ''' <summary>
    ''' Maps a code to a routine: the letter chooses Form11, Form21, Form31, Form41 or Form51 and
    ''' the digit chooses one of seven renritu routines, for example "C3" calls Form31.renritu23.
    ''' </summary>
    Function kensaku(st As String) As String()
        Dim aaa As String
        Dim bbb As String
        Dim ccc As String
        Dim ddd As String
        Dim monk(4) As String
        aaa = ""
        bbb = ""
        ccc = ""
        ddd = ""
        ' Each case calls the routine first and then reads dai1, dai2, kota1 and kota2 from the
        ' same form, so the values read are the ones that call just left in those fields.
        Select Case st
            Case "A1"
                Form11.renritu01()

                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "A2"
                Form11.renritu02()
                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "A3"
                Form11.renritu03()
                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "A4"
                Form11.renritu04()
                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "A5"
                Form11.renritu05()
                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "A6"
                Form11.renritu06()
                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "A7"
                Form11.renritu07()
                aaa = Form11.dai1
                bbb = Form11.dai2
                ccc = Form11.kota1
                ddd = Form11.kota2
            Case "B1"
                Form21.renritu11()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "B2"
                Form21.renritu12()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "B3"
                Form21.renritu13()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "B4"
                Form21.renritu14()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "B5"
                Form21.renritu15()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "B6"
                Form21.renritu16()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "B7"
                Form21.renritu17()
                aaa = Form21.dai1
                bbb = Form21.dai2
                ccc = Form21.kota1
                ddd = Form21.kota2
            Case "C1"
                Form31.renritu21()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "C2"
                Form31.renritu22()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "C3"
                Form31.renritu23()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "C4"
                Form31.renritu24()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "C5"
                Form31.renritu25()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "C6"
                Form31.renritu26()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "C7"
                Form31.renritu27()
                aaa = Form31.dai1
                bbb = Form31.dai2
                ccc = Form31.kota1
                ddd = Form31.kota2
            Case "D1"
                Form41.renritu31()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "D2"
                Form41.renritu32()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "D3"
                Form41.renritu33()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "D4"
                Form41.renritu34()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "D5"
                Form41.renritu35()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "D6"
                Form41.renritu36()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "D7"
                Form41.renritu37()
                aaa = Form41.dai1
                bbb = Form41.dai2
                ccc = Form41.kota1
                ddd = Form41.kota2
            Case "E1"
                Form51.renritu41()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
            Case "E2"
                Form51.renritu42()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
            Case "E3"
                Form51.renritu43()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
            Case "E4"
                Form51.renritu44()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
            Case "E5"
                Form51.renritu45()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
            Case "E6"
                Form51.renritu46()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
            Case "E7"
                Form51.renritu47()
                aaa = Form51.dai1
                bbb = Form51.dai2
                ccc = Form51.kota1
                ddd = Form51.kota2
        End Select
        ' Callers read only elements 0 to 3; a code not matched by any case returns four empty
        ' strings.
        monk(0) = aaa
        monk(1) = bbb
        monk(2) = ccc
        monk(3) = ddd
        Return monk
    End Function
    ''' <summary>
    ''' Fills the arrays with mon1 before reopening the two forms, so both forms load after the new
    ''' values are in place.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()

        ' Closing a default form instance disposes it, so the following Show opens a new instance
        ' that runs its loading code again.
        Form56.Close()
        Form56.Show()
        Form57.Close()
        Form57.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes Form56 and Form57.
    ''' </summary>
    Private Sub Form55_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form56.Close()
        Form57.Close()
    End Sub

    ''' <summary>
    ''' Copies the code in ComboBox31 into slots 1 to 4, so a whole group can be set at once.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ComboBox1.Text = ComboBox31.Text
        ComboBox2.Text = ComboBox31.Text
        ComboBox3.Text = ComboBox31.Text
        ComboBox4.Text = ComboBox31.Text

    End Sub

    ''' <summary>
    ''' Copies the code in ComboBox32 into slots 5 to 8.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ComboBox5.Text = ComboBox32.Text
        ComboBox6.Text = ComboBox32.Text
        ComboBox7.Text = ComboBox32.Text
        ComboBox8.Text = ComboBox32.Text
    End Sub

    ''' <summary>
    ''' Copies the code in ComboBox33 into slots 9 to 12.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ComboBox9.Text = ComboBox33.Text
        ComboBox10.Text = ComboBox33.Text
        ComboBox11.Text = ComboBox33.Text
        ComboBox12.Text = ComboBox33.Text
    End Sub

    ''' <summary>
    ''' Copies the code in ComboBox34 into slots 13 to 16.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ComboBox13.Text = ComboBox34.Text
        ComboBox14.Text = ComboBox34.Text
        ComboBox15.Text = ComboBox34.Text
        ComboBox16.Text = ComboBox34.Text
    End Sub

    ''' <summary>
    ''' Copies the code in ComboBox39 into slots 17 to 20.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ComboBox17.Text = ComboBox39.Text
        ComboBox18.Text = ComboBox39.Text
        ComboBox19.Text = ComboBox39.Text
        ComboBox20.Text = ComboBox39.Text
    End Sub

    ''' <summary>
    ''' Saves the twenty slot codes to the file named in ComboBox37 inside datar51, creating the
    ''' folder first if needed.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim objWriter As StreamWriter = Nothing
        ' GetFullPath resolves datar51 against the process's current directory, so the folder
        ' moves if the program is started from somewhere else.
        Dim directoryName As String = System.IO.Path.GetFullPath(".\datar51\")

        If Not System.IO.Directory.Exists(directoryName) Then
            MessageBox.Show("フォルダー[" & directoryName & "]は存在しませんので，作成します。")
            'フォルダの作成（ない場合）
            System.IO.Directory.CreateDirectory(directoryName)
        End If
        ' With no file name, nothing is written; the folder may still have been created above.
        If ComboBox37.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else
            ' The writer is opened with append set to False, so an existing file of the same name
            ' is replaced, and text is encoded as Shift_JIS to match what Button9 reads.
            Try
                '書き込むファイルが既に存在している場合は、上書きする
                objWriter = New StreamWriter(directoryName + ComboBox37.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

                ' Every field, the last one included, is followed by a comma and no line break,
                ' for example "A1,A1,B2,...,E7," on one line; Button9 depends on this order.
                objWriter.Write(ComboBox1.Text + ",")
                objWriter.Write(ComboBox2.Text + ",")
                objWriter.Write(ComboBox3.Text + ",")
                objWriter.Write(ComboBox4.Text + ",")
                objWriter.Write(ComboBox5.Text + ",")
                objWriter.Write(ComboBox6.Text + ",")
                objWriter.Write(ComboBox7.Text + ",")
                objWriter.Write(ComboBox8.Text + ",")
                objWriter.Write(ComboBox9.Text + ",")
                objWriter.Write(ComboBox10.Text + ",")
                objWriter.Write(ComboBox11.Text + ",")
                objWriter.Write(ComboBox12.Text + ",")
                objWriter.Write(ComboBox13.Text + ",")
                objWriter.Write(ComboBox14.Text + ",")
                objWriter.Write(ComboBox15.Text + ",")
                objWriter.Write(ComboBox16.Text + ",")
                objWriter.Write(ComboBox17.Text + ",")
                objWriter.Write(ComboBox18.Text + ",")
                objWriter.Write(ComboBox19.Text + ",")
                objWriter.Write(ComboBox20.Text + ",")
            Catch ex As Exception
                '例外が発生した時の処理
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                '閉じる
                If Not objWriter Is Nothing Then
                    ' Closing the writer in Finally flushes what was written, even when a write
                    ' has already failed.
                    objWriter.Close()
                    objWriter.Dispose()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Loads slot codes from the file chosen in ComboBox38, reading only the first line.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim objReader As System.IO.StreamReader = Nothing
        Dim Path As String = System.IO.Path.GetFullPath(".\datar51\")
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            ' The chosen name is joined to the datar51 path as written, in the same way Button8
            ' builds its path.
            Path = Path + ComboBox38.Text
            Try
                'Shift JISで読み込む
                objReader = New System.IO.StreamReader(Path, System.Text.Encoding.GetEncoding("shift_jis"))
                ' A saved line ends with a comma, so Split returns 21 elements with an empty last
                ' one, and only 0 to 19 are used. A line with fewer than 20 fields throws when an
                ' index is missing; an empty file makes ReadLine return Nothing so Split throws.
                ' Both are caught below, and slots set before the failure keep their new text.
                Dim memo() As String = objReader.ReadLine.Split(","c)
                ' memo(k) goes to ComboBox k + 1, the same order Button8 writes.
                ComboBox1.Text = memo(0)
                ComboBox2.Text = memo(1)
                ComboBox3.Text = memo(2)
                ComboBox4.Text = memo(3)
                ComboBox5.Text = memo(4)
                ComboBox6.Text = memo(5)
                ComboBox7.Text = memo(6)
                ComboBox8.Text = memo(7)
                ComboBox9.Text = memo(8)
                ComboBox10.Text = memo(9)
                ComboBox11.Text = memo(10)
                ComboBox12.Text = memo(11)
                ComboBox13.Text = memo(12)
                ComboBox14.Text = memo(13)
                ComboBox15.Text = memo(14)
                ComboBox16.Text = memo(15)
                ComboBox17.Text = memo(16)
                ComboBox18.Text = memo(17)
                ComboBox19.Text = memo(18)
                ComboBox20.Text = memo(19)
            Catch ex As Exception
                '例外が発生した時の処理
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                '閉じる
                If Not objReader Is Nothing Then
                    objReader.Close()
                    objReader.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each time the mouse moves over the save-name box, both file lists are rebuilt from the
    ''' current contents of datar51, creating the folder if it is missing; the message shows only
    ''' once because the folder then exists.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        Dim directoryName As String = System.IO.Path.GetFullPath(".\datar51\")
        If Not System.IO.Directory.Exists(directoryName) Then
            MessageBox.Show("フォルダー[" & directoryName & "]は存在しませんので，作成します。")
            'フォルダの作成（ない場合）
            System.IO.Directory.CreateDirectory(directoryName)
        End If

        ' Both lists are cleared before they are filled again, so repeated mouse moves do not
        ' build up duplicate names.
        With Me.ComboBox37
            .Items.Clear()
        End With

        With Me.ComboBox38
            .Items.Clear()
        End With

        Dim fileName As String
        ' GetFiles returns full paths, and GetFileName cuts each one down to the bare name that
        ' Button8 and Button9 append to the folder path.
        For Each fileName In System.IO.Directory.GetFiles(directoryName)
            'ComboBoxのリストにファイル名称を追加
            Me.ComboBox37.Items.Add(System.IO.Path.GetFileName(fileName))
        Next fileName
        Dim fileName2 As String
        For Each fileName2 In System.IO.Directory.GetFiles(directoryName)
            'ComboBoxのリストにファイル名称を追加
            Me.ComboBox38.Items.Add(System.IO.Path.GetFileName(fileName2))
        Next fileName2
    End Sub

    ''' <summary>
    ''' Does the same refresh as the ComboBox37 handler, so both the save list and the load list are
    ''' current whichever box the mouse is over.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        Dim directoryName As String = System.IO.Path.GetFullPath(".\datar51\")
        If Not System.IO.Directory.Exists(directoryName) Then
            MessageBox.Show("フォルダー[" & directoryName & "]は存在しませんので，作成します。")
            'フォルダの作成（ない場合）
            System.IO.Directory.CreateDirectory(directoryName)
        End If

        With Me.ComboBox37
            .Items.Clear()
        End With

        With Me.ComboBox38
            .Items.Clear()
        End With

        Dim fileName As String
        For Each fileName In System.IO.Directory.GetFiles(directoryName)
            'ComboBoxのリストにファイル名称を追加
            Me.ComboBox37.Items.Add(System.IO.Path.GetFileName(fileName))
        Next fileName
        Dim fileName2 As String
        For Each fileName2 In System.IO.Directory.GetFiles(directoryName)
            'ComboBoxのリストにファイル名称を追加
            Me.ComboBox38.Items.Add(System.IO.Path.GetFileName(fileName2))
        Next fileName2
    End Sub

    ''' <summary>
    ''' Fills all twenty slot boxes and the five group boxes with the same list of codes, clearing
    ''' them first so a reload does not add the codes twice.
    ''' </summary>
    Private Sub Form55_Load(sender As Object, e As EventArgs) Handles MyBase.Load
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


        ' These 35 codes are exactly the values kensaku handles, listed from E down to A; a code
        ' added here also needs a matching Case in kensaku, or it produces empty strings.
        Dim questions() As String = {"E1", "E2", "E3", "E4", "E5", "E6", "E7",
                                     "D1", "D2", "D3", "D4", "D5", "D6", "D7",
                                     "C1", "C2", "C3", "C4", "C5", "C6", "C7",
                                     "B1", "B2", "B3", "B4", "B5", "B6", "B7",
                                     "A1", "A2", "A3", "A4", "A5", "A6", "A7"}
        ' Every box gets the same array, and since only Text is read later, a user can also type a
        ' code instead of choosing one.
        ComboBox1.Items.AddRange(questions)
        ComboBox2.Items.AddRange(questions)
        ComboBox3.Items.AddRange(questions)
        ComboBox4.Items.AddRange(questions)
        ComboBox5.Items.AddRange(questions)
        ComboBox6.Items.AddRange(questions)
        ComboBox7.Items.AddRange(questions)
        ComboBox8.Items.AddRange(questions)
        ComboBox9.Items.AddRange(questions)
        ComboBox10.Items.AddRange(questions)
        ComboBox11.Items.AddRange(questions)
        ComboBox12.Items.AddRange(questions)
        ComboBox13.Items.AddRange(questions)
        ComboBox14.Items.AddRange(questions)
        ComboBox15.Items.AddRange(questions)
        ComboBox16.Items.AddRange(questions)
        ComboBox17.Items.AddRange(questions)
        ComboBox18.Items.AddRange(questions)
        ComboBox19.Items.AddRange(questions)
        ComboBox20.Items.AddRange(questions)
        ComboBox31.Items.AddRange(questions)
        ComboBox32.Items.AddRange(questions)
        ComboBox33.Items.AddRange(questions)
        ComboBox34.Items.AddRange(questions)
        ComboBox39.Items.AddRange(questions)

    End Sub


End Class
