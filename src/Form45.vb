' Builds a list of generated items from codes picked in twenty combo boxes, and lays out marked-up
' formula text on bitmaps. Button1 runs mon1, which passes each selected code through kensaku to a
' routine on Form11, Form21, Form31 or Form41. It reads back four strings from that form's fields,
' stores them in the public mondai and monkotas arrays, and then reopens Form46 and Form47. gyou2
' and gyou23 share one character-by-character layout scheme and draw onto img and img3, with LenB
' choosing between a half and a full advance for ordinary characters. The twenty selections can be
' saved to, and reloaded from, one comma-separated Shift_JIS line in a datar41 folder under the
' working directory, and that folder's file list is refreshed into two combo boxes as the mouse
' moves over them.
Imports System.IO
Imports System.Text

Public Class Form45
    ''' <summary>
    ''' Returns the number of bytes stTarget takes in Shift_JIS. gyou2 and gyou23 compare it with
    ''' the character count: one byte for one character marks a half-width character and two bytes a
    ''' full-width one, which decides between the 14 px and 28 px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Dim iRtn As Integer
        iRtn = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
        Return iRtn
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length.
    ''' sRight("abcde", 2) gives "de" through Substring(3). A zero length gives an empty string, and
    ''' a negative one makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
        Return stTarget
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length.
    ''' sLeft("abcde", 2) gives "ab", zero gives an empty string, and a negative length makes
    ''' Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        End If
        Return stTarget
    End Function
    ''' <summary>
    ''' Each bitmap below is paired with a Graphics created from it when the form is constructed.
    ''' Drawing through that Graphics changes the bitmap, and both last as long as the form.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As New Bitmap(600, 600)
    Private gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As New Bitmap(600, 50)
    Private g4c1 As Graphics = Graphics.FromImage(g4can1)
    ''' <summary>
    ''' img, 1300 by 600 px, is the surface gyou2 draws on through g. It is public, so code outside
    ''' the form can read the finished image.
    ''' </summary>
    Public img As Bitmap = New Bitmap(1300, 600)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As Bitmap = New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3, 230 by 600 px, is the surface gyou23 draws on through g3. The wrap test fires only
    ''' once xpl passes 27*su, so su = 8 lets a row run to about 216 px past xx before it wraps.
    ''' </summary>
    Public img3 As Bitmap = New Bitmap(230, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private img4 As Bitmap = New Bitmap(600, 600)
    Private g4 As Graphics = Graphics.FromImage(img4)
    Private pic As Bitmap = New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)


    ''' <summary>
    ''' The layout routines use fnt for ordinary text, fntcc for italic lowercase letters and fntt
    ''' for the small digits. Their fixed pixel advances assume these sizes, so changing a size
    ''' leaves the spacing unchanged.
    ''' </summary>
    Private fntcm As Font = New Font("Times New Roman", 23)
    Private fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As Font = New Font("ＭＳ 明朝", 20)
    Private fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As Font = New Font("Times New Roman", 26)
    Private fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntg As Font = New Font("ＭＳ 明朝", 16)
    Private fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Private fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every fraction bar, radical overline and arc in the layout routines.
    ''' </summary>
    Private pen1b As Pen = New Pen(Color.Black, 1)
    Private pen2b As Pen = New Pen(Color.Black, 2)
    Private pen3b As Pen = New Pen(Color.Black, 3)
    Private pen4b As Pen = New Pen(Color.Black, 4)
    Private hpen As Pen = New Pen(Color.Black, 1)
    Private npen As Pen = New Pen(Color.Black, 1)
    Private pen1r As Pen = New Pen(Color.Red, 1)
    Private rnd As Random = New Random()
    Public monkota() As String = New String(100) {}
    ''' <summary>
    ''' monkotas uses the same layout as mondai for the third and fourth strings of each slot.
    ''' </summary>
    Public monkotas() As String = New String(100) {}
    ''' <summary>
    ''' mon1 stores the first string of slot s at index s and the second at s + 30, for s = 1 to 20,
    ''' so only indexes 1 to 20 and 31 to 50 are used.
    ''' </summary>
    Public mondai() As String = New String(120) {}
    Public monnum As Integer
    ''' <summary>
    ''' mon1 declares locals named dai, dai1, dai2, kota1 and kota2, which hide these fields, so
    ''' mon1 never writes them.
    ''' </summary>
    Public dai As String
    Public kota As String
    Public dai1 As String
    Public dai2 As String
    Public zan1 As String
    Public zan2 As String
    Public za() As String = New String(100) {}
    Public kota1 As String
    Public kota2 As String
    Public kota11 As String
    Public kota22 As String
    ''' <summary>
    ''' Draws the marked-up string st on img through g. Each pass of the loop looks at the first
    ''' character of st, draws it or the group it opens, advances xpl and rei2, runs the wrap test
    ''' and then removes one character from the front. Lowercase letters are italic. ~ and ^ draw a
    ''' small 3 or 2, and Ò and Ó draw them 12 px higher. Æ stacks + over -, Í Ì Ú Ù draw tall
    ''' brackets, and &amp;..&amp;, @..@, ¢..¢ and #a/b# are groups.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xpl As Integer
        Dim rei As Integer
        Dim ic As Integer
        Dim h As Integer
        Dim rei2 As Integer
        Dim o As Integer
        Dim ia As Integer
        Dim st1 As String
        Dim st2 As String
        Dim bu1 As String
        Dim bu2 As String
        Dim rei3 As Integer
        Dim l As Integer
        Dim ib As Integer
        Dim kaisu As Integer
        Dim i As Integer
        Dim k As Integer
        Dim n As Integer
        Dim m As Integer
        Dim f As Integer
        Dim j As Integer
        ' Scratch canvas for the tall brackets. The glyph is drawn into this 50 by 100 px bitmap
        ' and then onto img at 50 by 200 px, which doubles its height. The white fill is copied
        ' along with it, so each bracket blanks a 50 by 200 px area from its own position, and
        ' glyphs drawn later go on top.
        Dim canv As Bitmap = New Bitmap(50, 100)
        Dim cg As Graphics
        cg = Graphics.FromImage(canv)
        rei = 40 ' 行間隔
        ' Rows start 12 px down so that fraction numerators, drawn at yy - 12, begin at the yy the
        ' caller passed. Denominators and bars then sit at yy + 11 and yy + 13.
        yy = 12 + yy
        xpl = 0
        rei2 = 0
        ' xpl is the pen offset in px from xx, and rei2 the line length in half-width units. A
        ' line wraps once rei2 reaches su*2 or xpl passes 27*su. With su = 20 that is 40 units or
        ' more than 540 px. The wrap test runs only after a whole character or group is drawn, so
        ' a long group can pass the limit.
        kaisu = st.Length
        '行配置ｙ開始
        For ib = 1 To kaisu
            ' A lowercase letter is drawn in italic 4 px above the normal text top. m and w take
            ' 22 px and every other letter 15 px, and each counts one unit toward the wrap.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xpl, yy - 6 + 2)

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xpl = xpl + 22
                Else
                    xpl = xpl + 15
                End If
                rei2 = rei2 + 1
                GoTo 2
            End If
            ' The small 3 here and the small 2 for ^ line up their tops with full-size text, so
            ' they sit high. Each takes 12 px and one unit.
            If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            ' Í and Ú draw ( and { 5 px in with an 11 px advance. Ì and Ù draw ) and } 3 px in
            ' with a 12 px advance (14 - 5 + 3). The glyph starts 7 or 4 px left of the scratch
            ' canvas edge, so part of its left side falls outside it.
            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                xpl = xpl + 11
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                xpl = xpl + 14 - 5 + 3
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                xpl = xpl + 11
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                xpl = xpl + 14 - 5 + 3
                rei2 = rei2 + 1
                GoTo 2
            End If

            ' "&text&" draws the text under a radical: a √ sign, the text 19 px to its right, and
            ' a 1 px overline. For "&3&", xpl grows by 1*16+24 = 40 and rei2 by 2.
            If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' The loop count kaisu is the original length, but this token consumes its
                ' whole group in one pass. The spaces appended here and below keep st long enough
                ' that Left and Remove(0, 1) still have a character on every remaining pass,
                ' because Remove(0, 1) on an empty string throws. The extra blanks are drawn at
                ' the end of the text.
                st = st.Remove(0, 1) + "   "
                ' h is the number of characters between the two & marks. Without a closing &,
                ' IndexOf returns -1 and Left with a negative length throws.
                h = st.IndexOf("&")
                bu2 = Microsoft.VisualBasic.Left(st, h)
                bu1 = ""
                For ia = 1 To bu2.Length + 2
                    bu1 += " "
                Next
                st = st.Remove(0, h) + bu1
                g.DrawString("√", fnt, Brushes.Black, xx + xpl + 3, yy)
                g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3 + 19, yy)

                xpl = xpl + bu2.Length * 16 + 24
                rei2 = rei2 + bu2.Length + 1
                ' The overline starts bu2.Length*16 px left of the new xpl, which is 24 px past
                ' the old xpl and just right of the √, and it ends at the new xpl.
                g.DrawLine(pen1b, xx + xpl - bu2.Length * 16, yy + 1, xx + xpl, yy + 1)
                GoTo 2
            End If
            ' @text@ draws its text as one unbroken run with a 16 px advance and one unit per
            ' character. For "@ab@X", st is "@X" plus seven spaces after the two Remove calls
            ' below, and the Remove at the end of the pass drops the closing @.
            If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("@")
                bu2 = Microsoft.VisualBasic.Left(st, h)
                bu1 = ""
                For ia = 1 To bu2.Length + 2
                    bu1 += " "
                Next
                st = st.Remove(0, h) + bu1
                g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)

                xpl = xpl + bu2.Length * 16

                rei2 = rei2 + bu2.Length
                GoTo 2
            End If
            ' ¢text¢ draws its run as @ does and adds the upper part of a 24 by 10 px ellipse,
            ' from 185 to 355 degrees, over the middle of the run. With two characters from xpl =
            ' 0, the text ends at 32 and the arc spans 8 to 32, centred at 20.
            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("¢")
                bu2 = Microsoft.VisualBasic.Left(st, h)
                bu1 = ""
                For ia = 1 To bu2.Length + 2
                    bu1 += " "
                Next
                st = st.Remove(0, h) + bu1
                g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                xpl = xpl + bu2.Length * 16
                rei2 = rei2 + bu2.Length
                g.DrawArc(pen1b, xx + xpl - bu2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                GoTo 2
            End If
            ' Æ stacks a + 10 px above a -, giving one 17 px wide sign.
            If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + xpl + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + xpl + 3, yy + 8)
                xpl = xpl + 17
                rei2 = rei2 + 1
                GoTo 2
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            ' #num/den# is a fraction. The first Remove and IndexOf take st1 up to the /, and the
            ' next pair take st2 up to the closing #, which is left at the front for the Remove at
            ' the end of the pass. For "#3/4#x", st1 = "3", st2 = "4" and st then starts "#x".
            If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                h = st.IndexOf("/")
                st1 = Microsoft.VisualBasic.Left(st, h)
                st = st.Remove(0, h + 1) + "                   　  "
                h = st.IndexOf("#")
                st2 = Microsoft.VisualBasic.Left(st, h)
                st = st.Remove(0, h) + "                    　 "
                ' A 2 px gap before every fraction, kept by the zero and whole-number cases below
                ' as well.
                xpl = xpl + 2
                ' A numerator of exactly "0" draws just 0 with a 15 px advance. A denominator of
                ' exactly "1" draws the numerator inline at 15 px per character, so "#7/1#" shows
                ' 7.
                If st1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + xpl, yy)
                    xpl = xpl + 15
                    rei2 = rei2 + 1
                    GoTo 2
                End If
                If st2 = "1" Then
                    g.DrawString(st1, fnt, Brushes.Black, xx + xpl, yy)
                    xpl = xpl + st1.Length * 15
                    rei2 = rei2 + st1.Length
                    GoTo 2
                End If
                ' Otherwise the shorter part is centred by 7 px per character of difference, which
                ' is half the 14 px advance. For "#1/12#", o = (2-1)*7 = 7, so the 1 sits over
                ' the middle of the 12.
                If st1.Length < st2.Length Then
                    o = (st2.Length - st1.Length) * 7
                    ' m is the absolute x of the next numerator glyph. f, i, j, k and n are reset
                    ' here because they would otherwise carry radical state from an earlier
                    ' fraction.
                    m = xx + xpl + 5
                    f = 0
                    i = 0
                    k = 0
                    n = 0
                    j = 0

                    For ic = 0 To st1.Length - 1
                        ' A "√" in the numerator starts a radical. i remembers where its
                        ' overline begins, and f = 6 widens the bar and the advance by 6 px.
                        If st1.Substring(ic, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                            i = m + 15 + 5
                            m = m + 15 + 2
                            f = 6
                            n = 2
                            GoTo 1
                        End If
                        ' Inside a numerator, Æ draws ± 2 px higher than the other numerator
                        ' glyphs with a 14 px step, and ^ draws a small 2 4 px in with a 10 px
                        ' step.
                        If st1.Substring(ic, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, m + o, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, m + o, yy - 4)
                            m = m + 14

                            GoTo 1
                        End If
                        If st1.Substring(ic, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, m + o + 4, yy - 12)
                            m = m + 10
                            GoTo 1
                        End If
                        ' Numerator glyphs are drawn at yy - 12, the caller's yy, with italic
                        ' letters 3 px higher, and each step is 14 px.
                        If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                            g.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m + o, yy - 12 - 5 + 2)
                        Else
                            g.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m + o, yy - 12)
                        End If
                        m = m + 14

1:                      If f = 6 Then
                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                j = m + 5 - 14
                            End If
                        End If
                    Next
                    ' Denominator glyphs sit 23 px below the numerator, at yy + 11. They start at
                    ' xpl + 5 with a 15 px step and are left-aligned, because here the denominator
                    ' is the longer part.
                    For ic = 0 To st2.Length - 1
                        If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                            g.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12 - 5 + 2)
                        Else
                            g.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12)
                        End If
                    Next
                    ' A two-character denominator gives l = 2*13+5 = 31, a bar from xpl+5 to
                    ' xpl+44, and xpl growing by 31+12 = 43.
                    l = st2.Length * 13 + 5
                    ' The bar lies at yy + 13, 2 px below the top of the denominator.
                    g.DrawLine(pen1b, xx + xpl + 5, 23 + 2 + yy - 12, xx + xpl + l + 13, 23 + 2 + yy - 12)
                    xpl = xpl + l + 7 + 5
                    rei2 = rei2 + st2.Length + 1
                Else
                    ' Here the numerator is at least as long, so it starts at xpl + 5 unshifted.
                    ' The denominator moves right by o, plus n = 2 when the numerator holds a
                    ' radical. "#12/3#" gives o = 7.
                    o = (st1.Length - st2.Length) * 7
                    m = xx + xpl + 5
                    f = 0
                    i = 0
                    k = 0
                    n = 0
                    j = 0

                    For ic = 0 To st1.Length - 1

                        If st1.Substring(ic, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                            i = m + 15 + 5
                            m = m + 15 + 2
                            f = 6
                            n = 2
                            GoTo 3
                        End If
                        If st1.Substring(ic, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, m, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, m, yy - 4)
                            m = m + 14

                            GoTo 3
                        End If
                        If st1.Substring(ic, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, m + 4, yy - 12)
                            m = m + 10
                            GoTo 3
                        End If
                        If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                            g.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m, yy - 12 - 5 + 2)
                        Else
                            g.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m, yy - 12)
                        End If
                        m = m + 14

3:                      If f = 6 Then
                            ' Each "+" or "-" after the √ moves j, so the overline stops at
                            ' the last such sign. In "√3+1" it covers only the 3.
                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                j = m + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline runs to j when a sign followed the √. Otherwise it runs to
                    ' just past the last numerator glyph.
                    If f = 6 Then
                        k = m + 5
                        If k > j And j > 0 Then
                            g.DrawLine(pen1b, i, yy - 11, j, yy - 11)
                        Else
                            g.DrawLine(pen1b, i, yy - 11, k, yy - 11)
                        End If

                    End If
                    For ic = 0 To st2.Length - 1
                        If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                            g.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12 - 5 + 2)
                        Else
                            g.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12)
                        End If
                    Next
                    ' With a numerator at least as long as the denominator, e.g. "#3/4#", l =
                    ' 1*14+5 = 19. xpl then grows by 2+19+7 = 28 in total, plus f when there is a
                    ' radical.
                    l = st1.Length * 14 + 5
                    ' The bar runs from xpl + 5 to xpl + l + 7 + f, so a radical in the numerator
                    ' lengthens it by 6 px.
                    g.DrawLine(pen1b, xx + xpl + 5, 23 + 2 + yy - 12, xx + xpl + l + 7 + f, 23 + 2 + yy - 12)
                    xpl = xpl + l + 7 + 5 + f - 5
                    ' A fraction counts as its numerator length plus one unit toward the wrap, so
                    ' "#3/4#" adds 2.
                    rei2 = rei2 + st1.Length + 1
                End If


            Else
                ' Any other character is drawn in fnt at the row top.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xpl, yy)

                ' A character that LenB counts as one byte is half-width and takes 14 px and one
                ' unit. Two bytes means full-width, with 28 px and two units, except ° which
                ' advances only 12 px but still counts two units. With su = 20, twenty full-width
                ' characters fill a row.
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
2:          If rei2 >= su * 2 Or xpl > 27 * su Then
                ' When the next character is 。，,｡ it is drawn at the end of the row being closed
                ' instead of opening the next one. Appending a space and removing the current
                ' character leaves the punctuation at the front, so the Remove at the end of the
                ' pass drops it and st keeps its length for the loop.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xpl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                rei3 = xpl
                ' A new row resets rei2 and xpl to 0 and moves yy down by rei (40 px). xx stays
                ' the same, so every row is left-aligned.
                rei2 = 0
                yy = yy + rei
                xpl = 0
            End If
            ' Drops the character or closing marker that this pass handled.
            st = st.Remove(0, 1)
        Next
        ' The scratch canvas and its Graphics are created on every call and released here, while
        ' img and g are form fields and stay.
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout as gyou2, drawing on img3 through g3 instead of img through g. Every token,
    ''' advance and wrap rule matches, so a change to one needs the same change in the other for
    ''' both images to stay alike.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xpl As Integer
        Dim rei As Integer
        Dim ic As Integer
        Dim h As Integer
        Dim rei2 As Integer
        Dim o As Integer
        Dim ia As Integer
        Dim st1 As String
        Dim st2 As String
        Dim bu1 As String
        Dim bu2 As String
        Dim rei3 As Integer
        Dim l As Integer
        Dim ib As Integer
        Dim kaisu As Integer
        Dim i As Integer
        Dim k As Integer
        Dim n As Integer
        Dim m As Integer
        Dim f As Integer
        Dim j As Integer
        Dim canv As Bitmap = New Bitmap(50, 100)
        Dim cg As Graphics
        cg = Graphics.FromImage(canv)
        rei = 40 ' 行間隔
        yy = 12 + yy
        xpl = 0
        rei2 = 0
        kaisu = st.Length
        '行配置ｙ開始
        For ib = 1 To kaisu
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xpl, yy - 6 + 2)

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xpl = xpl + 22
                Else
                    xpl = xpl + 15
                End If
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                xpl = xpl + 11
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                xpl = xpl + 14 - 5 + 3
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                xpl = xpl + 11
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                xpl = xpl + 14 - 5 + 3
                rei2 = rei2 + 1
                GoTo 2
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("&")
                bu2 = Microsoft.VisualBasic.Left(st, h)
                bu1 = ""
                For ia = 1 To bu2.Length + 2
                    bu1 += " "
                Next
                st = st.Remove(0, h) + bu1
                g3.DrawString("√", fnt, Brushes.Black, xx + xpl + 3, yy)
                g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3 + 19, yy)

                xpl = xpl + bu2.Length * 16 + 24
                rei2 = rei2 + bu2.Length + 1
                g3.DrawLine(pen1b, xx + xpl - bu2.Length * 16, yy + 1, xx + xpl, yy + 1)
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("@")
                bu2 = Microsoft.VisualBasic.Left(st, h)
                bu1 = ""
                For ia = 1 To bu2.Length + 2
                    bu1 += " "
                Next
                st = st.Remove(0, h) + bu1
                g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)

                xpl = xpl + bu2.Length * 16

                rei2 = rei2 + bu2.Length
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                h = st.IndexOf("¢")
                bu2 = Microsoft.VisualBasic.Left(st, h)
                bu1 = ""
                For ia = 1 To bu2.Length + 2
                    bu1 += " "
                Next
                st = st.Remove(0, h) + bu1
                g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                xpl = xpl + bu2.Length * 16
                rei2 = rei2 + bu2.Length
                g3.DrawArc(pen1b, xx + xpl - bu2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + xpl + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + xpl + 3, yy + 8)
                xpl = xpl + 17
                rei2 = rei2 + 1
                GoTo 2
            End If

            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                xpl = xpl + 12
                rei2 = rei2 + 1
                GoTo 2
            End If
            If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                h = st.IndexOf("/")
                st1 = Microsoft.VisualBasic.Left(st, h)
                st = st.Remove(0, h + 1) + "                   　  "
                h = st.IndexOf("#")
                st2 = Microsoft.VisualBasic.Left(st, h)
                st = st.Remove(0, h) + "                    　 "
                xpl = xpl + 2
                If st1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + xpl, yy)
                    xpl = xpl + 15
                    rei2 = rei2 + 1
                    GoTo 2
                End If
                If st2 = "1" Then
                    g3.DrawString(st1, fnt, Brushes.Black, xx + xpl, yy)
                    ' "#25/1#" advances xpl by 2 + 2*15 = 32 and adds 2 units.
                    xpl = xpl + st1.Length * 15
                    rei2 = rei2 + st1.Length
                    GoTo 2
                End If
                If st1.Length < st2.Length Then
                    o = (st2.Length - st1.Length) * 7
                    m = xx + xpl + 5
                    f = 0
                    i = 0
                    k = 0
                    n = 0
                    j = 0

                    For ic = 0 To st1.Length - 1
                        If st1.Substring(ic, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                            i = m + 15 + 5
                            m = m + 15 + 2
                            f = 6
                            n = 2
                            GoTo 1
                        End If
                        If st1.Substring(ic, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, m + o, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, m + o, yy - 4)
                            m = m + 14

                            GoTo 1
                        End If
                        If st1.Substring(ic, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, m + o + 4, yy - 12)
                            m = m + 10
                            GoTo 1
                        End If
                        If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                            g3.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m + o, yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m + o, yy - 12)
                        End If
                        m = m + 14

1:                      If f = 6 Then
                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                j = m + 5 - 14
                            End If
                        End If
                    Next
                    For ic = 0 To st2.Length - 1
                        If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                            g3.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12)
                        End If
                    Next
                    ' "#1/234#" gives o = 14 and l = 44. The bar runs from xpl + 5 to xpl + 57,
                    ' and together with the 2 px gap xpl grows by 58 while rei2 grows by 4.
                    l = st2.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + xpl + 5, 23 + 2 + yy - 12, xx + xpl + l + 13, 23 + 2 + yy - 12)
                    xpl = xpl + l + 7 + 5
                    rei2 = rei2 + st2.Length + 1
                Else
                    o = (st1.Length - st2.Length) * 7
                    m = xx + xpl + 5
                    f = 0
                    i = 0
                    k = 0
                    n = 0
                    j = 0

                    For ic = 0 To st1.Length - 1

                        ' For "#√3/2#", i = m + 20 starts the overline after the √ and m moves 17
                        ' before the 3 is drawn. k then ends the overline 16 px later. f = 6 gives
                        ' l = 33, a bar ending at xpl + 46 and a 46 px advance, and n = 2 shifts
                        ' the 2 right with o = 7.
                        If st1.Substring(ic, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                            i = m + 15 + 5
                            m = m + 15 + 2
                            f = 6
                            n = 2
                            GoTo 3
                        End If
                        If st1.Substring(ic, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, m, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, m, yy - 4)
                            m = m + 14

                            GoTo 3
                        End If
                        If st1.Substring(ic, 1) = "^" Then
                            g3.DrawString("2", fntt, Brushes.Black, m + 4, yy - 12)
                            m = m + 10
                            GoTo 3
                        End If
                        If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                            g3.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m, yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m, yy - 12)
                        End If
                        m = m + 14

3:                      If f = 6 Then
                            If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then
                                j = m + 5 - 14
                            End If
                        End If
                    Next
                    If f = 6 Then
                        k = m + 5
                        If k > j And j > 0 Then
                            g3.DrawLine(pen1b, i, yy - 11, j, yy - 11)
                        Else
                            g3.DrawLine(pen1b, i, yy - 11, k, yy - 11)
                        End If

                    End If
                    For ic = 0 To st2.Length - 1
                        If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                            g3.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12)
                        End If
                    Next
                    ' "#123/4#" with no radical gives l = 47, a bar from xpl + 5 to xpl + 54, and
                    ' total growth of 2 + 54 = 56 px, while o = 14 centres the 4.
                    l = st1.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + xpl + 5, 23 + 2 + yy - 12, xx + xpl + l + 7 + f, 23 + 2 + yy - 12)
                    xpl = xpl + l + 7 + 5 + f - 5
                    rei2 = rei2 + st1.Length + 1
                End If


            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xpl, yy)

                ' "A" is one byte in Shift_JIS and takes 14 px. "あ" is two bytes and takes 28 px
                ' and two units.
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
2:          If rei2 >= su * 2 Or xpl > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xpl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                rei3 = xpl
                rei2 = 0
                yy = yy + rei
                xpl = 0
            End If
            st = st.Remove(0, 1)
        Next
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Fills mondai and monkotas for slots 1 to 20. For each slot it reads the code in the matching
    ''' combo box, gets four strings from kensaku, and retries the same slot while its first two
    ''' strings match a stored slot.
    ''' </summary>
    Sub mon1()
        Dim ss As Integer
        Dim ss1 As Integer
        Dim dai As String
        Dim dai1 As String
        Dim kota1 As String
        Dim dai2 As String
        Dim kota2 As String
        Dim day12 As String
        Dim day3 As Boolean
        Dim jj As Integer
        Dim ss2() As String = New String(4) {}

        ' ss1 = 20 is both the slot count and the loop bound. Only mondai(1) to mondai(20) are
        ' cleared, so indexes 31 to 50 keep earlier values until this run overwrites them.
        dai = ""
        ss1 = 20
52:     For ss = 1 To ss1
            mondai(ss) = ""
        Next
        ss = 0
        ' ss grows together with s, so it always equals s. The retry jump lands after the
        ' increment and so touches neither.
        For s = 1 To ss1
            ss = ss + 1

50:         kota1 = ""
            kota2 = ""
            dai1 = ""
            dai2 = ""
            day3 = False
            ' Only the combo box changes between cases. Indexes 0 and 1 of kensaku's array go to
            ' the pair stored in mondai, and 2 and 3 to the pair stored in monkotas.
            Select Case s
                Case 1
                    dai = ComboBox1.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 2
                    dai = ComboBox2.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 3
                    dai = ComboBox3.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 4
                    dai = ComboBox4.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 5
                    dai = ComboBox5.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 6
                    dai = ComboBox6.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 7
                    dai = ComboBox7.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 8
                    dai = ComboBox8.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 9
                    dai = ComboBox9.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 10
                    dai = ComboBox10.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 11
                    dai = ComboBox11.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 12
                    dai = ComboBox12.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 13
                    dai = ComboBox13.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 14
                    dai = ComboBox14.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)
                Case 15
                    dai = ComboBox15.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)
                Case 16
                    dai = ComboBox16.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)
                Case 17
                    dai = ComboBox17.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 18
                    dai = ComboBox18.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)

                Case 19
                    dai = ComboBox19.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)
                Case 20
                    dai = ComboBox20.Text
                    ss2 = kensaku(dai)
                    kota1 = ss2(0)
                    dai1 = ss2(1)
                    kota2 = ss2(2)
                    dai2 = ss2(3)


            End Select
            ' day12 is empty only when both strings are. An empty or unknown code gives four empty
            ' strings, so such a slot skips the duplicate test and is stored empty.
            day12 = kota1 & dai1
            ' Compares with slots 1 to 19 (ss1 - 1). A slot counts as a duplicate only when both
            ' its first and its second string match.
            For jj = 1 To ss1 - 1
                If kota1 = mondai(jj) And dai1 = mondai(jj + 30) And day12 <> "" Then
                    day3 = True

                End If
            Next
            If day3 = True Then
                GoTo 50
            End If
            ' Slot 3, for example, lands in mondai(3), mondai(33), monkotas(3) and monkotas(33).
            mondai(ss) = kota1
            mondai(ss + 30) = dai1
            monkotas(ss) = kota2
            monkotas(ss + 30) = dai2

        Next
    End Sub

    ''' <summary>
    ''' Maps a code A1 to A7, B1 to B7, C1 to C7 or D1 to D7 to a routine on Form11, Form21, Form31
    ''' or Form41 and calls it. It then returns that form's dai1, dai2, kota1 and kota2 at indexes 0
    ''' to 3, read right after the call. Any other code, including an empty one, returns four empty
    ''' strings, and index 4 of the five-element array stays Nothing.
    ''' </summary>
    Function kensaku(ByVal st As String) As String()
        Dim day As String
        Dim kota As String
        Dim day1 As String
        Dim kota1 As String
        Dim ss2(4) As String
        kota = ""
        day = ""
        kota1 = ""
        day1 = ""
        Select Case st
            Case "A1"
                ' Form11 is reached through its default instance, so the routine runs on the same
                ' instance whose fields are read next.
                Form11.renritu01()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2
            Case "A2"
                Form11.renritu02()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2
            Case "A3"
                Form11.renritu03()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2
            Case "A4"
                Form11.renritu04()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2
            Case "A5"
                Form11.renritu05()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2
            Case "A6"
                Form11.renritu06()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2
            Case "A7"
                Form11.renritu07()
                kota = Form11.dai1
                day = Form11.dai2
                day1 = Form11.kota1
                kota1 = Form11.kota2

            Case "B1"
                Form21.renritu11()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2
            Case "B2"
                Form21.renritu12()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2
            Case "B3"
                Form21.renritu13()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2
            Case "B4"
                Form21.renritu14()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2
            Case "B5"
                Form21.renritu15()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2
            Case "B6"
                Form21.renritu16()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2

            Case "B7"
                Form21.renritu17()
                kota = Form21.dai1
                day = Form21.dai2
                day1 = Form21.kota1
                kota1 = Form21.kota2
            Case "C1"
                Form31.renritu21()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2
            Case "C2"
                Form31.renritu22()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2
            Case "C3"
                Form31.renritu23()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2
            Case "C4"
                Form31.renritu24()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2
            Case "C5"
                Form31.renritu25()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2

            Case "C6"
                Form31.renritu26()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2

            Case "C7"
                Form31.renritu27()
                kota = Form31.dai1
                day = Form31.dai2
                day1 = Form31.kota1
                kota1 = Form31.kota2
            Case "D1"
                Form41.renritu31()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2
            Case "D2"
                Form41.renritu32()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2
            Case "D3"
                Form41.renritu33()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2
            Case "D4"
                Form41.renritu34()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2
            Case "D5"
                Form41.renritu35()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2
            Case "D6"
                Form41.renritu36()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2
            Case "D7"
                Form41.renritu37()
                kota = Form41.dai1
                day = Form41.dai2
                day1 = Form41.kota1
                kota1 = Form41.kota2


        End Select
        ' The local names cross the field names: kota holds the form's dai1 and day1 holds its
        ' kota1. mon1 depends on the index order, not on these names.
        ss2(0) = kota
        ss2(1) = day
        ss2(2) = day1
        ss2(3) = kota1
        Return ss2
    End Function
    ''' <summary>
    ''' Regenerates the set, then closes and reshows Form46 and Form47. Close disposes a shown
    ''' default instance, so the Show that follows creates a new one, which loads after mon1 has
    ''' finished.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
        Form46.Close()
        Form46.Show()
        Form47.Close()
        Form47.Show()
    End Sub

    ''' <summary>
    ''' Closes both follow-up forms together with this one.
    ''' </summary>
    Private Sub Form45_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form46.Close()
        Form47.Close()
    End Sub

    ''' <summary>
    ''' Copies the master box ComboBox31 into slots 1 to 4. Button3, Button4, Button5 and Button10
    ''' do the same for slots 5 to 8, 9 to 12, 13 to 16 and 17 to 20 from ComboBox32, 33, 34 and 39.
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
    ''' Saves the twenty codes as one Shift_JIS line in the datar41 folder, named by ComboBox37's
    ''' text and overwriting any file of that name. Each value is followed by a comma and no line
    ''' break is written, so A1 in every box gives "A1,...,A1," and splitting it yields 21 fields,
    ''' the last one empty.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim sw As StreamWriter = Nothing
        Dim BaseDir As String = ".\datar41\"
        ' The relative path resolves against the current working directory at the moment of the
        ' click.
        BaseDir = IO.Path.GetFullPath(BaseDir)
        If System.IO.Directory.Exists(BaseDir) = False Then
            MessageBox.Show("フォルダー[" & BaseDir & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(BaseDir)
        End If
        If ComboBox37.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
            Exit Sub
        End If
        ' An error while opening or writing shows its message. The Finally block closes the writer
        ' in either case, and closing flushes what was written.
        Try
            sw = New System.IO.StreamWriter(BaseDir & ComboBox37.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.Write(ComboBox1.Text & ",")
            sw.Write(ComboBox2.Text & ",")
            sw.Write(ComboBox3.Text & ",")
            sw.Write(ComboBox4.Text & ",")
            sw.Write(ComboBox5.Text & ",")
            sw.Write(ComboBox6.Text & ",")
            sw.Write(ComboBox7.Text & ",")
            sw.Write(ComboBox8.Text & ",")
            sw.Write(ComboBox9.Text & ",")
            sw.Write(ComboBox10.Text & ",")
            sw.Write(ComboBox11.Text & ",")
            sw.Write(ComboBox12.Text & ",")
            sw.Write(ComboBox13.Text & ",")
            sw.Write(ComboBox14.Text & ",")
            sw.Write(ComboBox15.Text & ",")
            sw.Write(ComboBox16.Text & ",")
            sw.Write(ComboBox17.Text & ",")
            sw.Write(ComboBox18.Text & ",")
            sw.Write(ComboBox19.Text & ",")
            sw.Write(ComboBox20.Text & ",")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            If sw IsNot Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads a file saved by Button8. Only the first line is read and split on commas, and fields 0
    ''' to 19 go to the twenty slot boxes in order.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim sr As StreamReader = Nothing
        Dim BaseDir As String = ".\datar41\"
        BaseDir = IO.Path.GetFullPath(BaseDir)
        ' A missing folder or file raises an exception from the StreamReader constructor, which
        ' the Catch reports.
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        End If
        BaseDir = BaseDir & ComboBox38.Text
        Try
            sr = New System.IO.StreamReader(BaseDir, System.Text.Encoding.GetEncoding("shift_jis"))
            ' An empty file makes ReadLine return Nothing, so Split throws. A line with fewer than
            ' 20 fields throws at the first missing index, after the earlier boxes are already
            ' set, and both cases end in the Catch.
            Dim strFile() As String = sr.ReadLine().Split(",")

            ComboBox1.Text = strFile(0)
            ComboBox2.Text = strFile(1)
            ComboBox3.Text = strFile(2)
            ComboBox4.Text = strFile(3)
            ComboBox5.Text = strFile(4)
            ComboBox6.Text = strFile(5)
            ComboBox7.Text = strFile(6)
            ComboBox8.Text = strFile(7)
            ComboBox9.Text = strFile(8)
            ComboBox10.Text = strFile(9)

            ComboBox11.Text = strFile(10)
            ComboBox12.Text = strFile(11)
            ComboBox13.Text = strFile(12)
            ComboBox14.Text = strFile(13)
            ComboBox15.Text = strFile(14)
            ComboBox16.Text = strFile(15)
            ComboBox17.Text = strFile(16)
            ComboBox18.Text = strFile(17)
            ComboBox19.Text = strFile(18)
            ComboBox20.Text = strFile(19)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "呼込できませんでした。")
        Finally
            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Refills both file-name lists from the datar41 folder on every mouse move over this box, so
    ''' they include files saved since the last refresh. A missing folder is created, and the
    ''' message shows only while it is missing.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        Dim BaseDir As String = ".\datar41\"
        BaseDir = IO.Path.GetFullPath(BaseDir)
        If System.IO.Directory.Exists(BaseDir) = False Then
            MessageBox.Show("フォルダー[" & BaseDir & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(BaseDir)
        End If

        Me.ComboBox37.Items.Clear()
        Me.ComboBox38.Items.Clear()
        ' The lists hold file names without the folder, and Button8 and Button9 add the folder
        ' back.
        Dim fs As String() = System.IO.Directory.GetFiles(BaseDir)
        Dim f As String
        Dim str As String
        For Each f In fs
            str = System.IO.Path.GetFileName(f)
            Me.ComboBox37.Items.Add(str)
        Next f
        Dim gs As String() = System.IO.Directory.GetFiles(BaseDir)
        Dim g As String
        Dim stg As String
        For Each g In gs
            stg = System.IO.Path.GetFileName(g)
            Me.ComboBox38.Items.Add(stg)
        Next g
    End Sub

    ''' <summary>
    ''' Same as ComboBox37_MouseMove, so moving over either box refreshes both lists.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        Dim BaseDir As String = ".\datar41\"
        BaseDir = IO.Path.GetFullPath(BaseDir)
        If System.IO.Directory.Exists(BaseDir) = False Then
            MessageBox.Show("フォルダー[" & BaseDir & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(BaseDir)
        End If

        Me.ComboBox37.Items.Clear()
        Me.ComboBox38.Items.Clear()
        Dim fs As String() = System.IO.Directory.GetFiles(BaseDir)
        Dim f As String
        Dim str As String
        For Each f In fs
            str = System.IO.Path.GetFileName(f)
            Me.ComboBox37.Items.Add(str)
        Next f
        Dim gs As String() = System.IO.Directory.GetFiles(BaseDir)
        Dim g As String
        Dim stg As String
        For Each g In gs
            stg = System.IO.Path.GetFileName(g)
            Me.ComboBox38.Items.Add(stg)
        Next g
    End Sub

    ''' <summary>
    ''' Gives the twenty slot boxes and the five master boxes (31 to 34 and 39) the same 28 codes,
    ''' which are exactly the codes kensaku handles.
    ''' </summary>
    Private Sub Form45_Load(sender As Object, e As EventArgs) Handles MyBase.Load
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
        ' New String(27) has upper bound 27, so it holds 28 elements, matching the 28
        ' initialisers. The list runs D, C, B, A.
        Dim ng As String() = New String(27) {"D1", "D2", "D3", "D4", "D5", "D6", "D7", "C1", "C2", "C3", "C4", "C5", "C6", "C7", "B1", "B2", "B3", "B4", "B5", "B6", "B7", "A1", "A2", "A3", "A4", "A5", "A6", "A7"}

        ComboBox1.Items.AddRange(ng)
        ComboBox2.Items.AddRange(ng)
        ComboBox3.Items.AddRange(ng)
        ComboBox4.Items.AddRange(ng)
        ComboBox5.Items.AddRange(ng)
        ComboBox6.Items.AddRange(ng)
        ComboBox7.Items.AddRange(ng)
        ComboBox8.Items.AddRange(ng)
        ComboBox9.Items.AddRange(ng)
        ComboBox10.Items.AddRange(ng)
        ComboBox11.Items.AddRange(ng)
        ComboBox12.Items.AddRange(ng)
        ComboBox13.Items.AddRange(ng)
        ComboBox14.Items.AddRange(ng)
        ComboBox15.Items.AddRange(ng)
        ComboBox16.Items.AddRange(ng)
        ComboBox17.Items.AddRange(ng)
        ComboBox18.Items.AddRange(ng)
        ComboBox19.Items.AddRange(ng)
        ComboBox20.Items.AddRange(ng)
        ComboBox31.Items.AddRange(ng)
        ComboBox32.Items.AddRange(ng)
        ComboBox33.Items.AddRange(ng)
        ComboBox34.Items.AddRange(ng)
        ComboBox39.Items.AddRange(ng)
    End Sub


End Class
