''' <summary>
''' Form55's problem sheet.
''' </summary>
Public Class Form56
    Inherits Insatu

    Sub New()
        MyBase.New(Form55, Form55.RadioButton1.Checked, False)
    End Sub
End Class
