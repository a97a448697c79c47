' Declares the same native function from the 32-bit helper library. The Cdecl calling convention
' is set explicitly here; the 64-bit declaration leaves the default.
Imports System.Runtime.InteropServices

Public Class HDUtilx86
    <DllImport("hdutil_x86.dll", EntryPoint:="get_market_strings", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function get_market_strings(ByVal marketText As String, ByVal fromTime As Long, ByVal inclTV As Boolean, ByVal currency As String,
                                              ByVal convRate As Double) As <MarshalAs(UnmanagedType.LPStr)> String
    End Function
End Class
