''' <summary>
''' Form55's answer sheet.
''' </summary>
Public Class Form57
    Inherits Insatu

    Sub New()
        MyBase.New(Form55, Form55.RadioButton1.Checked, True)
    End Sub
End Class
