''' <summary>
''' Form65's problem sheet.
''' </summary>
Public Class Form66
    Inherits Insatu

    Sub New()
        MyBase.New(Form65, Form65.RadioButton1.Checked, False)
    End Sub
End Class
