''' <summary>
''' Form25's answer sheet.
''' </summary>
Public Class Form27
    Inherits Insatu

    Sub New()
        MyBase.New(Form25, Form25.RadioButton1.Checked, True)
    End Sub
End Class
