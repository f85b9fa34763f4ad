' Exposes the kernel memory-move routine so a managed byte array can be copied to a raw address
' passed as a 32-bit integer.
Imports System.Runtime.InteropServices

Namespace Codecs
Module NativeMethods
    Declare Auto Sub CopyArrayTo Lib "KERNEL32.DLL" Alias "RtlMoveMemory" (<MarshalAs(UnmanagedType.I4)> ByVal destination As Int32, ByVal source() As Byte, ByVal length As Int32)
End Module
End Namespace
