''' <summary>
''' A printed sheet: the 20 problems of a selection form (moto) or their answers, drawn on Load
''' with moto's own gyou2 / gyou23 onto its canvas. moto is late bound, so every member read from
''' it is Public on the selection form. The PictureBox shows a copy of the page, and 印刷 prints
''' that copy.
''' </summary>
Public Class Insatu
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As New PictureBox
    Friend WithEvents Button1 As New Button
    Friend WithEvents PrintDocument1 As New Printing.PrintDocument

    Private moto As Object
    Private futo As Boolean
    Private kotae As Boolean

    ''' <summary>
    ''' futo: the selection form's 太字 was checked; kotae: this is the answer sheet.
    ''' </summary>
    Sub New(ByVal moto As Object, ByVal futo As Boolean, ByVal kotae As Boolean)
        Me.moto = moto
        Me.futo = futo
        Me.kotae = kotae

        PictureBox1.Dock = DockStyle.Fill
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        Button1.Dock = DockStyle.Top
        Button1.Text = "印刷"
        Controls.Add(PictureBox1)
        Controls.Add(Button1)
        ClientSize = New Size(650, 1000)
        Text = If(kotae, "解答", "問題")
    End Sub

    Private Sub Insatu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim gc As Graphics = moto.gc
        Dim img As Bitmap
        Dim x, y, w As Integer
        ' White is left out of each copy, so that the second copy of a 太字 cell adds to the first
        ' instead of covering it.
        Dim shiro As New Imaging.ImageAttributes
        shiro.SetColorKey(Color.White, Color.White)

        gc.Clear(Color.White)
        gc.DrawString(If(kotae, "連立方程式　解答", "連立方程式　　名前＿＿＿＿＿＿＿＿"), New Font("ＭＳ 明朝", 24), Brushes.Black, 40, 40)

        If kotae Then
            img = moto.img3
            w = 230
        Else
            img = moto.img
            w = 600
        End If
        For n As Integer = 1 To 20
            x = 40 + ((n - 1) \ 10) * 640
            y = 140 + ((n - 1) Mod 10) * 178
            Using gi As Graphics = Graphics.FromImage(img)
                gi.Clear(Color.White)
            End Using
            If kotae Then
                moto.gyou23(0, 0, "(" & n & ")", 8)
                moto.gyou23(60, 0, moto.monkotas(n), 8)
                moto.gyou23(60, 50, moto.monkotas(n + 30), 8)
            Else
                moto.gyou2(0, 0, "(" & n & ")", 20)
                moto.gyou2(50, 20, "Ú", 20)
                moto.gyou2(80, 0, moto.mondai(n), 20)
                moto.gyou2(80, 50, moto.mondai(n + 30), 20)
            End If
            gc.DrawImage(img, New Rectangle(x, y, w, 170), 0, 0, w, 170, GraphicsUnit.Pixel, shiro)
            If futo Then
                gc.DrawImage(img, New Rectangle(x + 1, y, w, 170), 0, 0, w, 170, GraphicsUnit.Pixel, shiro)
            End If
        Next

        PictureBox1.Image = New Bitmap(CType(moto.canvas, Bitmap))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            PrintDocument1.Print()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "印刷できませんでした。")
        End Try
    End Sub

    ''' <summary>
    ''' The page is scaled into the margins with its aspect kept.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim pic As Image = PictureBox1.Image
        Dim r As Rectangle = e.MarginBounds
        Dim s As Double = Math.Min(r.Width / pic.Width, r.Height / pic.Height)

        e.Graphics.DrawImage(pic, r.X, r.Y, CInt(pic.Width * s), CInt(pic.Height * s))
    End Sub
End Class
