' Declares one function from the 64-bit native helper library that takes market text, a start
' time, a TV flag, a currency and a rate, and returns an ANSI string.
Imports System.Runtime.InteropServices

Public Class HDUtilx64
    <DllImport("hdutil_x64.dll", EntryPoint:="get_market_strings", CharSet:=CharSet.Ansi)>
    Public Shared Function get_market_strings(ByVal marketText As String, ByVal fromTime As Long, ByVal inclTV As Boolean, ByVal currency As String,
                                              ByVal convRate As Double) As <MarshalAs(UnmanagedType.LPStr)> String
    End Function
End Class
