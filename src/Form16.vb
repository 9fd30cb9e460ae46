''' <summary>
''' Form15's problem sheet.
''' </summary>
Public Class Form16
    Inherits Insatu

    Sub New()
        MyBase.New(Form15, Form15.RadioButton1.Checked, False)
    End Sub
End Class
