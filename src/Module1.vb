''' <summary>
''' The start: runs the selection form that the first argument names (15, 25, 35, 45, 55 or 65);
''' without one, or with another value, Form65, which offers every series.
''' </summary>
Module Module1
    Sub Main(ByVal args As String())
        Select Case If(args.Length > 0, args(0), "")
            Case "15"
                Application.Run(Form15)
            Case "25"
                Application.Run(Form25)
            Case "35"
                Application.Run(Form35)
            Case "45"
                Application.Run(Form45)
            Case "55"
                Application.Run(Form55)
            Case Else
                Application.Run(Form65)
        End Select
    End Sub
End Module
