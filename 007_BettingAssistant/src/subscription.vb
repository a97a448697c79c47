' Shows the user's subscription state and offers a way to subscribe in a browser. On load it
' builds a customer number from the exchange API's client id and passes it to
' MainForm.checkRegistration. It then reads shared status values to choose the message and whether
' the subscribe button is shown. Both buttons set shouldClose before closing the form.
Imports JSON
Public Class Subscription
    ''' <summary>
    ''' Public so the code that opened the form can read it afterwards; only the two button handlers
    ''' set it.
    ''' </summary>
    Public shouldClose As Boolean
    Dim vendorClientId As String
    Private Sub Subscription_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            setWindowTitleDarkMode(Me.Handle)
            ' Setting TopMost and then clearing it brings the window to the front without keeping
            ' it above other windows.
            Me.TopMost = True
            Me.TopMost = False

            Dim exchAPI As New exchAPI
            vendorClientId = "GRUSSBA" + exchAPI.getVendorClientId

            ' Runs before the status checks below, which read shared values rather than a return
            ' value.
            MainForm.checkRegistration(vendorClientId, False)
            CustomerNumber.Text = "Customer Number: " + vendorClientId
            ' A daysLeft of -1 selects the cannot-fetch message; any other value picks the text by
            ' registration state.
            If daysLeft <> -1 Then
                If registered = False Then
                    Button2.Visible = False
                    Label1.Text = "You are not currently registered. Before you can subscribe you must register. Please click on the button below."
                Else
                    Button2.Visible = True
                    Dim Text1 As String = "Your current subscription expires in " & daysLeft & " days." + vbLf
                    If historicalDataSubExpired Then
                        Text1 += "Your Market Replay subscription is not active." + vbLf
                    Else
                        Text1 += "Your Market Replay subscription expires in " & historicalSubDaysLeft & " days." + vbLf + vbLf
                    End If
                    Text1 += "If you want to continue to use the program after this time then you need to subscribe (Click on the subscribe button). You can choose to have payments taken automatically each month or make a one off payment."
                    Label1.Text = Text1

                End If
            Else
                Button2.Visible = False
                Label1.Text = "Cannot fetch subscription information. Please click OK and try again. If you continue to have difficulties then please send an email to admin@vendor.example"
            End If
            ' Checked after the daysLeft branch, so an expired subscription replaces that label
            ' and button state. For example, registered with subexpired True shows the subscribe
            ' button and the expired text.
            If subexpired Then
                If registered = True Then
                    Button2.Visible = True
                    Label1.Text = "Your subscription has expired. If you want to continue to use the program then please click the subscribe button to subscribe. You can choose to have payments taken automatically each month or make a one off payment."
                Else
                    Button2.Visible = False

                    Label1.Text = "Your subscription has expired and you are not registered. If you want to continue to use the program then please click the button below to register. After you have registered then please re-open this program and you will be provided with a subscribe button when you attempt to login."

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        shouldClose = True
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            ' If() turns a Nothing client id, as when loading failed before it was set, into an
            ' empty string; EscapeDataString percent-encodes it for the query string.
            System.Diagnostics.Process.Start("https://www.vendor.example/subscribe.asp?username=" + Uri.EscapeDataString(If(vendorClientId, "")))
            shouldClose = True
            Me.Close()
        Catch ex As Exception
            ' Reached when Process.Start throws; the form still closes with shouldClose set.
            MsgBox("You do not appear to have a default web browser." + vbLf + "Please visit https://www.vendor.example/subscribe.asp to pay your subscription.", MsgBoxStyle.SystemModal)
            shouldClose = True
            Me.Close()
        End Try

    End Sub
End Class
