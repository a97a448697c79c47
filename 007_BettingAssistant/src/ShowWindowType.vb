''' <summary>
''' Show state passed to the user32 ShowWindow call (the SW_ values of the Windows API).
''' </summary>
Public Enum ShowWindowType As Integer
    Hide = 0
    ShowNormal = 1
    ShowMinimized = 2
    ShowMaximized = 3
    ShowNoActivate = 4
    Show = 5
    Minimize = 6
    ShowMinNoActive = 7
    ShowNA = 8
    Restore = 9
    ShowDefault = 10
    ForceMinimize = 11
End Enum
