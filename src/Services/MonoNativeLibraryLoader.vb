Imports System.Runtime.InteropServices

Namespace Services
    ''' <summary>
    ''' On Mono under Linux, Magick.NET's native library carries its own copies of GLib and
    ''' fontconfig, which clash with the ones that Windows Forms' GDI+ (libgdiplus) loads: whichever
    ''' comes second binds to the other's copy and crashes or loses its fonts. GDI+ is loaded first
    ''' here, then Magick's library with its own symbols bound first (RTLD_DEEPBIND). Elsewhere this
    ''' does nothing.
    ''' </summary>
    Public NotInheritable Class MonoNativeLibraryLoader
        Private Const RtldNow As Integer = 2
        Private Const RtldDeepBind As Integer = 8

        <DllImport("libdl.so.2", CharSet:=CharSet.Ansi)>
        Private Shared Function dlopen(fileName As String, flags As Integer) As IntPtr
        End Function

        Private Sub New()
        End Sub

        Public Shared Sub PreloadMagickNative()
            If Type.GetType("Mono.Runtime") Is Nothing OrElse Environment.OSVersion.Platform <> PlatformID.Unix Then Return
            Dim gdiPlusFont As Font = SystemFonts.DefaultFont
            Dim nativeFileName As String = If(RuntimeInformation.ProcessArchitecture = Architecture.Arm64, "libMagick.Native-Q8-arm64.dll.so", "libMagick.Native-Q8-x64.dll.so")
            dlopen(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, nativeFileName), RtldNow Or RtldDeepBind)
        End Sub
    End Class
End Namespace
