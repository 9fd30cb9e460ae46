Imports System.IO
Imports System.Text
''' <summary>
''' Builds a set of 20 problems from type names chosen in combo boxes, and draws marked-up math text
''' onto shared bitmaps. Form65_Load gives every selector box the same 42 type names. The row
''' buttons copy one selector into four slots. Button8 and Button9 save and restore the 20 choices
''' as one comma-separated line in a folder under the working directory. Button1 calls mon1, which
''' has kensaku run the matching generator on one of six other forms for each slot and stores the
''' four resulting strings in the public arrays mondai and monkotas; Button1 then reopens Form66 and
''' Form67. gyou2 and gyou23 share one set of layout rules and fonts, drawing into img and img3
''' through Graphics objects kept for the life of the form.
''' </summary>
Public Class Form65

    ''' <summary>
    ''' Each bitmap field is created together with a Graphics bound to it when the form is
    ''' constructed, and both live as long as the form. Anything drawn through the Graphics lands in
    ''' its bitmap. The sizes are fixed pixel dimensions, so drawing outside them is clipped and the
    ''' image never grows.
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As Bitmap = New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As Bitmap = New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)
    ''' <summary>
    ''' gyou2 draws only through g, so its output ends up in this 1300 x 600 image. With 40 px per
    ''' wrapped line and the first text row 12 px below the y passed in, a call with yy = 0 puts its
    ''' fifteenth line at y = 572, close to the bottom edge. Anything further down is clipped.
    ''' </summary>
    Public img As Bitmap = New Bitmap(1300, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' gyou23 draws only through g3, into this image that is only 230 px wide. Its wrap limit is 27
    ''' * su px of pen travel from xx. With xx = 0, su = 8 keeps the pen within 216 px, while a
    ''' larger su lets lines run past the right edge, where they are clipped.
    ''' </summary>
    Public img3 As Bitmap = New Bitmap(230, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As Bitmap = New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the face for ordinary characters, brackets, roots, runs and fraction parts in both
    ''' layout methods. The fixed pixel advances used there (14, 16, 28 px and so on) are matched to
    ''' these faces at these sizes. Changing a size or family changes the glyph widths but not the
    ''' advances, so characters would start to overlap or drift apart. If a family is missing, the
    ''' Font constructor substitutes another one, with the same effect.
    ''' </summary>
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As Font = New Font("Times New Roman", 26)
    ''' <summary>
    ''' Lower-case Latin letters are drawn in this italic face, one character per call, with their
    ''' own 15 or 22 px advance. Inside fractions they are raised 3 px above the upright characters
    ''' of the same row.
    ''' </summary>
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' This small face draws the 2 and 3 produced by "^", "~", "Ò" and "Ó", and the 2 for a "^"
    ''' inside a numerator. Each takes 12 px on the text row, or 10 px inside a numerator.
    ''' </summary>
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every rule the layout methods make: root overlines, fraction bars and the "¢"
    ''' arc, all 1 px wide.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random
    Public monkota(100) As String
    ''' <summary>
    ''' Slots 1 to 20 and 31 to 50 hold the third and fourth strings kensaku returns for each
    ''' problem. mon1 fills them.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Slots 1 to 20 hold the first string and 31 to 50 the second string for each of the 20
    ''' problems. mon1 clears 1 to 20 before each run.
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
    ''' 文字列の実際のバイト数を取得する関数
    ''' </summary>
    ''' <param name="stTarget">対象となる文字列</param>
    ''' <returns>バイト数</returns>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        'バイト数を返す
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' 右から指定文字数の文字列を返す関数
    ''' </summary>
    ''' <param name="stTarget">対象となる文字列</param>
    ''' <param name="iLength">取り出す長さ</param>
    ''' <returns>取り出された文字列</returns>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Returns the whole string when iLength is longer than it. A negative iLength or a Nothing
        ' string throws.
        If iLength <= stTarget.Length Then
            ' Substring from Length - iLength keeps the last iLength characters. Example: "abcde"
            ' with 2 starts at index 3 and gives "de". An iLength of 0 starts at Length and gives
            ' an empty string.
            Return stTarget.Substring(stTarget.Length - iLength)

        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' 左から指定文字数の文字列を返す関数
    ''' </summary>
    ''' <param name="stTarget">対象となる文字列</param>
    ''' <param name="iLength">取り出す長さ</param>
    ''' <returns>取り出された文字列</returns>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Returns the whole string when iLength is longer than it. A negative iLength or a Nothing
        ' string throws.
        If iLength <= stTarget.Length Then
            ' Example: "abcde" with 2 gives "ab", and 0 gives an empty string.
            Return stTarget.Substring(0, iLength)

        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Draws the marked-up string st onto g, the 1300x600 img, starting at (xx, yy) and wrapping at
    ''' su full-width characters per line. Marker characters choose the special layouts below.
    ''' Everything else is drawn one character at a time.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' xpl is the pen's offset in pixels from xx along the current line, and rei2 counts
        ' half-width units on that line. Both go back to 0 at every wrap, while yy itself moves
        ' down.
        Dim xpl As Integer
        Dim rei2 As Integer
        Dim h As Integer
        Dim rei3 As Integer
        Dim rei As Integer
        Dim canv As Bitmap
        Dim cg As Graphics
        ' o, l, m, f, i, k, j and n are scratch values for stacked fractions only. Each stacked
        ' fraction sets the ones it reads before using them, so nothing carries over from the
        ' previous fraction.
        Dim o As Integer
        Dim l As Integer
        Dim m As Integer
        Dim f As Integer
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim n As Integer
        Dim ia As Integer
        ' bu2 holds the run taken from between a pair of markers. bu1 holds the spaces appended to
        ' make up for the extra characters that run consumes in a single pass.
        Dim bu2 As String
        Dim bu1 As String
        Dim st1 As String
        Dim st2 As String
        ' The scratch bitmap is used only for the stretched brackets.
        canv = New Bitmap(50, 100)
        ' cg draws only into the scratch bitmap canv. Both are created for each call and disposed
        ' at the end of it.
        cg = Graphics.FromImage(canv)
        ' Each wrap moves yy down by this pitch, so plain text rows are 40 px apart. A stacked
        ' fraction already uses 23 px of that between its numerator row (yy - 12) and its
        ' denominator row (yy + 11).
        rei = 40
        ' yy moves down 12 so that the numerator row (yy - 12) starts at the y passed in. Example:
        ' yy = 100 puts plain text at 112, numerators at 100, denominators at 123, and a wrapped
        ' line at 152.
        yy = 12 + yy
        xpl = 0
        rei2 = 0
        ' The bound is read once, so the loop runs as many passes as the original text had
        ' characters, even though some branches below remove several characters in one pass. The
        ' spaces those branches append keep the Remove(0, 1) at the end of each pass from running
        ' past the end. The extra passes draw those spaces.
        For ib As Integer = 1 To st.Length
            ' Lower-case letters use the italic Times face and take 15 px, or 22 px for the wider
            ' m and w. Each counts one half-width unit toward wrapping.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Letters sit at yy - 4, 4 px above plain characters, in the italic face. With the
                ' default binary string comparison, the range test above matches only the 26 ASCII
                ' lower-case letters. The accented marker characters sort above "z" and reach
                ' their own branches. Under Option Compare Text they could fall inside the range
                ' instead.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xpl, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xpl = xpl + 22
                Else
                    xpl = xpl + 15
                End If
                rei2 = rei2 + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    ' This marker is tested before the bracket and fraction markers, but it is
                    ' only seen on the text row. Inside a fraction's numerator or denominator a
                    ' "~" reaches none of these branches and is drawn as its own character in fnt.
                    g.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy)
                    xpl = xpl + 12
                    rei2 = rei2 + 1
                Else

                    ' "Í" and "Ì" draw "(" and ")" into the 50x100 scratch bitmap and paste it at
                    ' 50x200, doubling its height. The scratch image is filled white first because
                    ' it is reused for every bracket. The pasted block is opaque, so it covers
                    ' anything already drawn in that 50x200 area. Text to the right is drawn
                    ' afterwards and stays visible.
                    If Strings.Left(st, 1) = "Í" Then


                        cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        ' The glyph is drawn 7 px left of the scratch image's edge, so part of it
                        ' can lie outside the 50 px scratch and be clipped there. The closing
                        ' bracket below uses -4 instead.
                        cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                        ' The 50 x 100 source is stretched to 50 x 200, so the width stays 1:1 and
                        ' the bracket doubles in height. Example: xx = 0, xpl = 0 and yy = 112
                        ' cover x 5 to 55 and y 100 to 300. That spans a numerator row, its
                        ' denominator and the rows of several wrapped lines below.
                        g.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)


                        xpl = xpl + 11
                        rei2 = rei2 + 1
                    Else
                        If Strings.Left(st, 1) = "Ì" Then
                            cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                            g.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                            ' The closing bracket advances 12 px (14 - 5 + 3), 1 px more than the
                            ' opening one. It is pasted at +3 from the pen instead of +5, so it
                            ' sits 2 px further left relative to the pen.
                            xpl = xpl + 14 - 5 + 3
                            rei2 = rei2 + 1
                        Else
                            ' "Ú" and "Ù" do the same for "{" and "}".
                            If Strings.Left(st, 1) = "Ú" Then
                                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                                g.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                                xpl = xpl + 11
                                rei2 = rei2 + 1
                            Else
                                If Strings.Left(st, 1) = "Ù" Then
                                    cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                                    g.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                                    xpl = xpl + 14 - 5 + 3
                                    rei2 = rei2 + 1
                                Else
                                    If Strings.Left(st, 1) = "&" Then
                                        ' For "&" the radicand runs up to the next "&". After this
                                        ' block st begins with that closing "&", which the
                                        ' Remove(0, 1) at the end of the pass drops. Example:
                                        ' "&12&x" draws √12 and leaves "&x" plus padding. The
                                        ' closing marker is required: without it IndexOf gives -1
                                        ' and Strings.Left throws on the negative length.
                                        st = st.Remove(0, 1) + "   "
                                        ' An empty radicand ("&&") gives h = 0 and bu2 = "". A
                                        ' bare √ is drawn, the pen moves 24 px, one unit is
                                        ' counted and the overline has zero length.
                                        h = st.IndexOf("&")
                                        bu2 = Strings.Left(st, h)
                                        bu1 = ""
                                        ' This pass consumes the opening marker, the radicand and,
                                        ' through the end-of-pass removal, the closing marker:
                                        ' bu2.Length + 2 characters where a normal pass takes one.
                                        ' The three spaces above plus bu1's bu2.Length + 2 spaces
                                        ' add more than the bu2.Length + 1 extra characters
                                        ' consumed. The leftover passes at the end therefore run
                                        ' over spaces. Each space goes through the plain-character
                                        ' rule: nothing visible is drawn, but the pen still moves
                                        ' 14 px and a wrap can still be triggered.
                                        For ia = 1 To bu2.Length + 2
                                            bu1 = bu1 + " "
                                        Next
                                        st = st.Remove(0, h) + bu1
                                        ' The √ sits 3 px right of the pen and the radicand starts
                                        ' 19 px after it. Both are on the text row, in fnt.
                                        g.DrawString("√", fnt, Brushes.Black, xx + xpl + 3, yy)
                                        g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3 + 19, yy)
                                        ' The root is 24 px wide plus 16 px per radicand
                                        ' character, so "12" moves the pen 56 px and counts 3
                                        ' units. The overline covers only the last 16 px per
                                        ' character, which is the radicand.
                                        xpl = xpl + bu2.Length * 16 + 24
                                        rei2 = rei2 + bu2.Length + 1
                                        ' Example: starting from xx = 0 and xpl = 0, "12" ends at
                                        ' xpl = 56, and the overline runs from x 24 to 56 at yy +
                                        ' 1, just under the top of the text row.
                                        g.DrawLine(pen1b, xx + xpl - bu2.Length * 16, yy + 1, xx + xpl, yy + 1)
                                    Else
                                        ' "@" draws the text up to the next "@" in one call at 16
                                        ' px per character, without drawing the markers. As with
                                        ' "&", the closing marker is dropped by the end-of-pass
                                        ' removal and must be present.
                                        If Strings.Left(st, 1) = "@" Then
                                            ' Example: "@ab@" draws "ab" in one call, moves the
                                            ' pen 32 px and counts 2 units. The run skips the
                                            ' per-character rules, so lower-case letters inside it
                                            ' stay upright in fnt. Any marker characters inside it
                                            ' are drawn as they are and have no special effect.
                                            st = st.Remove(0, 1) + "   "
                                            h = st.IndexOf("@")
                                            bu2 = Strings.Left(st, h)
                                            bu1 = ""
                                            For ia = 1 To bu2.Length + 2
                                                bu1 = bu1 + " "
                                            Next
                                            st = st.Remove(0, h) + bu1
                                            g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                            ' A run advances 16 px per character whatever the
                                            ' characters are, unlike single plain characters,
                                            ' which take 14 or 28 px depending on their Shift_JIS
                                            ' byte count.
                                            xpl = xpl + bu2.Length * 16
                                            rei2 = rei2 + bu2.Length
                                        Else
                                            ' "¢" works like "@" and also draws a 24x10 arc from
                                            ' 185 to 355 degrees, the upper half, over the text.
                                            If Strings.Left(st, 1) = "¢" Then
                                                st = st.Remove(0, 1) + "   "
                                                h = st.IndexOf("¢")
                                                bu2 = Strings.Left(st, h)
                                                bu1 = ""
                                                For ia = 1 To bu2.Length + 2
                                                    bu1 = bu1 + " "
                                                Next
                                                st = st.Remove(0, h) + bu1
                                                g.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                                xpl = xpl + bu2.Length * 16
                                                rei2 = rei2 + bu2.Length
                                                ' The arc's box starts 8 px left of the run's
                                                ' centre, which is xpl - bu2.Length * 8 after the
                                                ' advance, and is 24 px wide. Example: one character
                                                ' from xx = 0 and xpl = 0 ends at xpl = 16, giving a
                                                ' box from x 0 to 24 and y yy - 2 to yy + 8. Two
                                                ' characters end at 32 and give a box from 8 to 32.
                                                g.DrawArc(pen1b, xx + xpl - bu2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                ' "Æ" stacks "+" over "-" in one 17 px cell.
                                                If Strings.Left(st, 1) = "Æ" Then
                                                    ' The "+" is raised 2 px and the "-" lowered 8 px
                                                    ' from the text row, so the two signs are 10 px
                                                    ' apart inside one 17 px advance.
                                                    g.DrawString("+", fnt, Brushes.Black, xx + xpl + 3, yy - 2)
                                                    g.DrawString("-", fnt, Brushes.Black, xx + xpl + 3, yy + 8)
                                                    xpl = xpl + 17
                                                    rei2 = rei2 + 1
                                                Else
                                                    ' "^" and "~" draw a small 2 or 3 at the text line's
                                                    ' own height, while "Ò" and "Ó" draw them 12 px
                                                    ' higher. Each takes 12 px and one unit.
                                                    If Strings.Left(st, 1) = "^" Then
                                                        g.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy)
                                                        xpl = xpl + 12
                                                        rei2 = rei2 + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ò" Then
                                                            g.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                            xpl = xpl + 12
                                                            rei2 = rei2 + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                g.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                                xpl = xpl + 12
                                                                rei2 = rei2 + 1
                                                            Else
                                                                ' "#" starts a fraction written as
                                                                ' #numerator/denominator#. The numerator ends at the
                                                                ' first "/" and the denominator at the next "#".
                                                                ' Both must be present, or Strings.Left gets -1 and
                                                                ' throws. The long space padding keeps the
                                                                ' end-of-pass removals in range for the characters
                                                                ' taken here.
                                                                If Strings.Left(st, 1) = "#" Then
                                                                    ' Example "#1/12#x": the opening "#" is dropped and
                                                                    ' two spaces are added, leaving "1/12#x  ". IndexOf
                                                                    ' then finds "/" at 1, so st1 is "1".
                                                                    st = st.Remove(0, 1) + "  "
                                                                    ' IndexOf finds the first "/", so the numerator
                                                                    ' cannot itself contain one. Any later "/" before
                                                                    ' the closing "#" becomes part of the denominator.
                                                                    h = st.IndexOf("/")
                                                                    st1 = Strings.Left(st, h)
                                                                    ' Removing h + 1 characters drops the numerator and
                                                                    ' the "/", leaving "12#x" plus padding. The next
                                                                    ' IndexOf finds the closing "#" at 2, so st2 is
                                                                    ' "12".
                                                                    st = st.Remove(0, h + 1) + "                   　  "
                                                                    h = st.IndexOf("#")
                                                                    st2 = Strings.Left(st, h)
                                                                    ' st now starts at the closing "#", which the
                                                                    ' end-of-pass removal drops. Each of the two long
                                                                    ' padding strings includes one full-width space.
                                                                    ' When the leftover passes reach those spaces, the
                                                                    ' plain-character rule counts each one as 28 px and
                                                                    ' two units, like any double-byte character, so they
                                                                    ' can trigger a wrap after the real text.
                                                                    st = st.Remove(0, h) + "                    　 "
                                                                    ' Every fraction gets a 2 px lead-in, including the
                                                                    ' plain 0 and the inline cases.
                                                                    xpl = xpl + 2
                                                                    ' A numerator of exactly "0" is drawn as a plain 0,
                                                                    ' and a denominator of exactly "1" as the numerator
                                                                    ' alone. Both stay on the text line. Anything else
                                                                    ' is stacked.
                                                                    If st1 = "0" Then
                                                                        ' Example: "#0/5#" draws just "0" and ignores the
                                                                        ' denominator. The pen moves 2 + 15 = 17 px and one
                                                                        ' unit is counted.
                                                                        g.DrawString("0", fnt, Brushes.Black, xx + xpl, yy)
                                                                        xpl = xpl + 15
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If st2 = "1" Then
                                                                            ' Example: "#3/1#" draws "3" on the text row.
                                                                            ' "#12/1#" moves the pen 2 + 30 px and counts 2
                                                                            ' units, at 15 px per character.
                                                                            g.DrawString(st1, fnt, Brushes.Black, xx + xpl, yy)
                                                                            xpl = xpl + st1.Length * 15
                                                                            rei2 = rei2 + st1.Length
                                                                        Else

                                                                            ' In the stacked form the numerator sits at yy - 12,
                                                                            ' the denominator at yy + 11 and the bar at yy + 13.
                                                                            ' o shifts the shorter part right by 7 px for each
                                                                            ' character of difference so it sits centred.
                                                                            If st1.Length < st2.Length Then

                                                                                ' Here the numerator is the shorter part, so o
                                                                                ' moves the numerator. Example: #1/12# gives o = 7
                                                                                ' and l = 2 * 13 + 5 = 31. The bar runs from +5 to
                                                                                ' +44, and the pen moves 31 + 12 = 43 px after the 2
                                                                                ' px lead-in.
                                                                                o = (st2.Length - st1.Length) * 7
                                                                                m = xx + xpl + 5
                                                                                f = 0
                                                                                i = 0
                                                                                k = 0
                                                                                n = 0
                                                                                j = 0
                                                                                ' The numerator is laid out one character at a time,
                                                                                ' with m as the absolute x. Most characters and "Æ"
                                                                                ' take 14 px, "^" takes 10 px and "√" takes 17 px.
                                                                                ' Only √, Æ, ^ and lower-case letters are special
                                                                                ' here. Any other marker, such as "~" or "Ò", is
                                                                                ' drawn as its own character, and lower-case letters
                                                                                ' use the italic face at yy - 15.
                                                                                For ic = 0 To st1.Length - 1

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
                                                                                                ' A "^" in a numerator puts a small 2 4 px right of
                                                                                                ' m on the numerator row, and the next character
                                                                                                ' starts 10 px later.
                                                                                                g.DrawString("2", fntt, Brushes.Black, m + o + 4, yy - 12)
                                                                                                m = m + 10
                                                                                            Else
                                                                                                If st1.Substring(ic, 1) >= "a" And st1.Substring(ic, 1) <= "z" Then
                                                                                                    g.DrawString(st1.Substring(ic, 1), fntcc, Brushes.Black, m + o, yy - 12 - 5 + 2)
                                                                                                Else
                                                                                                    g.DrawString(st1.Substring(ic, 1), fnt, Brushes.Black, m + o, yy - 12)
                                                                                                End If
                                                                                                m = m + 14
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                    If f = 6 Then
                                                                                        If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then

                                                                                            j = m + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' Denominator characters are placed 15 px apart from
                                                                                ' the fraction's left edge. The denominator is the
                                                                                ' longer part here, so it is not shifted.
                                                                                For ic = 0 To st2.Length - 1
                                                                                    ' Only lower-case letters get special treatment in a
                                                                                    ' denominator. "^", "√" and every other marker are
                                                                                    ' drawn as plain characters, 15 px apart.
                                                                                    If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                                                                                        ' Lower-case letters in the denominator sit 3 px
                                                                                        ' above the denominator row (23 + yy - 15), matching
                                                                                        ' the lift used for letters in the numerator.
                                                                                        g.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        g.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + 15 * ic, 23 + yy - 12)
                                                                                    End If

                                                                                Next
                                                                                l = st2.Length * 13 + 5
                                                                                g.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 13, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5
                                                                                ' Units count the longer part plus one. #1/12# adds
                                                                                ' 3.
                                                                                rei2 = rei2 + st2.Length + 1

                                                                            Else
                                                                                ' Here the numerator is at least as long, so o
                                                                                ' moves the denominator instead. The width comes
                                                                                ' from the numerator: l = length * 14 + 5, plus
                                                                                ' f = 6 when it holds a root. Example: #12/5#
                                                                                ' gives o = 7 and l = 33, and the pen moves 33 +
                                                                                ' 7 + 5 - 5 = 40 px.
                                                                                o = (st1.Length - st2.Length) * 7
                                                                                m = xx + xpl + 5
                                                                                f = 0
                                                                                i = 0
                                                                                k = 0
                                                                                n = 0
                                                                                j = 0
                                                                                For ic = 0 To st1.Length - 1
                                                                                    ' A √ inside a numerator sets f (6 px of extra
                                                                                    ' width), n (a 2 px shift for the denominator)
                                                                                    ' and i, where the overline drawn after the loop
                                                                                    ' starts.
                                                                                    If st1.Substring(ic, 1) = "√" Then
                                                                                        ' In this branch the √ and every other numerator
                                                                                        ' character are drawn at m with no centring offset,
                                                                                        ' because the numerator is the part the denominator
                                                                                        ' is centred against.
                                                                                        g.DrawString("√", fnt, Brushes.Black, m, yy - 12)
                                                                                        ' i starts the overline 20 px right of the √'s left
                                                                                        ' edge. That is 3 px past where the next character
                                                                                        ' will be drawn (m + 17).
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
                                                                                    End If
                                                                                    ' After a root, a "+" or "-" marks where the
                                                                                    ' radicand stops. j is set at that sign, so the
                                                                                    ' overline ends there instead of at the end of the
                                                                                    ' numerator.
                                                                                    If f = 6 Then
                                                                                        If st1.Substring(ic, 1) = "+" Or st1.Substring(ic, 1) = "-" Then

                                                                                            ' The sign was drawn at the old m, and m has since
                                                                                            ' moved 14 px, so j lands 5 px right of the sign's
                                                                                            ' left edge. If several signs follow the root, each
                                                                                            ' one moves j, so the last sign wins.
                                                                                            j = m + 5 - 14
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                ' k is past every position j can take, so the
                                                                                ' overline runs from i to the sign when a sign
                                                                                ' followed the root, and to the numerator's right
                                                                                ' edge otherwise.
                                                                                If f = 6 Then
                                                                                    ' Example "#√3+1/2#", with X = xx + xpl + 5. The √
                                                                                    ' gives i = X + 20 and m = X + 17. "3" moves m to X
                                                                                    ' + 31. "+" moves m to X + 45 and sets j = X + 36.
                                                                                    ' "1" moves m to X + 59, so k = X + 64. The overline
                                                                                    ' therefore runs from X + 20 to X + 36 at yy - 11,
                                                                                    ' covering just the "3". The denominator "2" is
                                                                                    ' drawn at X + 23 (o = 21 plus n = 2).
                                                                                    k = m + 5
                                                                                    If k > j And j > 0 Then
                                                                                        g.DrawLine(pen1b, i, yy - 11, j, yy - 11)
                                                                                    Else
                                                                                        g.DrawLine(pen1b, i, yy - 11, k, yy - 11)
                                                                                    End If
                                                                                End If
                                                                                ' Here the denominator is shifted by o and, after
                                                                                ' a root, by 2 px more (n).
                                                                                For ic = 0 To st2.Length - 1
                                                                                    If st2.Substring(ic, 1) >= "a" And st2.Substring(ic, 1) <= "z" Then
                                                                                        g.DrawString(st2.Substring(ic, 1), fntcc, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12 - 5 + 2)
                                                                                    Else
                                                                                        ' Example "#12/5#": o = 7 and n = 0, so "5" is drawn
                                                                                        ' 12 px right of xx + xpl (5 + 7), centred under the
                                                                                        ' two-character numerator.
                                                                                        g.DrawString(st2.Substring(ic, 1), fnt, Brushes.Black, xx + xpl + 5 + o + n + 15 * ic, 23 + yy - 12)
                                                                                    End If
                                                                                Next
                                                                                l = st1.Length * 14 + 5
                                                                                ' The bar runs from 5 px after the pen to l + 7 + f
                                                                                ' past it. #12/5# gives 5 to 40, and "#√3+1/2#"
                                                                                ' gives l = 61 and 5 to 74.
                                                                                g.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 7 + f, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5 + f - 5
                                                                                ' Units count the numerator plus one. #12/5# adds 3
                                                                                ' and "#√3+1/2#" adds 5.
                                                                                rei2 = rei2 + st1.Length + 1
                                                                            End If

                                                                        End If

                                                                    End If
                                                                Else
                                                                    ' Plain characters are drawn at the pen with no
                                                                    ' extra offset, on the text row yy, in fnt.
                                                                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xpl, yy)
                                                                    ' Length equal to LenB means the character takes one
                                                                    ' Shift_JIS byte, which gives 14 px and one unit.
                                                                    ' Any other character takes 28 px and two units. "°"
                                                                    ' is drawn narrower at 12 px but still counts two
                                                                    ' units.
                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                        xpl = xpl + 14
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "°" Then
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
            ' rei2 counts half-width units, so su is the line width in full-width characters. xpl >
            ' 27 * su is a pixel cap for runs of wide glyphs. Example: su = 20 wraps after 40
            ' units or once past 540 px. The next line starts rei = 40 px lower.
            If rei2 >= (su * 2) Or xpl > (27 * su) Then

                ' Punctuation that would begin the next line is drawn at the end of this one
                ' instead. Mid(st, 2, 1) is the character after the current one. The Remove here
                ' drops the current character and the Remove below drops the punctuation, so it is
                ' not drawn twice.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current pen position, past the wrap limit.
                    ' The pen is not advanced for it, because xpl is reset to 0 just below.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xpl, yy)
                    ' This pass consumes two characters: the current one and the punctuation.
                    ' Appending one space first keeps the string long enough for the fixed number
                    ' of passes that remain.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                rei3 = xpl
                rei2 = 0
                ' The wrap test runs only after a whole token is drawn. A fraction, root or run
                ' therefore never splits across lines, and a wide one can end well past the limit
                ' before the next line starts.
                yy = yy + rei
                xpl = 0
            End If
            ' This drops the character just handled. After a paired marker it drops the closing
            ' marker, and after the punctuation step above it drops the punctuation, so it is not
            ' drawn a second time.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its graphics are released. g and img stay open and are never
        ' cleared here, so output from successive calls accumulates on img.
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Follows the same token rules and spacing as gyou2 but draws on g3, the 230x600 img3. A
    ''' layout change made in one method does not reach the other.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim xpl As Integer
        Dim rei2 As Integer
        Dim h As Integer
        Dim rei3 As Integer
        Dim rei As Integer
        Dim canv As Bitmap
        Dim cg As Graphics
        Dim o As Integer
        Dim l As Integer
        Dim m As Integer
        Dim f As Integer
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim n As Integer
        Dim ia As Integer
        Dim bu2 As String
        Dim bu1 As String
        Dim st1 As String
        Dim st2 As String
        ' As in gyou2, the scratch bitmap and its graphics are created for each call, reused for
        ' every bracket in it, and released at the end.
        canv = New Bitmap(50, 100)
        cg = Graphics.FromImage(canv)
        rei = 40
        ' This is the same 12 px shift as in gyou2: yy = 0 puts plain text at 12 and numerators at
        ' 0 on img3.
        yy = 12 + yy
        xpl = 0
        rei2 = 0
        ' As in gyou2, the pass count is fixed at the original length, and padding keeps the
        ' removals in range.
        For ib As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Letters, like all other output of this method, go to g3, so they appear on img3
                ' and never on img.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xpl, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xpl = xpl + 22
                Else
                    xpl = xpl + 15
                End If
                rei2 = rei2 + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy)
                    xpl = xpl + 12
                    rei2 = rei2 + 1
                Else

                    If Strings.Left(st, 1) = "Í" Then


                        cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        cg.DrawString("(", fnt, Brushes.Black, -7, 0)
                        ' The stretched bracket is 200 px tall, a third of img3's 600 px height,
                        ' and is 50 px wide, more than a fifth of its 230 px width.
                        g3.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)


                        xpl = xpl + 11
                        rei2 = rei2 + 1
                    Else
                        If Strings.Left(st, 1) = "Ì" Then
                            cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            cg.DrawString(")", fnt, Brushes.Black, -4, 0)
                            g3.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                            xpl = xpl + 14 - 5 + 3
                            rei2 = rei2 + 1
                        Else
                            If Strings.Left(st, 1) = "Ú" Then
                                cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                cg.DrawString("{", fnt, Brushes.Black, -7, 0)
                                g3.DrawImage(canv, xx + xpl + 5, yy - 12, 50, 200)
                                xpl = xpl + 11
                                rei2 = rei2 + 1
                            Else
                                If Strings.Left(st, 1) = "Ù" Then
                                    cg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                    cg.DrawString("}", fnt, Brushes.Black, -4, 0)
                                    g3.DrawImage(canv, xx + xpl + 3, yy - 12, 50, 200)
                                    xpl = xpl + 14 - 5 + 3
                                    rei2 = rei2 + 1
                                Else
                                    If Strings.Left(st, 1) = "&" Then
                                        ' The closing "&" must be present, as in gyou2.
                                        st = st.Remove(0, 1) + "   "
                                        h = st.IndexOf("&")
                                        bu2 = Strings.Left(st, h)
                                        bu1 = ""
                                        For ia = 1 To bu2.Length + 2
                                            bu1 = bu1 + " "
                                        Next
                                        st = st.Remove(0, h) + bu1
                                        g3.DrawString("√", fnt, Brushes.Black, xx + xpl + 3, yy)
                                        ' Example "&2&" on img3 from xx = 0 and xpl = 0: the √ is
                                        ' at 3, "2" at 22, and the pen ends at 40 with an overline
                                        ' from 24 to 40.
                                        g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3 + 19, yy)
                                        xpl = xpl + bu2.Length * 16 + 24
                                        rei2 = rei2 + bu2.Length + 1
                                        g3.DrawLine(pen1b, xx + xpl - bu2.Length * 16, yy + 1, xx + xpl, yy + 1)
                                    Else
                                        If Strings.Left(st, 1) = "@" Then
                                            st = st.Remove(0, 1) + "   "
                                            h = st.IndexOf("@")
                                            bu2 = Strings.Left(st, h)
                                            bu1 = ""
                                            For ia = 1 To bu2.Length + 2
                                                bu1 = bu1 + " "
                                            Next
                                            st = st.Remove(0, h) + bu1
                                            ' Example: "@cm@" draws "cm" upright in fnt, moves the
                                            ' pen 32 px and counts 2 units.
                                            g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                            xpl = xpl + bu2.Length * 16
                                            rei2 = rei2 + bu2.Length
                                        Else
                                            If Strings.Left(st, 1) = "¢" Then
                                                st = st.Remove(0, 1) + "   "
                                                h = st.IndexOf("¢")
                                                bu2 = Strings.Left(st, h)
                                                bu1 = ""
                                                For ia = 1 To bu2.Length + 2
                                                    bu1 = bu1 + " "
                                                Next
                                                st = st.Remove(0, h) + bu1
                                                g3.DrawString(bu2, fnt, Brushes.Black, xx + xpl + 3, yy)
                                                xpl = xpl + bu2.Length * 16
                                                rei2 = rei2 + bu2.Length
                                                ' Example: a two-character run from xx = 0 and xpl =
                                                ' 0 ends at xpl = 32, so the arc's box spans x 8 to
                                                ' 32 above the run.
                                                g3.DrawArc(pen1b, xx + xpl - bu2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                            Else
                                                If Strings.Left(st, 1) = "Æ" Then
                                                    g3.DrawString("+", fnt, Brushes.Black, xx + xpl + 3, yy - 2)
                                                    g3.DrawString("-", fnt, Brushes.Black, xx + xpl + 3, yy + 8)
                                                    xpl = xpl + 17
                                                    rei2 = rei2 + 1
                                                Else
                                                    If Strings.Left(st, 1) = "^" Then
                                                        g3.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy)
                                                        xpl = xpl + 12
                                                        rei2 = rei2 + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ò" Then
                                                            g3.DrawString("2", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                            xpl = xpl + 12
                                                            rei2 = rei2 + 1
                                                        Else
                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                g3.DrawString("3", fntt, Brushes.Black, xx + xpl + 3, yy - 12)
                                                                xpl = xpl + 12
                                                                rei2 = rei2 + 1
                                                            Else
                                                                ' Requires both "/" and a closing "#", as in gyou2.
                                                                If Strings.Left(st, 1) = "#" Then
                                                                    st = st.Remove(0, 1) + "  "
                                                                    h = st.IndexOf("/")
                                                                    st1 = Strings.Left(st, h)
                                                                    st = st.Remove(0, h + 1) + "                   　  "
                                                                    h = st.IndexOf("#")
                                                                    st2 = Strings.Left(st, h)
                                                                    st = st.Remove(0, h) + "                    　 "
                                                                    ' Fractions take the same widths here as in gyou2.
                                                                    ' #1/12# uses 45 px (2 + 43), about a fifth of
                                                                    ' img3's width, so with a small su a couple of
                                                                    ' stacked fractions fill a line.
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
                                                                                    End If
                                                                                    If f = 6 Then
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
                                                                                l = st2.Length * 13 + 5
                                                                                g3.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 13, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5
                                                                                rei2 = rei2 + st2.Length + 1

                                                                            Else
                                                                                ' Example "#ab/c#": o = 7, the letters a and b use
                                                                                ' the italic face at yy - 15 with 14 px each, and c
                                                                                ' is drawn 12 px right of the pen on the denominator
                                                                                ' row.
                                                                                o = (st1.Length - st2.Length) * 7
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
                                                                                    End If
                                                                                    If f = 6 Then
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
                                                                                l = st1.Length * 14 + 5
                                                                                ' A numerator holding a √ widens the bar by f = 6 px
                                                                                ' and shifts the denominator right by n = 2 px, just
                                                                                ' as in gyou2.
                                                                                g3.DrawLine(pen1b, xx + xpl + 5, 25 + yy - 12, xx + xpl + l + 7 + f, 25 + yy - 12)
                                                                                xpl = xpl + l + 7 + 5 + f - 5
                                                                                rei2 = rei2 + st1.Length + 1
                                                                            End If

                                                                        End If

                                                                    End If
                                                                Else
                                                                    g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xpl, yy)
                                                                    ' Example: "x" is handled by the letter branch, but
                                                                    ' "X" comes here. It is one Shift_JIS byte, so it
                                                                    ' takes 14 px and one unit. "あ" is two bytes and
                                                                    ' takes 28 px and two units.
                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                        xpl = xpl + 14
                                                                        rei2 = rei2 + 1
                                                                    Else
                                                                        If Strings.Left(st, 1) = "°" Then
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
            ' su = 20 wraps after 40 half-width units or once past 540 px, as in gyou2.
            If rei2 >= (su * 2) Or xpl > (27 * su) Then

                ' As in gyou2, only these four punctuation marks are pulled back onto the line
                ' that is ending. Any other character simply starts the next line.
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
        ' The scratch resources are released here. g3 and img3 stay open, and their contents stay,
        ' for later calls.
        cg.Dispose()
        canv.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the 20 problem slots from ComboBox1 to ComboBox20. For slot n it stores the four
    ''' strings from kensaku as mondai(n), mondai(n + 30), monkotas(n) and monkotas(n + 30).
    ''' </summary>
    Public Sub mon1()
        ' ixa and mm both run over the slot numbers 1 to ma. ans, mbb, mcc and mst hold the four
        ' strings for the current slot until they are stored after the Do loop.
        Dim ixa As Integer
        Dim ma As Integer
        Dim mm As Integer
        Dim ms As String
        Dim ans As String
        Dim mbb As String
        Dim mcc As String
        Dim can As Boolean
        Dim mst As String
        ' kensaku builds a new array on every call, and the assignment replaces this one, so the
        ' declared size matters only before the first call.
        Dim mo(4) As String
        ms = ""
        ' ma is the slot count. The +30 offset for the second strings assumes it stays at 30 or
        ' less; otherwise the first and second strings would share slots. monkotas also needs ma +
        ' 30 to stay within 100.
        ma = 20
        ' Only 1 to 20 are cleared, so the duplicate check does not match problems from an earlier
        ' print. Slots 31 to 50 are overwritten below.
        For mm = 1 To ma
            mondai(mm) = ""
        Next
        ixa = 0
        For mm = 1 To ma
            ixa = ixa + 1
            ' Each pass of the Do loop resets the four strings and the duplicate flag, then runs
            ' the generator again for the same slot. The loop ends only when a draw matches none
            ' of the earlier slots.
            Do
                ans = ""
                mbb = ""
                mcc = ""
                mst = ""
                can = False
                ' mm picks the selector box, so slot n reads ComboBoxn. Every case does the same
                ' five steps, so a change to how results are taken has to be made in all twenty.
                Select Case mm
                    Case 1
                        ms = ComboBox1.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 2
                        ms = ComboBox2.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 3
                        ms = ComboBox3.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 4
                        ms = ComboBox4.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 5
                        ms = ComboBox5.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 6
                        ms = ComboBox6.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 7
                        ms = ComboBox7.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 8
                        ms = ComboBox8.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 9
                        ms = ComboBox9.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 10
                        ms = ComboBox10.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 11
                        ms = ComboBox11.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 12
                        ms = ComboBox12.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 13
                        ms = ComboBox13.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 14
                        ms = ComboBox14.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 15
                        ms = ComboBox15.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 16
                        ms = ComboBox16.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 17
                        ms = ComboBox17.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 18
                        ms = ComboBox18.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 19
                        ms = ComboBox19.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)
                    Case 20
                        ms = ComboBox20.Text
                        mo = kensaku(ms)
                        ans = mo(0)
                        mbb = mo(1)
                        mcc = mo(2)
                        mst = mo(3)


                End Select

                Dim kkk As String
                ' kkk is empty only when both strings are empty. That is how an unfilled slot is
                ' kept out of the duplicate check.
                kkk = ans & mbb
                ' Draws this slot again while ans and mbb equal the two strings of any of slots 1
                ' to 19, calling the generator once more on each pass. An empty result, from an
                ' empty box or a name kensaku does not list, never counts as a duplicate, so that
                ' slot is stored empty.
                For i = 1 To ma - 1

                    ' Slots after mm were cleared at the start and are not filled yet, so their
                    ' first strings are empty. A non-empty ans can therefore match only slots
                    ' filled earlier in this run. Both strings have to match, so a repeat of the
                    ' first string with a different second string is kept.
                    If ans = mondai(i) And mbb = mondai(i + 30) And kkk <> "" Then
                        can = True
                    End If
                Next

            Loop While can = True
            ' ixa always equals mm.
            mondai(ixa) = ans
            ' The +30 offset keeps the second strings apart from the first. mondai has room up to
            ' 120 and monkotas up to 100.
            mondai(ixa + 30) = mbb
            ' monkotas uses the same slot numbers as mondai: the third string goes at n and the
            ' fourth at n + 30.
            monkotas(ixa) = mcc
            monkotas(ixa + 30) = mst

        Next

    End Sub
    ''' <summary>
    ''' Maps a type name from "A1" to "F7" to its generator on Form11, Form21, Form31, Form41,
    ''' Form51 or Form61, then returns that form's dai1, dai2, kota1 and kota2 in elements 0 to 3.
    ''' mon1 relies on this order. An unlisted name returns four empty strings. Element 4 is never
    ''' set.
    ''' </summary>
    Public Function kensaku(st As String) As String()
        ' aans, bbns, ccns and ddns collect the four fields. They stay empty when no case matches.
        Dim aans As String
        Dim bbns As String
        Dim ccns As String
        Dim ddns As String
        Dim mx(4) As String
        aans = ""
        bbns = ""
        ccns = ""
        ddns = ""
        ' With the default binary comparison, Select Case on strings matches exactly. A lower-case
        ' "a1" or a name with extra spaces reaches no case.
        Select Case st
            Case "A1"
                ' Each case calls the generator before reading the four fields, so the fields hold
                ' what that call produced.
                Form11.renritu01()

                ' Form11 here is the form's default instance, so the generator call and these
                ' field reads act on the same object. VB creates that instance on first use
                ' without showing it.
                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            ' A2 to A7 follow the same pattern, with renritu02 to renritu07 on Form11.
            Case "A2"
                Form11.renritu02()

                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            Case "A3"
                Form11.renritu03()

                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            Case "A4"
                Form11.renritu04()

                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            Case "A5"
                Form11.renritu05()

                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            Case "A6"
                Form11.renritu06()

                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            Case "A7"
                Form11.renritu07()

                aans = Form11.dai1
                bbns = Form11.dai2
                ccns = Form11.kota1
                ddns = Form11.kota2
            ' The B row uses Form21: B1 to B7 call renritu11 to renritu17.
            Case "B1"
                Form21.renritu11()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            Case "B2"
                Form21.renritu12()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            Case "B3"
                Form21.renritu13()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            Case "B4"
                Form21.renritu14()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            Case "B5"
                Form21.renritu15()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            Case "B6"
                Form21.renritu16()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            Case "B7"
                Form21.renritu17()

                aans = Form21.dai1
                bbns = Form21.dai2
                ccns = Form21.kota1
                ddns = Form21.kota2
            ' The C row uses Form31: C1 to C7 call renritu21 to renritu27.
            Case "C1"
                Form31.renritu21()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            Case "C2"
                Form31.renritu22()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            Case "C3"
                Form31.renritu23()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            Case "C4"
                Form31.renritu24()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            Case "C5"
                Form31.renritu25()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            Case "C6"
                Form31.renritu26()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            Case "C7"
                Form31.renritu27()

                aans = Form31.dai1
                bbns = Form31.dai2
                ccns = Form31.kota1
                ddns = Form31.kota2
            ' The D row uses Form41: D1 to D7 call renritu31 to renritu37.
            Case "D1"
                Form41.renritu31()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            Case "D2"
                Form41.renritu32()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            Case "D3"
                Form41.renritu33()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            Case "D4"
                Form41.renritu34()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            Case "D5"
                Form41.renritu35()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            Case "D6"
                Form41.renritu36()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            Case "D7"
                Form41.renritu37()

                aans = Form41.dai1
                bbns = Form41.dai2
                ccns = Form41.kota1
                ddns = Form41.kota2
            ' The E row uses Form51: E1 to E7 call renritu41 to renritu47.
            Case "E1"
                Form51.renritu41()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            Case "E2"
                Form51.renritu42()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            Case "E3"
                Form51.renritu43()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            Case "E4"
                Form51.renritu44()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            Case "E5"
                Form51.renritu45()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            Case "E6"
                Form51.renritu46()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            Case "E7"
                Form51.renritu47()

                aans = Form51.dai1
                bbns = Form51.dai2
                ccns = Form51.kota1
                ddns = Form51.kota2
            ' The F row uses Form61: F1 to F7 call renritu51 to renritu57.
            Case "F1"
                Form61.renritu51()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
            Case "F2"
                Form61.renritu52()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
            Case "F3"
                Form61.renritu53()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
            Case "F4"
                Form61.renritu54()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
            Case "F5"
                Form61.renritu55()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
            Case "F6"
                Form61.renritu56()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
            Case "F7"
                Form61.renritu57()

                aans = Form61.dai1
                bbns = Form61.dai2
                ccns = Form61.kota1
                ddns = Form61.kota2
        End Select

        mx(0) = aans
        mx(1) = bbns
        mx(2) = ccns
        mx(3) = ddns
        ' Assigning to the function name sets the value returned when End Function is reached.
        kensaku = mx
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' mon1 runs first, so the new mondai and monkotas contents exist before the sheet forms
        ' open. Closing each form before Show means Show brings up a new default instance rather
        ' than the one already open.
        mon1()
        Form66.Close()
        Form66.Show()
        Form67.Close()
        Form67.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes both sheet forms.
    ''' </summary>
    Private Sub Form65_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form66.Close()
        Form67.Close()
    End Sub

    ''' <summary>
    ''' Copies the row selector into its four slots: Button2 fills 1 to 4, Button3 fills 5 to 8,
    ''' Button4 fills 9 to 12, Button5 fills 13 to 16 and Button10 fills 17 to 20. Only Text
    ''' changes, so a name not in the list is copied as typed.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Example: with F2 in ComboBox31, one click sets slots 1 to 4 to F2. mon1 then runs the F2
        ' generator four times, drawing again whenever a result repeats an earlier slot.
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
        ' The fifth row's selector is ComboBox39.
        ComboBox17.Text = ComboBox39.Text
        ComboBox18.Text = ComboBox39.Text
        ComboBox19.Text = ComboBox39.Text
        ComboBox20.Text = ComboBox39.Text
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim sw As StreamWriter = Nothing
        ' GetFullPath resolves against the current working directory, not the executable's folder.
        ' Save, load and both file lists all use this path. The trailing separator lets the file
        ' name be appended directly with &.
        Dim sPath = System.IO.Path.GetFullPath(".\datar61\")
        '指定されたフォルダが存在しない場合は作成する
        If System.IO.Directory.Exists(sPath) = False Then
            ' The folder is created before the file name is checked, so an empty name still leaves
            ' the folder in place.
            MessageBox.Show("フォルダー[" & sPath & "]は存在しませんので，作成します。")
            ' CreateDirectory also creates any missing parent folders along the path.
            System.IO.Directory.CreateDirectory(sPath)
        End If

        ' Only an empty name is rejected here. A name with characters that are invalid in file
        ' names reaches the StreamWriter constructor and is reported by the Catch.
        If ComboBox37.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
            Exit Sub
        End If

        ' Opening with append False replaces any file of that name as soon as the writer is
        ' created, so a failure while writing leaves a partial file.
        Try
            '新規データ作成
            sw = New StreamWriter(sPath & ComboBox37.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

            ' Twenty fields go on one line, each followed by a comma and with no line break, as in
            ' "F2,F2,...,F6,". Split on load therefore yields 21 parts, the last one empty.
            ' Button9 reads the fields by position, so this order must match it.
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
            MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            ' sw stays Nothing if the constructor threw, so only a writer that was opened gets
            ' closed.
            If Not (sw Is Nothing) Then
                ' Close flushes the buffered text through the Shift_JIS encoder to the file.
                ' Dispose after Close has no further effect.
                sw.Close()
                sw.Dispose()
            End If
        End Try

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' sr starts as Nothing, so the Finally block closes only a reader that was actually
        ' opened.
        Dim sr As StreamReader = Nothing
        Dim sPath = System.IO.Path.GetFullPath(".\datar61\")
        Dim line As String
        Dim aKey As String()

        ' Unlike saving, loading does not create the folder. A missing folder or file is reported
        ' by the Catch.
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        Else
            ' The chosen name is appended directly to the folder path, which ends in a separator.
            ' A name picked from the list always points into that folder, while a typed name is
            ' used as it stands.
            sPath = sPath & ComboBox38.Text

        End If

        Try

            'csvファイル読込
            sr = New StreamReader(sPath, System.Text.Encoding.GetEncoding("shift_jis"))


            ' Only the first line is read. An empty file gives Nothing here, Split then throws,
            ' and the Catch reports it. A line with fewer than 20 fields throws partway through,
            ' after the earlier boxes have already been set.
            line = sr.ReadLine()
            ' Split on "," applied to the saved format gives 21 parts. Index 20 is the empty tail
            ' and is not read.
            aKey = line.Split(",")
            ' Indexes 0 to 19 map to ComboBox1 to ComboBox20, in the same order Button8 writes
            ' them.
            ComboBox1.Text = aKey(0)
            ComboBox2.Text = aKey(1)
            ComboBox3.Text = aKey(2)
            ComboBox4.Text = aKey(3)
            ComboBox5.Text = aKey(4)
            ComboBox6.Text = aKey(5)
            ComboBox7.Text = aKey(6)
            ComboBox8.Text = aKey(7)
            ComboBox9.Text = aKey(8)
            ComboBox10.Text = aKey(9)
            ComboBox11.Text = aKey(10)
            ComboBox12.Text = aKey(11)
            ComboBox13.Text = aKey(12)
            ComboBox14.Text = aKey(13)
            ComboBox15.Text = aKey(14)
            ComboBox16.Text = aKey(15)
            ComboBox17.Text = aKey(16)
            ComboBox18.Text = aKey(17)
            ComboBox19.Text = aKey(18)
            ComboBox20.Text = aKey(19)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "呼込できませんでした。")
        Finally

            If Not (sr Is Nothing) Then
                ' Closing the reader releases the file, so Button8 can overwrite it later.
                sr.Close()
                sr.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both file lists from the folder on every mouse move over this box, so files saved
    ''' since the form opened show up. Every file in the folder is listed. ComboBox38_MouseMove does
    ''' the same.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        ' This is the same relative path as saving and loading, so the lists show the files those
        ' buttons address, as long as the working directory stays the same.
        Dim sPath = System.IO.Path.GetFullPath(".\datar61\")

        ' Because the folder is created here, the message can appear as soon as the pointer passes
        ' over the box.
        If System.IO.Directory.Exists(sPath) = False Then
            MessageBox.Show("フォルダー[" & sPath & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(sPath)
        End If
        With ComboBox37
            ' Both lists are cleared before refilling, so repeated moves never add a name twice,
            ' and deleted files drop out.
            .Items.Clear()
        End With
        With ComboBox38
            .Items.Clear()
        End With

        ' GetFiles lists files only, without subfolders. Just the file name goes into the list,
        ' since the folder path is added back when saving and loading.
        Dim files As String() = System.IO.Directory.GetFiles(sPath)
        For Each fileName As String In files
            ComboBox37.Items.Add(System.IO.Path.GetFileName(fileName))
        Next

        ' The folder is scanned a second time for ComboBox38, so the two lists can differ if a
        ' file appears or disappears between the two calls.
        Dim sfiles As String() = System.IO.Directory.GetFiles(sPath)
        For Each fileName As String In sfiles
            ComboBox38.Items.Add(System.IO.Path.GetFileName(fileName))
        Next
    End Sub

    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove

        ' Both handlers rebuild both lists, so either box shows the current files once the pointer
        ' has crossed either one.
        Dim sPath = System.IO.Path.GetFullPath(".\datar61\")

        If System.IO.Directory.Exists(sPath) = False Then
            MessageBox.Show("フォルダー[" & sPath & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(sPath)
        End If
        With ComboBox37
            .Items.Clear()
        End With
        With ComboBox38
            .Items.Clear()
        End With

        Dim files As String() = System.IO.Directory.GetFiles(sPath)
        For Each fileName As String In files
            ComboBox37.Items.Add(System.IO.Path.GetFileName(fileName))
        Next

        Dim sfiles As String() = System.IO.Directory.GetFiles(sPath)
        For Each fileName As String In sfiles
            ComboBox38.Items.Add(System.IO.Path.GetFileName(fileName))
        Next
    End Sub

    ''' <summary>
    ''' The designer gave ComboBox1 its own list. Clearing every box first means all 25 selector
    ''' boxes offer the same 42 names.
    ''' </summary>
    Private Sub Form65_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clearing first means each name appears exactly once in every box, whatever the designer
        ' put there.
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

        ' The five row selectors get the same list as the twenty slots, so any name chosen for a
        ' row can be copied into its slots.
        ComboBox31.Items.Clear()

        ComboBox32.Items.Clear()

        ComboBox33.Items.Clear()

        ComboBox34.Items.Clear()

        ComboBox39.Items.Clear()

        ' Every name here has a case in kensaku. A name added without a matching case there yields
        ' empty strings in mon1.
        Dim mado() As String = {"F1", "F2", "F3", "F4", "F5", "F6", "F7", "E1", "E2", "E3", "E4",
                                    "E5", "E6", "E7", "D1", "D2", "D3", "D4", "D5", "D6", "D7", "C1", "C2", "C3", "C4",
                                    "C5", "C6", "C7", "B1", "B2", "B3", "B4", "B5", "B6", "B7", "A1", "A2", "A3", "A4",
                                    "A5", "A6", "A7"}
        ' AddRange keeps the array order, so every list shows the F row first and the A row last.
        ComboBox1.Items.AddRange(mado)

        ComboBox2.Items.AddRange(mado)

        ComboBox3.Items.AddRange(mado)

        ComboBox4.Items.AddRange(mado)

        ComboBox5.Items.AddRange(mado)

        ComboBox6.Items.AddRange(mado)

        ComboBox7.Items.AddRange(mado)

        ComboBox8.Items.AddRange(mado)

        ComboBox9.Items.AddRange(mado)

        ComboBox10.Items.AddRange(mado)

        ComboBox11.Items.AddRange(mado)

        ComboBox12.Items.AddRange(mado)

        ComboBox13.Items.AddRange(mado)

        ComboBox14.Items.AddRange(mado)

        ComboBox15.Items.AddRange(mado)

        ComboBox16.Items.AddRange(mado)

        ComboBox17.Items.AddRange(mado)

        ComboBox18.Items.AddRange(mado)

        ComboBox19.Items.AddRange(mado)

        ComboBox20.Items.AddRange(mado)

        ComboBox31.Items.AddRange(mado)

        ComboBox32.Items.AddRange(mado)

        ComboBox33.Items.AddRange(mado)

        ComboBox34.Items.AddRange(mado)

        ComboBox39.Items.AddRange(mado)
    End Sub
End Class
