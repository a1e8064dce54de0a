' Finds the Magick.NET native DLL that matches the process architecture under the application
' folder, points the Windows DLL search path and Magick.NET at that folder, and preloads the DLL.
' Configure has to run before Magick.NET is first used, and it does its work at most once per
' process under a lock. VerifyRuntimeAvailable calls Configure, then reads a Magick.NET value to
' check that loading works and turns a failure into a user-facing message.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Services
    Public NotInheritable Class MagickNativeLoader
        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)>
        Private Shared Function SetDllDirectory(lpPathName As String) As Boolean
        End Function

        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)>
        Private Shared Function LoadLibrary(lpFileName As String) As IntPtr
        End Function

        Private Shared ReadOnly _syncLock As New Object()
        ''' <summary>
        ''' Set in the Finally block even when the search or loading throws, so a failed attempt is
        ''' never retried by later calls.
        ''' </summary>
        Private Shared _isConfigured As Boolean = False
        ''' <summary>
        ''' Both paths stay empty when no candidate file is found, and the native setup steps are
        ''' then skipped.
        ''' </summary>
        Private Shared _resolvedNativeDir As String = String.Empty
        Private Shared _resolvedNativeDllPath As String = String.Empty

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Magick.NET ネイティブライブラリのあるディレクトリを返します。
        ''' </summary>
        Public Shared ReadOnly Property ResolvedNativeDirectory As String
            Get
                Return _resolvedNativeDir
            End Get
        End Property

        ''' <summary>
        ''' UI表示用の人が読みやすいアーキテクチャ名を返します。
        ''' </summary>
        Public Shared ReadOnly Property ProcessArchitectureLabel As String
            Get
                ' A 64-bit ARM process also reports Environment.Is64BitProcess as true, so ARM64
                ' must be tested first.
                If System.Runtime.InteropServices.RuntimeInformation.ProcessArchitecture = System.Runtime.InteropServices.Architecture.Arm64 Then
                    Return "ARM64"
                End If
                Return If(Environment.Is64BitProcess, "64bit", "32bit")
            End Get
        End Property

        ''' <summary>
        ''' Shared by Configure and by the error message, so the folder names and DLL name always
        ''' agree; every architecture uses the Q8 build.
        ''' </summary>
        Private Shared Sub ResolveNativeArchitecture(ByRef archFolder As String,
                                                     ByRef ridFolder As String,
                                                     ByRef nativeFileName As String)
            If System.Runtime.InteropServices.RuntimeInformation.ProcessArchitecture = System.Runtime.InteropServices.Architecture.Arm64 Then
                archFolder = "arm64"
                ridFolder = "win-arm64"
                nativeFileName = "Magick.Native-Q8-arm64.dll"
            ElseIf Environment.Is64BitProcess Then
                archFolder = "x64"
                ridFolder = "win-x64"
                nativeFileName = "Magick.Native-Q8-x64.dll"
            Else
                archFolder = "x86"
                ridFolder = "win-x86"
                nativeFileName = "Magick.Native-Q8-x86.dll"
            End If
        End Sub

        Public Shared Sub Configure()
            SyncLock _syncLock
                If _isConfigured Then
                    Return
                End If

                Try
                    Dim archFolder = String.Empty
                    Dim ridFolder = String.Empty
                    Dim nativeFileName = String.Empty
                    ResolveNativeArchitecture(archFolder, ridFolder, nativeFileName)

                    Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
                    ' Searched in this order and the first folder containing the file wins; an x64
                    ' process tries libs\x64, libs, runtimes\win-x64\native, x64, then the base
                    ' folder.
                    Dim searchDirs = New String() {
                        IO.Path.Combine(baseDir, "libs", archFolder),
                        IO.Path.Combine(baseDir, "libs"),
                        IO.Path.Combine(baseDir, "runtimes", ridFolder, "native"),
                        IO.Path.Combine(baseDir, archFolder),
                        baseDir
                    }

                    For Each searchDir In searchDirs
                        If String.IsNullOrEmpty(searchDir) OrElse Not IO.Directory.Exists(searchDir) Then
                            Continue For
                        End If

                        Dim candidatePath = IO.Path.Combine(searchDir, nativeFileName)
                        If IO.File.Exists(candidatePath) Then
                            _resolvedNativeDir = searchDir
                            _resolvedNativeDllPath = candidatePath
                            Exit For
                        End If
                    Next

                    If Not String.IsNullOrEmpty(_resolvedNativeDir) Then
                        ' Adds the folder to the process DLL search path so the DLL's own
                        ' dependencies can be found there; the return value is ignored.
                        SetDllDirectory(_resolvedNativeDir)

                        If IO.File.Exists(_resolvedNativeDllPath) Then
                            ' Preloading by full path means later imports by file name bind to the
                            ' module already in memory; the returned handle is not kept.
                            LoadLibrary(_resolvedNativeDllPath)
                        End If

                        ' The method is found by reflection, so a Magick.NET build without a
                        ' matching SetNativeLibraryDirectory(String) is simply skipped.
                        TryInvokeMagickSetNativeDirectory(_resolvedNativeDir)
                    End If
                Catch
                Finally
                    _isConfigured = True
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' NoInlining keeps the ImageMagick type reference inside this method, so the JIT resolves
        ''' that assembly only when this method runs.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Private Shared Sub TryInvokeMagickSetNativeDirectory(nativeDir As String)
            Try
                Dim magickType = GetType(ImageMagick.MagickNET)
                Dim methodInfo As MethodInfo = magickType.GetMethod(
                    "SetNativeLibraryDirectory",
                    BindingFlags.Static Or BindingFlags.Public,
                    Nothing,
                    New Type() {GetType(String)},
                    Nothing)

                If methodInfo IsNot Nothing Then
                    ' The target is Nothing because the method is static.
                    methodInfo.Invoke(Nothing, New Object() {nativeDir})
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Magick.NET ネイティブライブラリを読み込めているかを検証します。
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Shared Function VerifyRuntimeAvailable(ByRef errorMessage As String) As Boolean
            Configure()
            errorMessage = String.Empty

            Try
                ' Reading the version goes through Magick.NET, so a native load failure shows up
                ' here as an exception and goes to the Catch block.
                If String.IsNullOrWhiteSpace(ImageMagick.MagickNET.ImageMagickVersion) Then
                    errorMessage = "画像処理エンジン（Magick.NET）のバージョン情報を取得できませんでした。"
                    Return False
                End If

                Return True
            Catch ex As Exception
                Dim archFolder As String = String.Empty
                Dim ridFolder As String = String.Empty
                Dim nativeFileName As String = String.Empty
                ' The names are resolved again to tell the user where the DLL is expected; the
                ' message names only the first search location.
                ResolveNativeArchitecture(archFolder, ridFolder, nativeFileName)
                ' GetBaseException gives the innermost exception, so a wrapped load error shows
                ' its own message instead of the wrapper's.
                errorMessage = "画像処理エンジン（Magick.NET）の読み込みに失敗しました。" & Environment.NewLine &
                               $"実行フォルダ配下の libs\{archFolder}\{nativeFileName} が正しく配置されているか確認してください。" & Environment.NewLine &
                               "詳細: " & ex.GetBaseException().Message
                Return False
            End Try
        End Function
    End Class
End Namespace
