' Declares two cdecl entry points of DM04.dll. Each takes Double arrays plus a void ratio passed
' by reference, so the native side can change that value in the caller's variable.
Option Explicit On

Imports System.Runtime.InteropServices


Module DM04Interop

    ''' <summary>
    ''' Cdecl must match how the native export was built, or the stack is left unbalanced after the
    ''' call.
    ''' </summary>
    <DllImport("DM04.dll", CallingConvention:=CallingConvention.Cdecl)>
    Public Sub getDM04stress(deps() As Double, sig() As Double, props() As Double, ByRef void_ratio As Double, alpha() As Double, alpha_initial() As Double, sig_final() As Double)

    End Sub

    <DllImport("DM04.dll", CallingConvention:=CallingConvention.Cdecl)>
    Public Sub getDM04ElasticMatrix(sig() As Double, props() As Double,
                                    ByRef void_ratio As Double, Dmat_out() As Double)
    End Sub


End Module
