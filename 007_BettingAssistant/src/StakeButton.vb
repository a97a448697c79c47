' A label that shows a stake-button bitmap from the executable's embedded resources: a back image
' for stakeType 0 and a lay image for 1.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.Application

Public Class StakeButton
    Inherits Label
    Sub New(ByVal stakeType As Byte)

        Dim theStream As Stream = Nothing
        Dim gridAssembly As Assembly = Reflection.Assembly.LoadFrom(Application.ExecutablePath)
        ' Any other stakeType leaves theStream as Nothing.
        Select Case stakeType
            Case 0
                theStream = gridAssembly.GetManifestResourceStream(appNameSpace + ".BackStakeButton" + ".bmp")
            Case 1
                theStream = gridAssembly.GetManifestResourceStream(appNameSpace + ".LayStakeButton" + ".bmp")
        End Select

        Me.Image = Drawing.Image.FromStream(theStream)
        ' White pixels become transparent, so the label's background shows through them.
        CType(Me.Image, Bitmap).MakeTransparent(Drawing.Color.White)

    End Sub
End Class
