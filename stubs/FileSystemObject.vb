' Stand-in for the COM object Scripting.FileSystemObject (Windows Script Host), made by
' CreateObject("Scripting.FileSystemObject"): GetDrive(...).DriveType, read from System.IO.DriveInfo
' with the numbers of FileSystemObject (0 unknown, 1 removable, 2 fixed, 3 network, 4 CD-ROM, 5 RAM disk).
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Public Function GetDrive(Lecteur As String) As Drive
            Return New Drive(New IO.DriveInfo(Lecteur))
        End Function
    End Class

    Public Class Drive
        Private ReadOnly Info As IO.DriveInfo
        Public Sub New(Info As IO.DriveInfo)
            Me.Info = Info
        End Sub
        Public ReadOnly Property DriveType As Integer
            Get
                Select Case Info.DriveType
                    Case IO.DriveType.Removable : Return 1
                    Case IO.DriveType.Fixed : Return 2
                    Case IO.DriveType.Network : Return 3
                    Case IO.DriveType.CDRom : Return 4
                    Case IO.DriveType.Ram : Return 5
                    Case Else : Return 0
                End Select
            End Get
        End Property
    End Class

End Namespace
