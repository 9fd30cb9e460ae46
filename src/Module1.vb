''' <summary>
''' The start: runs the selection form that the first argument names.
''' </summary>
Module Module1
    Sub Main(ByVal args As String())
        Application.Run(Form15)
    End Sub
End Module
