' Stand-in for the camera's SDK (Basler.Pylon): the grab result and the converter that writes it
' into the caller's buffer.

Public Interface IGrabResult
    ReadOnly Property IsValid As Boolean
    ReadOnly Property Width As Integer
    ReadOnly Property Height As Integer
    ReadOnly Property PixelData As Object
End Interface

''' <summary>
''' One Mono8 frame: a byte a pixel, row after row.
''' </summary>
Friend Class GrabResult
    Implements IGrabResult
    Private ReadOnly frameWidth As Integer, frameHeight As Integer
    Private ReadOnly pixels As Byte()

    Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal pixels As Byte())
        frameWidth = width
        frameHeight = height
        Me.pixels = pixels
    End Sub

    Public ReadOnly Property IsValid As Boolean Implements IGrabResult.IsValid
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property Width As Integer Implements IGrabResult.Width
        Get
            Return frameWidth
        End Get
    End Property
    Public ReadOnly Property Height As Integer Implements IGrabResult.Height
        Get
            Return frameHeight
        End Get
    End Property
    Public ReadOnly Property PixelData As Object Implements IGrabResult.PixelData
        Get
            Return pixels
        End Get
    End Property
End Class

Public Enum PixelType
    Mono8
    BGRA8packed
End Enum

''' <summary>
''' Writes a Mono8 frame as BGRA8packed, 4 bytes a pixel, the only output this stand-in has.
''' </summary>
Public Class PixelDataConverter
    Public Property OutputPixelFormat As PixelType

    Public Sub Convert(ByVal buffer As IntPtr, ByVal bufferSize As Long, ByVal grabResult As IGrabResult)
        Dim gray As Byte() = CType(grabResult.PixelData, Byte())
        Dim bgra(gray.Length * 4 - 1) As Byte
        If bgra.Length > bufferSize Then Throw New ArgumentException("The buffer is too small for the image.")
        For i As Integer = 0 To gray.Length - 1
            bgra(i * 4) = gray(i)
            bgra(i * 4 + 1) = gray(i)
            bgra(i * 4 + 2) = gray(i)
            bgra(i * 4 + 3) = 255
        Next
        Marshal.Copy(bgra, 0, buffer, bgra.Length)
    End Sub
End Class
