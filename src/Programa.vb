''' <summary>
''' Enables visual styles and GDI text rendering, then runs MainWindows until it closes.
''' </summary>
Public Module Programa
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New MainWindows)
    End Sub
End Module
