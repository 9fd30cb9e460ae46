''' <summary>
''' Form35's answer sheet.
''' </summary>
Public Class Form37
    Inherits Insatu

    Sub New()
        MyBase.New(Form35, Form35.RadioButton1.Checked, True)
    End Sub
End Class
