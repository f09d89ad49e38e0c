''' <summary>
''' Brackets the main form's message loop with Aer.AppStart and Aer.AppFinish, passing escaping
''' exceptions to Aer.ReportEx.
''' </summary>
Module Startup
    Public Sub main()
        Aer.AppStart()
        Try
            Dim mainForm As New Main
            Application.Run(mainForm)
        Catch ex As Exception
            Aer.ReportEx(ex)
        Finally
            Aer.AppFinish()
        End Try

    End Sub
End Module
