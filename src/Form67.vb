''' <summary>
''' Form65's answer sheet.
''' </summary>
Public Class Form67
    Inherits Insatu

    Sub New()
        MyBase.New(Form65, Form65.RadioButton1.Checked, True)
    End Sub
End Class
