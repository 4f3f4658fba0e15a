''' <summary>
''' Reads the system memory figures through the Kernel32 GlobalMemoryStatus call and returns the
''' available physical memory in bytes as a Long.
''' </summary>
Public Class mMemoryBlock


#Region "Code support for GlobalMemoryStatus (Dynamic Link Library)."
''' <summary>
''' The fields follow the native structure's order, and the UIntPtr members take the process's
''' pointer width.
''' </summary>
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

''' <summary>
''' ByRef lets the native call fill the passed structure in place.
''' </summary>
Public Declare Unicode Sub GlobalMemoryStatus Lib "Kernel32" (ByRef theMemoryStatus As MEMORYSTATUS)

    Public Shared Function GetFreePhysical() As Long
        Dim TempMemoryStatus As New MEMORYSTATUS

        GlobalMemoryStatus(TempMemoryStatus)
        ' The unsigned pointer-sized field is converted to Long on return.
        Return CLng(TempMemoryStatus.dwAvailPhys.ToUInt64())

    End Function
#End Region

End Class
