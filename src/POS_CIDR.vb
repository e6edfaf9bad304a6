Imports System.Runtime.InteropServices


''' <summary>
''' Wraps the Unicode, stdcall exports of POS_CIDR.dll.
''' </summary>
Module POS_CIDR

    ''' <summary>
    ''' Returns a pointer to a native UTF-16 string, which is read through CIDR_InfoStr rather than
    ''' directly.
    ''' </summary>
    <DllImport("POS_CIDR.dll", EntryPoint:="CIDR_Info", CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Private Function CIDR_Info() As IntPtr
    End Function

    ''' <summary>
    ''' The delegate must stay referenced while registered, or the garbage collector can free it
    ''' while native code still calls it.
    ''' </summary>
    <DllImport("POS_CIDR.dll", EntryPoint:="CIDR_RegisterEvent", CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Public Function CIDR_RegisterEvent(ByVal funcPtr As Callback, ByVal mask As Integer) As Integer
    End Function

    ''' <summary>
    ''' The file name and parameter are passed as null-terminated UTF-16 strings, and the native
    ''' Integer result is returned unchanged.
    ''' </summary>
    <DllImport("POS_CIDR.dll", EntryPoint:="CIDR_SaveLine", CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Public Function CIDR_SaveLine(ByVal line As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal fileName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal param As String) As Integer
    End Function

    <DllImport("POS_CIDR.dll", EntryPoint:="CIDR_PlayLine", CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Public Function CIDR_PlayLine(ByVal line As Integer) As Integer
    End Function

    ''' <summary>
    ''' Copies the native info text into a managed String; a zero pointer gives Nothing, which makes
    ''' the Split in CIDR_GetInfo throw and return False.
    ''' </summary>
    Public Function CIDR_InfoStr() As String
        Dim infoPtr As IntPtr = CIDR_Info()
        Return Marshal.PtrToStringUni(infoPtr)
    End Function

    Public Function CIDR_GetInfo(ByRef dll_info As String, ByRef lines As Integer) As Boolean
        ' Outputs are reset first so every False return leaves them empty and zero.
        dll_info = ""
        lines = 0
        Try
            Dim info As String = CIDR_InfoStr()
            ' Splits only on CRLF, so text using bare LF stays one element and fails the length
            ' check.
            Dim infoLines As String() = info.Split(New String() {vbCrLf}, StringSplitOptions.None)
            If infoLines.Length > 3 And infoLines(0).Contains("POS") And infoLines(2).Contains(":") Then
                dll_info = infoLines(0)
                Dim colonPos As Integer = infoLines(2).IndexOf(":")
                ' A non-numeric count or one above 32767 throws, which is caught and returns
                ' False.
                lines = Convert.ToInt16(infoLines(2).Substring(colonPos + 1).Trim())
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Signature native code calls for registered events, with a line number and a UTF-16 message.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Unicode)> _
    Public Delegate Sub Callback(ByVal line As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal msg As String)

End Module
