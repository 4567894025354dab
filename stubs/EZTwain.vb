' Stand-in for the EZTwain library (EZTwainLibrary.EZTwain), the driver of a TWAIN scanner, a device that
' can't be had here. The only source is this stand-in; an acquisition gives a blank white A6 page at
' 300 DPI, saved as a JPEG file in the temporary folder, whose path is returned as the real library does.
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace EZTwainLibrary

    Public Class EZTwain

        Public Enum PixelTypes
            BW = 0
            Gray = 1
            RGB = 2
        End Enum

        ''' <summary>Choix de la source : renvoie 1, la seule source disponible.</summary>
        Public Shared Function SelectTwainsource(hwnd As Integer) As Integer
            Return 1
        End Function

        ''' <summary>Acquisition : renvoie le chemin de l'image acquise.</summary>
        Public Shared Function AcquireNative(Pixels As PixelTypes) As String
            Dim Fichier = IO.Path.Combine(IO.Path.GetTempPath(), "Scan.jpg")
            Using Page As New Bitmap(1240, 1748)
                Page.SetResolution(300, 300)
                Using g = Graphics.FromImage(Page)
                    g.Clear(Color.White)
                End Using
                Page.Save(Fichier, ImageFormat.Jpeg)
            End Using
            ' libgdiplus n'écrit pas la résolution : l'en-tête JFIF reçoit 300 points par pouce.
            Dim Octets = IO.File.ReadAllBytes(Fichier)
            Octets(13) = 1
            Octets(14) = 1 : Octets(15) = 44
            Octets(16) = 1 : Octets(17) = 44
            IO.File.WriteAllBytes(Fichier, Octets)
            Return Fichier
        End Function

    End Class

End Namespace
