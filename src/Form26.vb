''' <summary>
''' Form25's problem sheet.
''' </summary>
Public Class Form26
    Inherits Insatu

    Sub New()
        MyBase.New(Form25, Form25.RadioButton1.Checked, False)
    End Sub
End Class
