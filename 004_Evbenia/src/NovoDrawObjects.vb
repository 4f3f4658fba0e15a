''' <summary>
''' Rotates bitmaps in memory or on disk, and holds small value types for paper sizes, output
''' scaling, drawing ratios and free-memory queries. RotateBmpFile loads a file, passes a copy
''' through RotateBitmap and writes the rotated result back over the same path. b is a second entry
''' point into RotateBitmap. NovoOutputDetails needs a NovoPaperSize set before PaperSizeinPixels is
''' read. GetFreePhysical reads /proc/meminfo on Unix and otherwise queries Kernel32 through the
''' declared GlobalMemoryStatus.
''' </summary>
Public Class RotateBmp

    Public Shared Function RotateBmpFile(ByVal file As String, ByVal _rot As Single)
        Dim myBmp As Bitmap
        ' The loaded bitmap is copied and disposed at once, so GDI+ releases its hold on the file
        ' and Save can later overwrite that same path.
        Using loadedBmp As New Bitmap(file)
            myBmp = New Bitmap(loadedBmp)
        End Using
        Dim newBmp As Bitmap = RotateBitmap(myBmp, _rot)
        ' Save is skipped when rotation failed and returned Nothing, so the file stays unchanged
        ' and the unrotated copy is returned.
        If newBmp Is Nothing = False Then
            newBmp.Save(file)
            myBmp = newBmp
        End If
        Return myBmp
    End Function

    ''' <summary>The picture box's name for RotateBitmap.</summary>
    Public Shared Function b(ByVal bm_in As Bitmap, ByVal _rot As Single) As Bitmap
        Return RotateBitmap(bm_in, _rot)
    End Function

    ''' <summary>
    ''' Rotates about the image centre by _rot degrees and returns a new bitmap sized to the rotated
    ''' corners' bounding box, leaving bm_in as it is.
    ''' </summary>
    Public Shared Function RotateBitmap(ByVal bm_in As Bitmap, ByVal _rot As Single) As Bitmap
        Dim rot_cos, rot_sin As Single
        Dim bm_out As Bitmap
        Dim gr_out As Graphics

        Try
            Dim wid As Single = bm_in.Width
            Dim hgt As Single = bm_in.Height

            ' Make an array of the image's
            ' corners (UL UR LL LR).
            Dim corners(3) As Point
            corners(0) = New Point(0, 0)
            corners(1) = New Point(wid, 0)
            corners(2) = New Point(0, hgt)
            corners(3) = New Point(wid, hgt)

            ' Translate to center the bounding box at the origin.
            Dim cx As Single = wid / 2
            Dim cy As Single = hgt / 2
            Dim i As Long
            For i = 0 To 3
                corners(i).X -= cx
                corners(i).Y -= cy
            Next i

            ' Rotate.
            Dim theta As Single = _rot * 3.14159 / 180.0
            rot_sin = Math.Sin(theta)
            rot_cos = Math.Cos(theta)
            Dim X, Y As Single
            For i = 0 To 3
                X = corners(i).X
                Y = corners(i).Y
                ' This is the standard 2D rotation. For example, a 100x50 image at 90 degrees maps
                ' centred corner (-50,-25) to (-25,50) and (50,25) to (25,-50).
                corners(i).X = CInt(X * rot_cos + Y * rot_sin)
                corners(i).Y = CInt(-X * rot_sin + Y * rot_cos)
            Next i

            ' Translate so X >= 0 and Y >= 0
            ' for all corners.
            Dim xmin, ymin As Single
            xmin = corners(0).X
            ymin = corners(0).Y
            ' Finds the most negative X and Y, and in the 90-degree example xmin is -25 and ymin
            ' is -50.
            For i = 1 To 3
                If (xmin > corners(i).X) Then xmin = corners(i).X
                If (ymin > corners(i).Y) Then ymin = corners(i).Y
            Next i
            For i = 0 To 3
                corners(i).X -= xmin
                corners(i).Y -= ymin
            Next i

            ' Create an output Bitmap and Graphics object.
            bm_out = New Bitmap(CInt(-2 * xmin), CInt(-2 * ymin))
            gr_out = Graphics.FromImage(bm_out)

            ' Draw the result onto the output bitmap.
            ' Using corners(3) moves the image right a lot
            ' for some reason, so just use the first 3 corners.
            ReDim Preserve corners(2)
            gr_out.DrawImage(bm_in, corners)
            gr_out.Dispose()
            Return bm_out
        Catch ex As Exception
            MsgBox("Not enough Memory to complete function")
            Return Nothing
        End Try
    End Function
End Class


Public Class NovoPaperSize
    Property Name As String
    Property Width As Single
    Property Height As Single

    Public ReadOnly Property Size As SizeF
        Get
            Return New SizeF(Width, Height)
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The sizes arrive as text and go through CSng, which throws on text that is not a number.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal width As String, ByVal height As String)
        Me.Name = name
        Me.Width = CSng(width)
        Me.Height = CSng(height)
    End Sub
    ''' <summary>
    ''' Name is what ToString gives, so list controls that hold these objects display it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

Public Class NovoOutputDetails
    Private _Scale As Single = 1.0

    Private _LandScape As Boolean = False

    Property PaperSize As NovoPaperSize

    Public Property Resolution As Integer
    Public Property Scale As Single
        Get
            Return _Scale
        End Get
        Set(ByVal value As Single)
            _Scale = value
        End Set
    End Property

    Public Property isLandScape As Boolean
        Get
            Return _LandScape
        End Get
        Set(ByVal value As Boolean)
            _LandScape = value
        End Set
    End Property

    Public ReadOnly Property PaperSizeinPixels As System.Drawing.Size
        Get
            ' Each side in mm is divided by 25.4 and multiplied by 72 (points), so 254 becomes 720.
            ' PaperSize must be set.
            Return New Size(PaperSize.Size.Width / 25.4F * 72.0F, PaperSize.Size.Height / 25.4F * 72.0F)
        End Get
    End Property

    ''' <summary>
    ''' Scale becomes the larger of the per-axis paper-to-source ratios, with cpSize's sides swapped
    ''' when landscape. For example, paper 210x297 over a 100x100 cpSize in portrait gives 2.1 and
    ''' 2.97, so Scale is 2.97.
    ''' </summary>
    Public Sub New(ByVal cpSize As SizeF, ByVal outputPaper As NovoPaperSize, ByVal res As Integer, ByVal landscape As Boolean)
        _LandScape = landscape
        PaperSize = outputPaper
        Dim Width As Single
        Dim Height As Single

        If landscape Then
            Width = PaperSize.Width / cpSize.Height
            Height = PaperSize.Height / cpSize.Width
        Else
            Width = PaperSize.Width / cpSize.Width
            Height = PaperSize.Height / cpSize.Height
        End If

        If Width < Height Then
            Me.Scale = Height
        Else
            Me.Scale = Width
        End If
        Me.Resolution = res

    End Sub
End Class

Public Class NovoDrawingRatio
    Property Name As String
    Property Ratio As Single

    Public Sub New()


    End Sub
    Public Sub New(ByVal name As String, ByVal ratio As Single)
        Me.Name = name
        Me.Ratio = ratio
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

Public Class MemoryBlock
    Public Structure MEMORYSTATUS
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As UIntPtr
        Public dwAvailPhys As UIntPtr
        Public dwTotalPageFile As UIntPtr
        Public dwAvailPageFile As UIntPtr
        Public dwTotalVirtual As UIntPtr
        Public dwAvailVirtual As UIntPtr
    End Structure

    Public Declare Unicode Sub GlobalMemoryStatus Lib "Kernel32" (ByRef theMemoryStatus As MEMORYSTATUS)

    Public Shared Function GetFreePhysical() As Long
        ' Kernel32 is missing under Mono on Linux: the kernel's MemAvailable figure (kB) is read.
        If Environment.OSVersion.Platform = PlatformID.Unix AndAlso System.IO.File.Exists("/proc/meminfo") Then
            For Each line As String In System.IO.File.ReadAllLines("/proc/meminfo")
                ' Takes the number after the label and turns kilobytes into bytes; if no such line
                ' exists, the loop ends and the Kernel32 path runs.
                If line.StartsWith("MemAvailable:") Then Return CLng(line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(1)) * 1024
            Next
        End If
        Dim Memory As MEMORYSTATUS

        GlobalMemoryStatus(Memory)
        ' The unsigned pointer-sized dwAvailPhys value is converted to Long.
        GetFreePhysical = CLng(Memory.dwAvailPhys.ToUInt64())
    End Function
End Class
