' Stand-in for System.Runtime.InteropServices.Marshal.GetHRForLastWin32Error, which throws
' NotImplementedException on Mono. Inside the BackTrunk namespace an unqualified "Marshal" finds
' this class first, so the callers stay as written. The HRESULT is made from the last error the
' Windows API stand-ins (stubs/Kernel32.vb) stored for this thread. ThrowExceptionForHR maps the
' codes that Mono turns into a plain COMException (access denied, sharing and lock violations) to
' the exceptions .NET Framework throws and the callers catch; the rest goes to the real Marshal.
Option Compare Text

Friend NotInheritable Class Marshal

    Private Sub New()
    End Sub

    ''' <summary>Like .NET: a code with the high bit set is returned as is, else 0x8007xxxx.</summary>
    Public Shared Function GetHRForLastWin32Error() As Integer
        Dim e As Integer = NativeMethods.LastErr
        If (e And &H80000000) = &H80000000 Then Return e
        Return (e And &HFFFF) Or &H80070000
    End Function

    Public Shared Sub ThrowExceptionForHR(ByVal errorCode As Integer)
        Select Case errorCode
            Case &H80070005
                Throw New UnauthorizedAccessException(New ComponentModel.Win32Exception(5).Message)
            Case &H80070020, &H80070021
                Throw New IO.FileLoadException(New ComponentModel.Win32Exception(errorCode And &HFFFF).Message, errorCode)
        End Select
        Runtime.InteropServices.Marshal.ThrowExceptionForHR(errorCode)
    End Sub

    Public Shared Function SizeOf(ByVal [structure] As Object) As Integer
        Return Runtime.InteropServices.Marshal.SizeOf([structure])
    End Function

End Class
