' Declares two functions exported by pardFun.dll, each returning an Integer. Both take their
' Double and Long arrays as COM SAFEARRAYs passed by reference, so the native code may read, fill
' or replace them and the changes are seen by the caller.
Option Explicit On

Imports System.Runtime.InteropServices

Module pardiSolvers

    ''' <summary>
    ''' ExactSpelling stops the runtime from searching for A- or W-suffixed names, so the export
    ''' must be named exactly PardiSolveSymm. SetLastError lets callers read
    ''' Marshal.GetLastWin32Error afterwards.
    ''' </summary>
    <DllImport("pardFun.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Public Function PardiSolveSymm(<MarshalAs(UnmanagedType.SafeArray)> ByRef rhsSafe() As Double,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef xSafe() As Double,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef aSafe() As Double,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef iaSafe() As Long,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef jaSafe() As Long,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef ptSafe() As Long,
                                  ByVal N As Long, ByVal mode As Integer) As Integer
    End Function


    ''' <summary>
    ''' VB Long is 64-bit, so the index arrays, Nrows and Ncol cross to native code as 64-bit
    ''' integers.
    ''' </summary>
    <DllImport("pardFun.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Public Function QRfactorMKL(<MarshalAs(UnmanagedType.SafeArray)> ByRef bSafe() As Double,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef xSafe() As Double,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef aSafe() As Double,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef iaSafe() As Long,
                              <MarshalAs(UnmanagedType.SafeArray)> ByRef jaSafe() As Long,
                                  ByVal Nrows As Long, ByVal Ncol As Long) As Integer
    End Function

End Module
