Imports System.IO
Imports ImageMagick

''' <summary>
''' Makes small test images with Magick.NET in a temp folder of its own; Dispose deletes the folder.
''' </summary>
Public NotInheritable Class TestImages
    Implements IDisposable

    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), "wipo-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        WebImagePrivacyOptimizer.Services.MonoNativeLibraryLoader.PreloadMagickNative()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' Writes a red width x height image to relativePath (format by extension; .heic is written
    ''' as JPEG bytes) after letting setup add profiles or attributes.
    ''' </summary>
    Public Function Make(relativePath As String, Optional width As Integer = 400, Optional height As Integer = 300, Optional setup As Action(Of MagickImage) = Nothing) As String
        Dim fullPath = Path.Combine(Folder, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
        Using image As New MagickImage(MagickColors.Red, CUInt(width), CUInt(height))
            If setup IsNot Nothing Then setup(image)
            Dim ext = Path.GetExtension(fullPath).ToLowerInvariant()
            If ext = ".heic" OrElse ext = ".heif" Then
                image.Write(fullPath, MagickFormat.Jpg)
            Else
                image.Write(fullPath)
            End If
        End Using
        Return fullPath
    End Function

    Public Function MakeFile(relativePath As String, content As Byte()) As String
        Dim fullPath = Path.Combine(Folder, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
        File.WriteAllBytes(fullPath, content)
        Return fullPath
    End Function

    ''' <summary>
    ''' EXIF GPS at 35°40'30" and 139°45'30" (35.675, 139.758333) with the given refs.
    ''' </summary>
    Public Shared Function GpsExif(latRef As String, lonRef As String) As ExifProfile
        Dim exif As New ExifProfile()
        exif.SetValue(ExifTag.GPSLatitude, New Rational() {New Rational(35, 1), New Rational(40, 1), New Rational(3000, 100)})
        exif.SetValue(ExifTag.GPSLatitudeRef, latRef)
        exif.SetValue(ExifTag.GPSLongitude, New Rational() {New Rational(139, 1), New Rational(45, 1), New Rational(30, 1)})
        exif.SetValue(ExifTag.GPSLongitudeRef, lonRef)
        Return exif
    End Function

    Public Shared Sub AddGps(image As MagickImage)
        image.SetProfile(GpsExif("N", "E"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
