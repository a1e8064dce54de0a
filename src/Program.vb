Imports WebImagePrivacyOptimizer.Services

''' <summary>
''' The program's start: creates the main window and runs the message loop on it.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        MonoNativeLibraryLoader.PreloadMagickNative()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New MainForm())
    End Sub
End Module
