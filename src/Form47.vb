''' <summary>
''' Form45's answer sheet.
''' </summary>
Public Class Form47
    Inherits Insatu

    Sub New()
        MyBase.New(Form45, Form45.RadioButton1.Checked, True)
    End Sub
End Class
