Imports System.Runtime.InteropServices

Namespace Codecs
Module NativeMethods
    Declare Auto Sub CopyArrayTo Lib "KERNEL32.DLL" Alias "RtlMoveMemory" (<MarshalAs(UnmanagedType.I4)> ByVal p0 As Int32, ByVal p1() As Byte, ByVal p2 As Int32)
End Module
End Namespace
