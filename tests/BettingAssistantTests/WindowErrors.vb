Imports System.Windows.Forms

''' <summary>
''' The errors of the windows' thread, which the program's start (Main_Load) hands to a handler of
''' its own, for the tests that show the program's windows without that start. Under Mono an
''' error that no handler takes, such as one control's drawing error, closes every window of the
''' thread, those of the tests that run after it among them; here it is written out instead.
''' </summary>
Public Module WindowErrors

    Private handled As Boolean

    ''' <summary>Writes out each error of the windows from now on; once is enough for the run.</summary>
    Public Sub writeOut()
        If handled Then Exit Sub
        handled = True
        AddHandler Application.ThreadException, Sub(s, e) Console.WriteLine("Window error: " & e.Exception.Message)
    End Sub

End Module
