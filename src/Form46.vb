''' <summary>
''' Form45's problem sheet.
''' </summary>
Public Class Form46
    Inherits Insatu

    Sub New()
        MyBase.New(Form45, Form45.RadioButton1.Checked, False)
    End Sub
End Class
