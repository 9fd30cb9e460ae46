''' <summary>
''' Form15's answer sheet.
''' </summary>
Public Class Form17
    Inherits Insatu

    Sub New()
        MyBase.New(Form15, Form15.RadioButton1.Checked, True)
    End Sub
End Class
