Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports DiscUtils

Public Class Register
    ''' <summary>
    ''' Triple DES provider whose key and mode are set on form load; all license values here are
    ''' encrypted through the encryptor built from it.
    ''' </summary>
    Private des As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
    Private hashmd5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
    Private myKey As Integer = 1979
    ''' <summary>
    ''' Created in Register_Load, so btnRegister_Click relies on the form having loaded before it
    ''' runs.
    ''' </summary>
    Private encrypt As ICryptoTransform
    Private MyBD1Key As Integer = 20141017
    Dim License As New License

    Private Sub Register_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The integer is turned into a string and hashed with MD5, giving a 16-byte value that
        ' Triple DES accepts as a two-part key; the same number always yields the same key.
        des.Key = hashmd5.ComputeHash((New UnicodeEncoding).GetBytes(MyBD1Key))
        ' ECB encrypts each block on its own with no IV, so identical text always gives identical
        ' ciphertext, which is what lets a license be checked by encrypting again and comparing.
        des.Mode = CipherMode.ECB
        encrypt = des.CreateEncryptor()

        TxtLicense.Text = My.Settings.VersionPremiumLicense
        txtFullname.Text = My.Settings.LicenseCustomerFullname
        txtEmail.Text = My.Settings.LicenseCustomerEmail
        lblComputerId.Text = License.GetUniqueId

        ' Overwrites the value set a few lines above, so the box ends up showing the saved
        ' customer license.
        TxtLicense.Text = My.Settings.LicenseCustomerLicense
        lblLicense.Text = My.Settings.LicenseCustomerLicense
    End Sub

    Private Sub bnGetLicense_Click(sender As System.Object, e As System.EventArgs) Handles bnGetLicense.Click
        Try
            Dim myProcess As String = "IExplore.exe"
            ' Only the name is URL-encoded before going into the query; the computer id is read
            ' from the label filled on load.
            System.Diagnostics.Process.Start(myProcess, "http://www.elravex.example/l/?e=" & txtEmail.Text & "&v=" & My.Settings.Version & "&vp=" & My.Settings.VersionPremium & "&n=" & HttpUtility.UrlEncode(txtFullname.Text) & "&cid=" & lblComputerId.Text & "&p=MYBD")
        Catch ex As Exception
            MsgBox("You need to have Internet Explorer installed on your system, please install it in order for you to be able to get the license from here. Or contact elravex team in order for us to provide to you your license, in that case you need to send us the ComputerId")
        End Try
    End Sub

    Private Sub btnRegister_Click(sender As System.Object, e As System.EventArgs) Handles btnRegister.Click

        Dim MyEncode As Encoding = System.Text.Encoding.ASCII
        Dim str As Byte() = MyEncode.GetBytes(My.Settings.LicenseCustomerFullname & "#" & My.Settings.LicenseCustomerEmail & "#" & License.GetUniqueId & "#" & My.Settings.VersionPremium)
        Dim LicenseNowEncodedFirst As String = (Convert.ToBase64String(encrypt.TransformFinalBlock(str, 0, str.Length)))
        Dim LicenseNowEncoded As String = HttpUtility.UrlEncode(LicenseNowEncodedFirst)

        Dim LicenseNowDecoded As Boolean

        If TxtLicense.Text = "" Then
            LicenseNowDecoded = False
        Else

            ' Rebuilds the expected license from the typed name and email, this machine's id and
            ' the premium version, joined with "#"; changing any one part gives a different
            ' result.
            Dim str2 As Byte() = MyEncode.GetBytes(txtFullname.Text & "#" & txtEmail.Text & "#" & License.GetUniqueId & "#" & My.Settings.VersionPremium)
            Dim LicenseDecodedFirst As String = (Convert.ToBase64String(encrypt.TransformFinalBlock(str2, 0, str2.Length)))
            Dim LicenseDecoded As String = HttpUtility.UrlEncode(LicenseDecodedFirst)
            Dim LicenseDecodedFinal As String = HttpUtility.UrlDecode(LicenseDecoded)

            ' The typed text is compared with the plain Base64 string, so the license must be
            ' entered without URL encoding.
            If TxtLicense.Text <> LicenseDecodedFirst Then LicenseNowDecoded = False Else LicenseNowDecoded = True

            If LicenseNowDecoded = True Then

                ' Stays 1 if the web request throws, so when the server can't be reached,
                ' registration still goes ahead.
                Dim checklicense As Integer = 1

                Try
                    Dim client As New System.Net.WebClient
                    checklicense = client.DownloadString("http://www.elravex.example/licensing/cinec/?a=vlmybd&l=" & HttpUtility.UrlEncode(TxtLicense.Text) & "&cuid=" & License.GetUniqueId & "&p=mybd&va=" & My.Settings.VersionPremium & "&vn=" & My.Settings.Version & "&cn=" & txtFullname.Text & "&ce=" & txtEmail.Text)
                    Dim checklicenseError As Boolean = False

                Catch ex As Exception
                    Dim checklicenseError As Boolean = True
                End Try

                ' Only a server answer of 0 closes the form without saving the entered details.
                If checklicense = 0 Then
                    Close()
                Else
                    My.Settings.LicenseCustomerFullname = txtFullname.Text
                    My.Settings.LicenseCustomerEmail = txtEmail.Text
                    My.Settings.LicenseCustomerLicense = TxtLicense.Text
                    My.Settings.Save()
                    ' Disables the register control on the main form once the license has been
                    ' stored.
                    MainMyBD.lblRegister.Enabled = False
                    Close()
                End If
            End If
        End If

    End Sub

End Class
