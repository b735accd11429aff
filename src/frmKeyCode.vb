' Collects the user's name, email and a three-part key code, and has a web service validate them.
' On success it sets the shared AppUnlocked flag that frmAbout reads, then stores the details with
' SaveSetting. Option Compare Text makes "=" on strings in this file case-insensitive.
Option Compare Text
Namespace Evolution
Public Class frmKeyCode

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub bEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEnter.Click
        ' Only empty names are rejected, so a name of spaces passes. Email is not checked.
        If tFname.Text = String.Empty Then
            MsgBox("Please Complete Field: First Name", MsgBoxStyle.Information, "Welbezo InteractiveRegistration Error")
            Exit Sub
        End If

        If tLName.Text = String.Empty Then
            MsgBox("Please Complete Field: Last Name", MsgBoxStyle.Information, "Welbezo Interactive Registration Error")
            Exit Sub
        End If

        Dim bCodeValid As Boolean

        Dim objReg As com.fenvolia.www.Service
        objReg = New com.fenvolia.www.Service()
        ' The key code is rebuilt as "part1-part2-part3", and the second argument joins the
        ' logged-in user name and the machine name with a space. Any exception from the call is
        ' not caught here.
        bCodeValid = objReg.registeruser(tCode1.Text & "-" & tCode2.Text & "-" & tCode3.Text, _
                                         My.User.Name & " " & My.Computer.Name, _
                                         tLName.Text, _
                                         tFname.Text)
        If bCodeValid = True Then
            AppUnlocked = True
            SaveSetting("WelbezoInteractive", "Authentication", "FName", tFname.Text)
            SaveSetting("WelbezoInteractive", "Authentication", "LName", tLName.Text)
            SaveSetting("WelbezoInteractive", "Authentication", "Email", tEmail.Text)
            SaveSetting("WelbezoInteractive", "Authentication", "KeyCode", tCode1.Text & "-" & tCode2.Text & "-" & tCode3.Text)
            MsgBox("You have successfully registered and unlocked this product.", MsgBoxStyle.Information, "Evolution Converter Unlocker")
            Me.Close()
        Else
            MsgBox("Your registration details are incorrect or these details have previously been used to register " & _
                   "this copy of Welbezo Interactive MS Access Converter. Please re-enter your details or contact " & _
                   "techsupport@WelbezoInteractive.com.", MsgBoxStyle.Information, "Registration Failure")
            ' Clears only the email and code boxes and puts focus on the first code box, so the
            ' names can be resubmitted without retyping.
            tEmail.Clear()
            tCode1.Clear()
            tCode2.Clear()
            tCode3.Clear()
            tCode1.Select()
        End If
    End Sub

    Private Sub tLName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tLName.TextChanged

    End Sub


End Class
End Namespace
