' Lets the user choose one of seven problem codes, A1 to A7, for each of twenty slots, then builds
' the problem set from those choices. mon1 reads each slot's combo box, kensaku runs the matching
' Form11 routine and returns Form11's four strings, and mon1 re-runs a slot until its pair is not
' already stored in mondai; the slot's other two strings go into monkotas. Button1 runs mon1 and
' then reopens Form16 and Form17, and group buttons copy one choice into four slots at a time.
' Slot choices can be saved to and loaded from comma-separated Shift_JIS files in a datar11 folder
' under the current directory. gyou2 and gyou23 are a small text layout engine that draws a
' marked-up string onto img or img3, turning control characters into fractions, roots, small
' digits, tall brackets and arcs, and wrapping rows by a width budget.
Imports System.Drawing.Drawing2D
Imports System.IO

Public Class Form15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each Bitmap field below is paired with a Graphics created from it when the form is
    ''' constructed, so anything drawn through that Graphics field lands in the paired bitmap; the
    ''' Public bitmaps can also be read from outside the form.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As New Bitmap(600, 600)
    Private gc1 As Graphics = Graphics.FromImage(kotacan1)

    Public g4can1 As New Bitmap(600, 50)
    Private g4c1 As Graphics = Graphics.FromImage(g4can1)

    ''' <summary>
    ''' img is where gyou2 draws, through g. Rows are 40 px apart and the first row starts 12 px
    ''' below the given y, so with yy = 0 fifteen rows start inside its 600 px height.
    ''' </summary>
    Public img As New Bitmap(1300, 600)
    Private g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is where gyou23 draws, through g3. It is only 230 px wide, so anything gyou23 places
    ''' past x = 230 falls outside the bitmap and is not kept.
    ''' </summary>
    Public img3 As New Bitmap(230, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Private g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' In gyou2 and gyou23, fnt (20 pt Mincho) is the body font, fntcc (22 pt italic Times New
    ''' Roman) draws every single letter from a to z, and fntt (12 pt) draws the small 2 and 3
    ''' marks.
    ''' </summary>
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As Font = New Font("Times New Roman", 26)
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)


    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)


    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every rule in gyou2 and gyou23: root overlines, fraction bars and the arc of a ¢
    ''' run.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)
    Dim rnd As Random = New Random

    Public monkota(100) As String
    ''' <summary>
    ''' VB array bounds give the upper index, so monkotas has indexes 0 to 100; mon1 writes
    ''' monkotas(b) and monkotas(b + 30) for slots 1 to 20, so only 1–20 and 31–50 are written.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(b) holds slot b's first string (Form11.dai1 via kensaku) and mondai(b + 30) its
    ''' second (Form11.dai2). With twenty slots the two ranges 1–20 and 31–50 stay apart; more than
    ''' 30 slots would make them overlap.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' mon1 declares its own local monnum, so this field is not set by mon1.
    ''' </summary>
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
    ''' Counts bytes under Shift_JIS, not characters: ASCII and half-width katakana give 1 each and
    ''' full-width characters give 2, so "a" returns 1 and "あ" returns 2. gyou2 and gyou23 compare
    ''' this count with String.Length to tell a half-width character from a full-width one.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter: sRight("abcde",
    ''' 2) gives "de", and sRight("ab", 5) gives "ab". Zero gives an empty string; a negative
    ''' iLength passes the test and makes Substring throw.
    ''' </summary>
    Shared Function sRight(ByVal stTarget As String, iLength As Integer) As String
        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter: sLeft("abcde",
    ''' 2) gives "ab", and sLeft("ab", 5) gives "ab". Zero gives an empty string; a negative length
    ''' passes the test and makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, iLength As Integer) As String
        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Draws st onto img through g from (xx, yy), taking one token per loop pass, and starts a new
    ''' 40 px row once the row holds su*2 width units or passes 27*su pixels. xpl is the pixel
    ''' offset within the current row and rei2 its width in units, where full-width characters count
    ''' 2. Plain text goes through the final Else. The other branches handle markup: a–z in italic,
    ''' ~ ^ Ò Ó as small digits, Í Ì Ú Ù as tall brackets, Æ as plus-minus, &amp;…&amp; as a root,
    ''' @…@ as a plain run, ¢…¢ as a run with an arc, and #num/den# as a fraction.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xpl, rei, rei2, rei3, f, h, i, j, k, l, m, n, o As Integer
        Dim st1, st2, bu1, bu2 As String
        ' Scratch 50×100 bitmap for the tall brackets: each bracket is drawn into it and then
        ' copied into img stretched to 50×200, which doubles its height. It is disposed at the end
        ' of the method.
        Dim canv As Bitmap = New Bitmap(50, 100)
        Dim cg As Graphics = Graphics.FromImage(canv)

        ' rei is the row pitch. yy gets 12 added once here, and every y below is measured from
        ' that row y.
        rei = 40
        yy = 12 + yy

        ' Both counters start at zero and are reset together at each row break.
        xpl = 0
        rei2 = 0

        ' The loop count is Len(st), taken once at the start, and each pass consumes st from the
        ' front through the Remove at the end of the pass. Branches that swallow several
        ' characters in one pass append spaces to st so it keeps outlasting the count. The extra
        ' passes at the end draw those spaces, which only move the pen and may trigger a blank row
        ' break.
        For ib As Integer = 1 To Len(st)
            ' A single character in the ordinal range a–z is drawn italic at yy - 4. m and w
            ' advance 22 px, other letters 15 px, and each counts one unit.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xpl, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xpl = xpl + 22
                Else
                    xpl = xpl + 15
                End If
                rei2 = rei2 + 1
            Else
                ' ~ draws a small 3 at the row's y in the 12 pt font, so it sits near the top of
                ' the body text; it takes 12 px and one unit.
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy)
                    xpl = xpl + 12
                    rei2 = rei2 + 1
                Else

                    ' Í, Ì, Ú and Ù are drawn as (, ), { and }. Each is drawn into the cleared
                    ' scratch bitmap and copied into img 12 px above the row at twice its height.
                    ' The copy's white background also covers whatever img already held in that
                    ' 50×200 area. Opening brackets sit 5 px in and advance 11 px; closing ones
                    ' sit 3 px in and advance 12 px.
                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                        cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                        g.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                        xpl = xpl + 11
                        rei2 = rei2 + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                            cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                            g.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                            xpl = xpl + 14 - 5 + 3
                            rei2 = rei2 + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                                g.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                                xpl = xpl + 11
                                rei2 = rei2 + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                    cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                                    g.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                                    xpl = xpl + 14 - 5 + 3
                                    rei2 = rei2 + 1
                                Else
                                    ' &radicand& draws a root: the √ sign, then the radicand 19 px
                                    ' to its right, then an overline at yy + 1 over the last 16 px
                                    ' per radicand character. Trace "&x+1&": h = 3, bu2 = "x+1",
                                    ' xpl grows by 3*16 + 24 = 72 and rei2 by 4, and the line runs
                                    ' from xpl - 48 to xpl. Without a closing & after the opening
                                    ' one, h is -1 and Left throws.
                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                        ' Dropping the & and adding three spaces, then removing
                                        ' bu2 and adding bu2.Length + 2 more, leaves the closing &
                                        ' at the front for the end-of-pass Remove. More spaces are
                                        ' added than characters are consumed.
                                        st = st.Remove(0, 1) + "   "
                                        h = st.IndexOf("&")
                                        bu2 = Microsoft.VisualBasic.Left(st, h)
                                        bu1 = ""
                                        For ia As Integer = 1 To bu2.Length + 2
                                            bu1 = bu1 + " "
                                        Next
                                        st = st.Remove(0, h) + bu1
                                        g.DrawString("√", fnt, Brushes.Black, xx + xpl + 3, yy)
                                        g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3 + 19, yy)
                                        ' The advance allows 16 px per radicand character plus 24
                                        ' px for the sign and gap; rei2 counts the radicand plus
                                        ' one unit for the sign.
                                        xpl = xpl + bu2.Length * 16 + 24
                                        rei2 = rei2 + bu2.Length + 1
                                        g.DrawLine(pen1b, xx + xpl - (bu2.Length * 16), yy + 1, xx + xpl, yy + 1)
                                    Else
                                        ' @text@ draws the enclosed run as one string in the body
                                        ' font, advancing 16 px and one unit per character. The
                                        ' markers are consumed and padded the same way as for &.
                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                            st = st.Remove(0, 1) + "   "
                                            h = st.IndexOf("@")
                                            bu2 = Microsoft.VisualBasic.Left(st, h)
                                            bu1 = ""
                                            For ia As Integer = 1 To bu2.Length + 2
                                                bu1 = bu1 + " "
                                            Next
                                            st = st.Remove(0, h) + bu1
                                            g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                            xpl = xpl + bu2.Length * 16
                                            rei2 = rei2 + bu2.Length
                                        Else
                                            ' ¢text¢ draws like @ and adds a 24×10 arc swept 170°
                                            ' from 185°. In GDI+ angles (clockwise, y down) that
                                            ' is the upper part of the ellipse. The arc's left
                                            ' edge is placed bu2.Length*8 + 8 px before the run's
                                            ' end, which puts it near the run's middle: for a
                                            ' two-character run starting at p, xpl ends at p + 32
                                            ' and the arc spans p + 8 to p + 32.
                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                st = st.Remove(0, 1) + "   "
                                                h = st.IndexOf("¢")
                                                bu2 = Microsoft.VisualBasic.Left(st, h)
                                                bu1 = ""
                                                For ia As Integer = 1 To bu2.Length + 2
                                                    bu1 = bu1 + " "
                                                Next
                                                st = st.Remove(0, h) + bu1
                                                g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                                xpl = xpl + bu2.Length * 16
                                                rei2 = rei2 + bu2.Length
                                                g.DrawArc(pen1b, xx + xpl - bu2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                ' Æ stacks + over a - drawn 10 px lower, giving a
                                                ' plus-minus sign 17 px wide that counts one unit.
                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                    g.DrawString("+", fnt, Brushes.Black, xx + xpl + 3, yy - 2)
                                                    g.DrawString("-", fnt, Brushes.Black, xx + xpl + 3, yy + 8)
                                                    xpl = xpl + 17
                                                    rei2 = rei2 + 1
                                                Else
                                                    ' ^ draws a small 2 at the row's y, like ~ does with
                                                    ' 3.
                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                        g.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy)
                                                        xpl = xpl + 12
                                                        rei2 = rei2 + 1
                                                    Else
                                                        ' Ò and Ó draw a small 2 or 3 a further 12 px higher
                                                        ' than ^ and ~. Each takes 12 px and one unit.
                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                            g.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                            xpl = xpl + 12
                                                            rei2 = rei2 + 1
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                g.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                                xpl = xpl + 12
                                                                rei2 = rei2 + 1
                                                            Else
                                                                ' #num/den# draws a fraction. The first / after the
                                                                ' # ends the numerator st1 and the first # after
                                                                ' that ends the denominator st2, so neither
                                                                ' character may appear inside the fraction. If
                                                                ' either is absent, IndexOf gives -1 and Left
                                                                ' throws.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                    ' The closing # is left at the front for the
                                                                    ' end-of-pass Remove. The two long runs of spaces,
                                                                    ' each ending in a full-width space, keep st from
                                                                    ' running out for the passes that the fraction
                                                                    ' consumed.
                                                                    st = st.Remove(0, 1) + "  "
                                                                    h = st.IndexOf("/")
                                                                    st1 = Microsoft.VisualBasic.Left(st, h)
                                                                    st = st.Remove(0, h + 1) + "                   " + "　" + "  "
                                                                    h = st.IndexOf("#")
                                                                    st2 = Microsoft.VisualBasic.Left(st, h)
                                                                    st = st.Remove(0, h) + "                    　 "

                                                                    ' The 2 px gap goes before every fraction form,
                                                                    ' including the inline ones below.
                                                                    xpl = xpl + 2
                                                                    ' A numerator of exactly "0" prints a single 0 in
                                                                    ' the row, and a denominator of exactly "1" prints
                                                                    ' the numerator inline; neither draws a bar.
                                                                    If st1 = "0" Then
                                                                        g.DrawString("0", fnt, Brushes.Black, xx + xpl, yy)
                                                                        xpl = xpl + 15
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If st2 = "1" Then
                                                                            g.DrawString(st1, fnt, Brushes.Black, xx + xpl, yy)
                                                                            xpl = xpl + st1.Length * 15
                                                                            rei2 = rei2 + st1.Length

                                                                        Else

                                                                            ' When the numerator is shorter than the
                                                                            ' denominator, every numerator character except √ is
                                                                            ' shifted right by o = 7 px per character of
                                                                            ' difference, half of a 14 px cell. It is drawn 12
                                                                            ' px above the row, and the denominator 11 px below
                                                                            ' it at 15 px per character. Trace "#1/12#": o = 7,
                                                                            ' the 1 sits at +12 and the denominator at +5 and
                                                                            ' +20, l = 31, the bar runs from +5 to +44, xpl
                                                                            ' grows by 43 and rei2 by 3.
                                                                            If st1.Length < st2.Length Then
                                                                                o = (st2.Length - st1.Length) * 7

                                                                                m = xx + xpl + 5
                                                                                f = 0
                                                                                i = 0
                                                                                k = 0
                                                                                n = 0
                                                                                j = 0
                                                                                ' m walks the numerator from 5 px past the current
                                                                                ' pen position; each branch below advances it by
                                                                                ' that glyph's cell width (17 for √, 14 for ± and
                                                                                ' most characters, 10 for the small 2).
                                                                                For ic As Integer = 0 To st1.Length - 1
                                                                                    If st1.Substring(ic, 1) = "√" Then
                                                                                        g.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                                                                                        i = m + 15 + 5
                                                                                        m = m + 15 + 2
                                                                                        f = 6
                                                                                        n = 2
                                                                                    Else
                                                                                        If st1.Substring(ic, 1) = "Æ" Then
                                                                                            g.DrawString("+", fnt, Brushes.Black, m + o, yy - 14)
                                                                                            g.DrawString("-", fnt, Brushes.Black, m + o, yy - 4)
                                                                                            m = m + 14
                                                                                        Else
                                                                                            If st1.Substring(ic, 1) = "^" Then
                                                                                                g.DrawString("2", fntt, Brushes.Black, m + o + 4, yy - 12)
                                                                                                m = m + 10
                                                                                            Else
                                                                                                ' Letters in the numerator use the italic font 3 px
                                                                                                ' higher than other characters, matching the lift
                                                                                                ' used for letters in the row.
                                                                                                If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                                                                                                    g.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m + o, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m + o, yy - 12)
                                                                                                End If
                                                                                                m = m + 14
                                                                                            End If
                                                                                        End If
                                                                                        If f = 6 Then
                                                                                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                                                                                j = m + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Next

                                                                                ' Denominator characters are placed at a fixed 15 px
                                                                                ' pitch from the fraction's left edge, with no
                                                                                ' centring offset in this branch.
                                                                                For ic As Integer = 0 To st2.Length - 1

                                                                                    If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                                                                                        g.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12)
                                                                                    End If

                                                                                Next
                                                                                ' The bar is 13 px per denominator character plus 5
                                                                                ' px, extended 13 px further. At y = yy + 13 it sits
                                                                                ' between the raised numerator and the lowered
                                                                                ' denominator.
                                                                                l = st2.Length * 13 + 5
                                                                                g.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 13, 25 + yy - 12)
                                                                                ' The fraction counts as one unit more than the
                                                                                ' denominator's length, whatever it contains.
                                                                                xpl = xpl + l + 7 + 5
                                                                                rei2 = rei2 + st2.Length + 1

                                                                            Else

                                                                                ' When the numerator is at least as long as the
                                                                                ' denominator, the numerator is drawn with no
                                                                                ' offset. The denominator is shifted right by o = 7
                                                                                ' px per extra numerator character, plus n = 2 when
                                                                                ' the numerator contains a root.
                                                                                o = (st1.Length - st2.Length) * 7

                                                                                m = xx + xpl + 5
                                                                                f = 0
                                                                                i = 0
                                                                                k = 0
                                                                                n = 0
                                                                                j = 0
                                                                                For ic As Integer = 0 To st1.Length - 1
                                                                                    ' √ in the numerator sets i to the overline start,
                                                                                    ' 20 px after the sign's position, and moves m by 17
                                                                                    ' px. It also sets f = 6, which widens the bar and
                                                                                    ' the advance by 6 px, and n = 2 for the denominator
                                                                                    ' shift.
                                                                                    If st1.Substring(ic, 1) = "√" Then
                                                                                        g.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                                                                                        i = m + 15 + 5
                                                                                        m = m + 15 + 2
                                                                                        f = 6
                                                                                        n = 2
                                                                                    Else
                                                                                        If st1.Substring(ic, 1) = "Æ" Then
                                                                                            g.DrawString("+", fnt, Brushes.Black, m, yy - 14)
                                                                                            g.DrawString("-", fnt, Brushes.Black, m, yy - 4)
                                                                                            m = m + 14
                                                                                        Else
                                                                                            If st1.Substring(ic, 1) = "^" Then
                                                                                                g.DrawString("2", fntt, Brushes.Black, m + 4, yy - 12)
                                                                                                m = m + 10
                                                                                            Else
                                                                                                If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                                                                                                    g.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m, yy - 12)
                                                                                                End If

                                                                                                m = m + 14
                                                                                            End If
                                                                                        End If
                                                                                        ' After a √ (f = 6), each later + or - sets j to m -
                                                                                        ' 9, which is 5 px into that sign's cell. j is
                                                                                        ' overwritten each time, so the last such sign
                                                                                        ' decides where the overline ends.
                                                                                        If f = 6 Then
                                                                                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                                                                                j = m + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' With a root, the overline at yy - 11 runs from i
                                                                                ' to j when a sign followed the √, and otherwise to
                                                                                ' k, 5 px past the numerator's end. Trace st1 =
                                                                                ' "√3+1" from m0: i = m0 + 20, the 3 moves m to m0 +
                                                                                ' 31, the + gives j = m0 + 36, and the 1 ends at m0
                                                                                ' + 59, so k = m0 + 64 and the line covers only the
                                                                                ' 3.
                                                                                If f = 6 Then
                                                                                    k = m + 5
                                                                                    If k > j And j > 0 Then
                                                                                        g.DrawLine(pen1b, i, yy - 11, j, yy - 11)
                                                                                    Else
                                                                                        g.DrawLine(pen1b, i, yy - 11, k, yy - 11)
                                                                                    End If
                                                                                End If

                                                                                ' The denominator starts 5 + o + n px in at a 15 px
                                                                                ' pitch, so a short denominator sits under the
                                                                                ' middle of a longer numerator.
                                                                                For ic As Integer = 0 To st2.Length - 1

                                                                                    If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                                                                                        g.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12)
                                                                                    End If

                                                                                Next
                                                                                ' The bar is 14 px per numerator character plus 5
                                                                                ' px, extended by 7 px and by f, and xpl advances by
                                                                                ' that same l + 7 + f. For "#√3+1/2#": l = 61, o =
                                                                                ' 21, the 2 sits at +28, the bar runs from +5 to
                                                                                ' +74, xpl grows by 74 and rei2 by 5.
                                                                                l = st1.Length * 14 + 5
                                                                                g.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 7 + f, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5 + f - 5
                                                                                rei2 = rei2 + st1.Length + 1

                                                                            End If

                                                                        End If

                                                                    End If
                                                                Else
                                                                    ' Any other character is drawn in the body font at
                                                                    ' the row's y. This branch also draws the spaces
                                                                    ' appended by the markup branches.
                                                                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xpl, yy)
                                                                    ' Equal Shift_JIS byte count and length means a
                                                                    ' half-width character, which takes 14 px and one
                                                                    ' unit. Otherwise the character takes 28 px and two
                                                                    ' units, except ° which takes only 12 px while still
                                                                    ' counting two units.
                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                        xpl = xpl + 14
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                            xpl = xpl + 12
                                                                        Else
                                                                            xpl = xpl + 28
                                                                        End If
                                                                        rei2 = rei2 + 2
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
            ' Wrap test after each token. For su = 20 the row breaks once it holds 40 units (for
            ' example twenty full-width characters) or passes 540 px. A token is never split, so a
            ' wide root or fraction can carry xpl well past the limit before the test sees it.
            If rei2 >= su * 2 Or xpl > 27 * su Then
                ' Mid(st, 2, 1) is the character after the current character or closing marker,
                ' which is still at the front of st. If it is 。, ，, "," or ｡, it is drawn at the
                ' end of this row rather than opening the next one.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + xpl, yy)
                    ' One space is appended and the current character removed here, so the
                    ' end-of-pass Remove drops the punctuation. The pass count and the length of
                    ' st stay in balance.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                rei3 = xpl
                rei2 = 0
                ' New row: 40 px down, xpl back to the left edge at xx, and the unit count reset.
                yy = yy + rei
                xpl = 0
            End If
            ' Every pass drops exactly one character here; the multi-character branches have
            ' already trimmed st so that this removes their closing marker.
            st = st.Remove(0, 1)

        Next


        ' Only the scratch bitmap and its Graphics are released; img and g stay alive for later
        ' calls and for anyone reading img.
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same tokens, positions, advances and wrap test as gyou2, but every draw goes to
    ''' img3 through g3 instead of img through g. A change to the markup handling in one method has
    ''' to be made in the other as well for the two outputs to stay alike.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xpl, rei, rei2, rei3, f, h, i, j, k, l, m, n, o As Integer
        Dim st1, st2, bu1, bu2 As String
        ' Scratch bitmap for the doubled-height brackets, local to this call and disposed at the
        ' end, as in gyou2.
        Dim canv As Bitmap = New Bitmap(50, 100)
        Dim cg As Graphics = Graphics.FromImage(canv)

        rei = 40
        yy = 12 + yy

        xpl = 0
        rei2 = 0

        ' The pass count is taken from the unpadded length; the padding added by multi-character
        ' tokens keeps st from running out before the count does.
        For ib As Integer = 1 To Len(st)
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xpl, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xpl = xpl + 22
                Else
                    xpl = xpl + 15
                End If
                rei2 = rei2 + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy)
                    xpl = xpl + 12
                    rei2 = rei2 + 1
                Else

                    ' Bracket copies are 50×200 with a white background, so on the 230 px wide
                    ' img3 one tall bracket can blank a large share of the bitmap's width below
                    ' and to its right.
                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                        cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                        g3.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                        xpl = xpl + 11
                        rei2 = rei2 + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                            cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                            g3.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                            xpl = xpl + 14 - 5 + 3
                            rei2 = rei2 + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                                g3.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                                xpl = xpl + 11
                                rei2 = rei2 + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                    cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                                    g3.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                                    xpl = xpl + 14 - 5 + 3
                                    rei2 = rei2 + 1
                                Else
                                    ' Root, plain-run and arc-run markers work exactly as in
                                    ' gyou2: the enclosed text is taken up to the next matching
                                    ' marker, and a missing closing marker makes Left throw.
                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                        st = st.Remove(0, 1) + "   "
                                        h = st.IndexOf("&")
                                        bu2 = Microsoft.VisualBasic.Left(st, h)
                                        bu1 = ""
                                        For ia As Integer = 1 To bu2.Length + 2
                                            bu1 = bu1 + " "
                                        Next
                                        st = st.Remove(0, h) + bu1
                                        g3.DrawString("√", fnt, Brushes.Black, xx + xpl + 3, yy)
                                        g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3 + 19, yy)
                                        xpl = xpl + bu2.Length * 16 + 24
                                        rei2 = rei2 + bu2.Length + 1
                                        g3.DrawLine(pen1b, xx + xpl - (bu2.Length * 16), yy + 1, xx + xpl, yy + 1)
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                            st = st.Remove(0, 1) + "   "
                                            h = st.IndexOf("@")
                                            bu2 = Microsoft.VisualBasic.Left(st, h)
                                            bu1 = ""
                                            For ia As Integer = 1 To bu2.Length + 2
                                                bu1 = bu1 + " "
                                            Next
                                            st = st.Remove(0, h) + bu1
                                            g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                            xpl = xpl + bu2.Length * 16
                                            rei2 = rei2 + bu2.Length
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                st = st.Remove(0, 1) + "   "
                                                h = st.IndexOf("¢")
                                                bu2 = Microsoft.VisualBasic.Left(st, h)
                                                bu1 = ""
                                                For ia As Integer = 1 To bu2.Length + 2
                                                    bu1 = bu1 + " "
                                                Next
                                                st = st.Remove(0, h) + bu1
                                                g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                                xpl = xpl + bu2.Length * 16
                                                rei2 = rei2 + bu2.Length
                                                g3.DrawArc(pen1b, xx + xpl - bu2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                    g3.DrawString("+", fnt, Brushes.Black, xx + xpl + 3, yy - 2)
                                                    g3.DrawString("-", fnt, Brushes.Black, xx + xpl + 3, yy + 8)
                                                    xpl = xpl + 17
                                                    rei2 = rei2 + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                        g3.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy)
                                                        xpl = xpl + 12
                                                        rei2 = rei2 + 1
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                            g3.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                            xpl = xpl + 12
                                                            rei2 = rei2 + 1
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                g3.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                                xpl = xpl + 12
                                                                rei2 = rei2 + 1
                                                            Else
                                                                ' The fraction syntax and both layout branches are
                                                                ' the same as gyou2's, including the root overline
                                                                ' drawn only when the numerator is at least as long
                                                                ' as the denominator.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                    st = st.Remove(0, 1) + "  "
                                                                    h = st.IndexOf("/")
                                                                    st1 = Microsoft.VisualBasic.Left(st, h)
                                                                    st = st.Remove(0, h + 1) + "                   " + "　" + "  "
                                                                    h = st.IndexOf("#")
                                                                    st2 = Microsoft.VisualBasic.Left(st, h)
                                                                    st = st.Remove(0, h) + "                    　 "

                                                                    xpl = xpl + 2
                                                                    If st1 = "0" Then
                                                                        g3.DrawString("0", fnt, Brushes.Black, xx + xpl, yy)
                                                                        xpl = xpl + 15
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If st2 = "1" Then
                                                                            g3.DrawString(st1, fnt, Brushes.Black, xx + xpl, yy)
                                                                            xpl = xpl + st1.Length * 15
                                                                            rei2 = rei2 + st1.Length

                                                                        Else

                                                                            ' Numerator shorter than denominator: each non-root
                                                                            ' numerator character is shifted by o = 7 px per
                                                                            ' character of difference, as in gyou2.
                                                                            If st1.Length < st2.Length Then
                                                                                o = (st2.Length - st1.Length) * 7

                                                                                m = xx + xpl + 5
                                                                                f = 0
                                                                                i = 0
                                                                                k = 0
                                                                                n = 0
                                                                                j = 0
                                                                                For ic As Integer = 0 To st1.Length - 1
                                                                                    If st1.Substring(ic, 1) = "√" Then
                                                                                        g3.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                                                                                        i = m + 15 + 5
                                                                                        m = m + 15 + 2
                                                                                        f = 6
                                                                                        n = 2
                                                                                    Else
                                                                                        If st1.Substring(ic, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fnt, Brushes.Black, m + o, yy - 14)
                                                                                            g3.DrawString("-", fnt, Brushes.Black, m + o, yy - 4)
                                                                                            m = m + 14
                                                                                        Else
                                                                                            If st1.Substring(ic, 1) = "^" Then
                                                                                                g3.DrawString("2", fntt, Brushes.Black, m + o + 4, yy - 12)
                                                                                                m = m + 10
                                                                                            Else
                                                                                                If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                                                                                                    g3.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m + o, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m + o, yy - 12)
                                                                                                End If
                                                                                                m = m + 14
                                                                                            End If
                                                                                        End If
                                                                                        If f = 6 Then
                                                                                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                                                                                j = m + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Next

                                                                                For ic As Integer = 0 To st2.Length - 1

                                                                                    If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                                                                                        g3.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g3.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12)
                                                                                    End If

                                                                                Next
                                                                                l = st2.Length * 13 + 5
                                                                                g3.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 13, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5
                                                                                rei2 = rei2 + st2.Length + 1

                                                                            Else

                                                                                ' Numerator at least as long as denominator: the
                                                                                ' denominator is shifted by o plus n, and f widens
                                                                                ' the bar by 6 px when a root is present.
                                                                                o = (st1.Length - st2.Length) * 7

                                                                                m = xx + xpl + 5
                                                                                f = 0
                                                                                i = 0
                                                                                k = 0
                                                                                n = 0
                                                                                j = 0
                                                                                For ic As Integer = 0 To st1.Length - 1
                                                                                    If st1.Substring(ic, 1) = "√" Then
                                                                                        g3.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                                                                                        i = m + 15 + 5
                                                                                        m = m + 15 + 2
                                                                                        f = 6
                                                                                        n = 2
                                                                                    Else
                                                                                        If st1.Substring(ic, 1) = "Æ" Then
                                                                                            g3.DrawString("+", fnt, Brushes.Black, m, yy - 14)
                                                                                            g3.DrawString("-", fnt, Brushes.Black, m, yy - 4)
                                                                                            m = m + 14
                                                                                        Else
                                                                                            If st1.Substring(ic, 1) = "^" Then
                                                                                                g3.DrawString("2", fntt, Brushes.Black, m + 4, yy - 12)
                                                                                                m = m + 10
                                                                                            Else
                                                                                                If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                                                                                                    g3.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g3.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m, yy - 12)
                                                                                                End If

                                                                                                m = m + 14
                                                                                            End If
                                                                                        End If
                                                                                        If f = 6 Then
                                                                                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                                                                                j = m + 5 - 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' The overline ends at the last + or - after the √,
                                                                                ' or 5 px past the numerator when there is none; see
                                                                                ' the √3+1 trace in gyou2.
                                                                                If f = 6 Then
                                                                                    k = m + 5
                                                                                    If k > j And j > 0 Then
                                                                                        g3.DrawLine(pen1b, i, yy - 11, j, yy - 11)
                                                                                    Else
                                                                                        g3.DrawLine(pen1b, i, yy - 11, k, yy - 11)
                                                                                    End If
                                                                                End If

                                                                                For ic As Integer = 0 To st2.Length - 1

                                                                                    If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                                                                                        g3.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g3.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12)
                                                                                    End If

                                                                                Next
                                                                                l = st1.Length * 14 + 5
                                                                                g3.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 7 + f, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5 + f - 5
                                                                                rei2 = rei2 + st1.Length + 1

                                                                            End If

                                                                        End If

                                                                    End If
                                                                Else
                                                                    ' Half-width characters advance 14 px, full-width
                                                                    ' ones 28 px, and ° 12 px, with the same unit counts
                                                                    ' as gyou2.
                                                                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xpl, yy)
                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                        xpl = xpl + 14
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                            xpl = xpl + 12
                                                                        Else
                                                                            xpl = xpl + 28
                                                                        End If
                                                                        rei2 = rei2 + 2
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
            ' Same wrap rule as gyou2. img3 is 230 px wide, so only an su for which 27*su plus one
            ' token stays under 230 keeps whole rows inside it.
            If rei2 >= su * 2 Or xpl > 27 * su Then
                ' Trailing 。, ，, "," or ｡ is pulled onto the end of the current row, and the
                ' balancing space keeps the pass count even.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + xpl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                rei3 = xpl
                rei2 = 0
                yy = yy + rei
                xpl = 0
            End If
            ' One character is consumed per pass, as in gyou2.
            st = st.Remove(0, 1)

        Next


        ' Only the scratch objects are released; img3 and g3 remain in use.
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the twenty-slot set: for each slot ss it reads ComboBoxss, gets four strings from
    ''' kensaku, and stores the pair daij/kotaj in mondai and dais/kotas in monkotas, at index b
    ''' (which always equals ss here) and b + 30. mondai(1–20) is cleared first. Indexes 31–50 of
    ''' both arrays are only overwritten slot by slot as each slot is stored.
    ''' </summary>
    Public Sub mon1()
        Dim aa As String
        Dim asp(4) As String
        Dim kad, daij, kotaj, dais, kotas As String
        Dim a As Integer
        Dim b As Integer
        Dim lopf As Boolean
        Dim bang, ss As Integer
        Dim monnum As Integer

        kad = ""
        ' A local monnum of 20 fixes the slot count for this method.
        monnum = 20
        For a = 1 To monnum
            mondai(a) = ""
        Next
        b = 0
        For ss = 1 To monnum
            b = b + 1
            ' The slot's problem is drawn again while daij and kotaj match the two equations of
            ' any of slots 1 to 19.
            Do
                daij = ""
                kotaj = ""
                dais = ""
                kotas = ""
                ' lopf is reset on every attempt, so only a match found on this attempt causes
                ' another draw.
                lopf = False

                ' The cases differ only in which combo box is read. An empty or unknown selection
                ' makes kensaku return four empty strings, and the slot is then stored empty
                ' without a retry.
                Select Case ss
                    Case 1
                        kad = ComboBox1.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)


                    Case 2
                        kad = ComboBox2.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)
                    Case 3
                        kad = ComboBox3.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 4
                        kad = ComboBox4.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)


                    Case 5
                        kad = ComboBox5.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 6
                        kad = ComboBox6.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)
                    Case 7
                        kad = ComboBox7.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 8
                        kad = ComboBox8.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 9
                        kad = ComboBox9.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)


                    Case 10
                        kad = ComboBox10.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)
                    Case 11
                        kad = ComboBox11.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 12
                        kad = ComboBox12.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)


                    Case 13
                        kad = ComboBox13.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 14
                        kad = ComboBox14.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 15
                        kad = ComboBox15.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 16
                        kad = ComboBox16.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 17
                        kad = ComboBox17.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 18
                        kad = ComboBox18.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 19
                        kad = ComboBox19.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)

                    Case 20
                        kad = ComboBox20.Text
                        asp = kensaku(kad)
                        daij = asp(0)
                        kotaj = asp(1)
                        dais = asp(2)
                        kotas = asp(3)


                End Select

                ' aa is only tested for emptiness: a pair whose two strings are both empty is
                ' never treated as a duplicate.
                aa = daij + kotaj

                ' Slot 20 is filled last, so comparing against slots 1 to 19 covers every earlier
                ' slot. The loop ends only when the Form11 routine returns a pair not already
                ' stored, so it relies on that routine giving a different pair on a later call.
                For bang = 1 To monnum - 1
                    If daij = mondai(bang) And kotaj = mondai(bang + 30) And aa <> "" Then
                        lopf = True
                    End If
                Next
            Loop While lopf = True
            ' The pair is stored only after it has passed the check, and its two companion strings
            ' go into monkotas at the same two indexes.
            mondai(b) = daij
            mondai(b + 30) = kotaj
            monkotas(b) = dais
            monkotas(b + 30) = kotas

        Next


    End Sub
    ''' <summary>
    ''' Maps a code A1–A7 to Form11.renritu01 to renritu07, runs it, and returns Form11's dai1,
    ''' dai2, kota1 and kota2 at indexes 0–3 in that order. Form11 is used through its default
    ''' instance, and its fields are read right after the call returns. Any other text, including an
    ''' empty one, returns four empty strings, and index 4 of the returned array stays Nothing.
    ''' </summary>
    Public Function kensaku(ByVal st As String) As String()

        Dim rere(4) As String
        Dim odai1 As String
        Dim odai2 As String
        Dim okota1 As String
        Dim okota2 As String


        odai1 = ""
        odai2 = ""
        okota1 = ""
        okota2 = ""

        ' Select Case compares the whole text, so a code with extra spaces or other characters
        ' falls through to the empty result.
        Select Case st
            Case "A1"

                Form11.renritu01()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2


            Case "A2"

                Form11.renritu02()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2


            Case "A3"

                Form11.renritu03()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2

            Case "A4"

                Form11.renritu04()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2


            Case "A5"

                Form11.renritu05()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2


            Case "A6"

                Form11.renritu06()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2


            Case "A7"

                Form11.renritu07()
                odai1 = Form11.dai1
                odai2 = Form11.dai2
                okota1 = Form11.kota1
                okota2 = Form11.kota2


        End Select
        ' rere is a new array on each call, so the array mon1 receives is never shared with an
        ' earlier call.
        rere(0) = odai1
        rere(1) = odai2
        rere(2) = okota1
        rere(3) = okota2

        Return rere
    End Function


    ''' <summary>
    ''' mon1 fills mondai and monkotas before Form16 and Form17 are shown again, so anything those
    ''' forms read from this form's public arrays when they open is already current.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
        Form16.Close()
        Form16.Show()
        Form17.Close()
        Form17.Show()


    End Sub

    ''' <summary>
    ''' Form16 and Form17 are closed along with this form.
    ''' </summary>
    Private Sub Form15_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form16.Close()
        Form17.Close()

    End Sub

    ''' <summary>
    ''' Copies ComboBox31's choice into slots 1–4; the buttons below do the same for slots 5–8,
    ''' 9–12, 13–16 and 17–20.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ComboBox1.Text = ComboBox31.Text
        ComboBox2.Text = ComboBox31.Text
        ComboBox3.Text = ComboBox31.Text
        ComboBox4.Text = ComboBox31.Text

    End Sub

    ''' <summary>
    ''' ComboBox32 sets slots 5–8.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ComboBox5.Text = ComboBox32.Text
        ComboBox6.Text = ComboBox32.Text
        ComboBox7.Text = ComboBox32.Text
        ComboBox8.Text = ComboBox32.Text


    End Sub

    ''' <summary>
    ''' ComboBox33 sets slots 9–12.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ComboBox9.Text = ComboBox33.Text
        ComboBox10.Text = ComboBox33.Text
        ComboBox11.Text = ComboBox33.Text
        ComboBox12.Text = ComboBox33.Text

    End Sub

    ''' <summary>
    ''' ComboBox34 sets slots 13–16.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ComboBox13.Text = ComboBox34.Text
        ComboBox14.Text = ComboBox34.Text
        ComboBox15.Text = ComboBox34.Text
        ComboBox16.Text = ComboBox34.Text

    End Sub

    ''' <summary>
    ''' ComboBox39 sets slots 17–20.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ComboBox17.Text = ComboBox39.Text
        ComboBox18.Text = ComboBox39.Text
        ComboBox19.Text = ComboBox39.Text
        ComboBox20.Text = ComboBox39.Text

    End Sub

    ''' <summary>
    ''' Saves the twenty slot choices in Shift_JIS as one line of comma-terminated fields, such as
    ''' "A1,A3,…,A7,", with no line break. The file is written as datar11 plus ComboBox37's text,
    ''' and any existing file of that name is overwritten.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        ' 共通の保存先パス
        Dim sWriter As StreamWriter = Nothing
        ' GetFullPath resolves the relative folder against the current working directory, not the
        ' program's own folder.
        Dim strpass As String = Path.GetFullPath(".\datar11\")
        ' フォルダが存在しなければ作成
        If Not Directory.Exists(strpass) Then
            ' The folder is created before the file name is checked, so even an aborted save
            ' leaves it in place.
            MessageBox.Show("フォルダー[" & strpass & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(strpass)
        End If

        ' An empty name ends the save with a message; any other text, including one with path
        ' characters, is appended to the folder path as it is.
        If ComboBox37.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
            Exit Sub
        End If

        Try
            ' False for append means an existing file is replaced. A choice that contains a comma
            ' would be read back as two fields by Button9.
            sWriter = New StreamWriter(strpass & ComboBox37.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

            sWriter.Write(ComboBox1.Text + ",")
            sWriter.Write(ComboBox2.Text + ",")
            sWriter.Write(ComboBox3.Text + ",")
            sWriter.Write(ComboBox4.Text + ",")
            sWriter.Write(ComboBox5.Text + ",")
            sWriter.Write(ComboBox6.Text + ",")
            sWriter.Write(ComboBox7.Text + ",")
            sWriter.Write(ComboBox8.Text + ",")
            sWriter.Write(ComboBox9.Text + ",")
            sWriter.Write(ComboBox10.Text + ",")
            sWriter.Write(ComboBox11.Text + ",")
            sWriter.Write(ComboBox12.Text + ",")
            sWriter.Write(ComboBox13.Text + ",")
            sWriter.Write(ComboBox14.Text + ",")
            sWriter.Write(ComboBox15.Text + ",")
            sWriter.Write(ComboBox16.Text + ",")
            sWriter.Write(ComboBox17.Text + ",")
            sWriter.Write(ComboBox18.Text + ",")
            sWriter.Write(ComboBox19.Text + ",")
            sWriter.Write(ComboBox20.Text + ",")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            ' The writer is closed in Finally, so the file handle is released even when a Write
            ' fails; a partly written file is left as it is.
            If Not sWriter Is Nothing Then
                sWriter.Close()
                sWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first line of datar11 plus ComboBox38's text and splits it on commas. A file saved
    ''' by Button8 gives 21 fields, the last one empty after the trailing comma, and only fields
    ''' 0–19 are used. This does not create the folder.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim sReader As StreamReader = Nothing
        Dim strpass As String = Path.GetFullPath(".\datar11\")
        ' Without a chosen name the load stops before any combo box is touched.
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        End If

        strpass = strpass & ComboBox38.Text

        Try
            sReader = New StreamReader(strpass, System.Text.Encoding.GetEncoding("shift_jis"))

            ' An empty file makes ReadLine return Nothing and Split throw. A line with fewer than
            ' 20 fields throws at the first missing index, after the earlier combo boxes have
            ' already been set. Both cases are caught and shown below.
            Dim buf As String() = sReader.ReadLine().Split(New Char() {","c})
            ComboBox1.Text = buf(0)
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
            ComboBox20.Text = buf(19)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "呼込できませんでした。")
        Finally
            ' The reader is closed in Finally whether or not the fields were applied.
            If Not sReader Is Nothing Then
                sReader.Close()
                sReader.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every mouse move over ComboBox37 and refreshes the file lists of both ComboBox37 and
    ''' ComboBox38 from datar11, creating the folder first if needed. The lists hold bare file
    ''' names, which Button8 and Button9 join back onto the folder path.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove

        Dim strpass As String = Path.GetFullPath(".\datar11\")
        If Not Directory.Exists(strpass) Then
            MessageBox.Show("フォルダー[" & strpass & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(strpass)
        End If

        ' Both lists are cleared first, so each refresh lists the folder's current contents only
        ' once.
        With ComboBox37
            .Items.Clear()
        End With

        With ComboBox38
            .Items.Clear()
        End With

        Dim files As String() = System.IO.Directory.GetFiles(strpass)

        For Each flnm As String In files

            ComboBox37.Items.Add(System.IO.Path.GetFileName(flnm))
        Next

        files = System.IO.Directory.GetFiles(strpass)

        For Each flnm As String In files
            ComboBox38.Items.Add(System.IO.Path.GetFileName(flnm))
        Next
    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox37's handler, triggered by mouse moves over ComboBox38, so either
    ''' combo box shows current files when the pointer reaches it.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        Dim strpass As String = Path.GetFullPath(".\datar11\")
        If Not Directory.Exists(strpass) Then
            MessageBox.Show("フォルダー[" & strpass & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(strpass)
        End If

        With ComboBox37
            .Items.Clear()
        End With

        With ComboBox38
            .Items.Clear()
        End With

        ' Only file names are listed; GetFiles does not include subfolders.
        Dim files As String() = System.IO.Directory.GetFiles(strpass)

        For Each flnm As String In files

            ComboBox37.Items.Add(System.IO.Path.GetFileName(flnm))
        Next

        files = System.IO.Directory.GetFiles(strpass)

        For Each flnm As String In files
            ComboBox38.Items.Add(System.IO.Path.GetFileName(flnm))
        Next
    End Sub

    ''' <summary>
    ''' Fills the twenty slot combo boxes and the five group combo boxes with the same seven codes.
    ''' Clearing first drops any items set elsewhere, so each list holds exactly these codes.
    ''' </summary>
    Private Sub Form15_Load(sender As Object, e As EventArgs) Handles MyBase.Load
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

        ' These codes have to match the Case labels in kensaku; a code that kensaku does not list
        ' produces an empty slot.
        Dim sss() As String = New String() {"A1", "A2", "A3", "A4", "A5", "A6", "A7"}

        ComboBox1.Items.AddRange(sss)
        ComboBox2.Items.AddRange(sss)
        ComboBox3.Items.AddRange(sss)
        ComboBox4.Items.AddRange(sss)
        ComboBox5.Items.AddRange(sss)
        ComboBox6.Items.AddRange(sss)
        ComboBox7.Items.AddRange(sss)
        ComboBox8.Items.AddRange(sss)
        ComboBox9.Items.AddRange(sss)
        ComboBox10.Items.AddRange(sss)
        ComboBox11.Items.AddRange(sss)
        ComboBox12.Items.AddRange(sss)
        ComboBox13.Items.AddRange(sss)
        ComboBox14.Items.AddRange(sss)
        ComboBox15.Items.AddRange(sss)
        ComboBox16.Items.AddRange(sss)
        ComboBox17.Items.AddRange(sss)
        ComboBox18.Items.AddRange(sss)
        ComboBox19.Items.AddRange(sss)
        ComboBox20.Items.AddRange(sss)

        ComboBox31.Items.AddRange(sss)
        ComboBox32.Items.AddRange(sss)
        ComboBox33.Items.AddRange(sss)
        ComboBox34.Items.AddRange(sss)
        ComboBox39.Items.AddRange(sss)

    End Sub


End Class
