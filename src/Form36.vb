''' <summary>
''' Form35's problem sheet.
''' </summary>
Public Class Form36
    Inherits Insatu

    Sub New()
        MyBase.New(Form35, Form35.RadioButton1.Checked, False)
    End Sub
End Class
