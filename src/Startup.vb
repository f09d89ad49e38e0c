Module Startup
    Public Sub main()
        ' AppStart runs before the window is created.
        Aer.AppStart()
        Try
            Dim xx As New Main
            Application.Run(xx)
        Catch ex As Exception
            Aer.ReportEx(ex)
        Finally
            ' AppFinish runs even when the main window throws.
            Aer.AppFinish()
        End Try

    End Sub
End Module
