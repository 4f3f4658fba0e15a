Public Class mMemoryBlock


#Region "Code support for GlobalMemoryStatus (Dynamic Link Library)."
''' <summary>
''' Field order and sizes must stay as declared, because GlobalMemoryStatus fills this structure by
''' position.
''' </summary>
Public Structure MEMORYSTATUS
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As Integer
        Public dwAvailPhys As Integer
        Public dwTotalPageFile As Integer
        Public dwAvailPageFile As Integer
        Public dwTotalVirtual As Integer
        Public dwAvailVirtual As Integer
    End Structure

Public Declare Unicode Sub GlobalMemoryStatus Lib "Kernel32" (ByRef theMemoryStatus As MEMORYSTATUS)

    Public Shared Function GetFreePhysical() As Long
        Dim TempMemoryStatus As New MEMORYSTATUS

        GlobalMemoryStatus(TempMemoryStatus)
        ' The Integer field is widened to Long on return.
        Return TempMemoryStatus.dwAvailPhys

    End Function
#End Region

End Class
