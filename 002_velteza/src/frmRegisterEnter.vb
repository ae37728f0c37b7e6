Imports Microsoft.Win32
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text

Public Class frmRegisterEnter

    Dim _WasRegistrationCompleted As Boolean
    Dim _CloseAtEnd As Boolean

    ''' <summary>
    ''' Each character becomes three decimal digits: its code plus 13, wrapped at 256, then XORed
    ''' with its position. Example: "AB" gives 65+13=78 XOR 0=78 and 66+13=79 XOR 1=78, so the
    ''' result is "078078".
    ''' </summary>
    Public Function Encrypt(ByRef msg As String) As String

        Dim tempstring As String
        Dim returnString As String = ""

        Dim a, i, n As Int16

        n = Len(msg)

        For i = 0 To n - 1
            a = Asc(Mid(msg, i + 1, 1))
            a = (a + 13) Mod 256
            a = a Xor (i Mod 256)
            tempstring = CStr(a)
            If Len(tempstring) = 1 Then
                tempstring = "00" & tempstring
            End If
            If Len(tempstring) = 2 Then
                tempstring = "0" & tempstring
            End If

            returnString = returnString & tempstring

        Next

        Return returnString

    End Function

    ''' <summary>
    ''' Reverses Encrypt by first turning each 3-digit group back into a character and then undoing
    ''' the XOR and the shift. Groups that are not numeric are skipped.
    ''' </summary>
    Public Function Decrypt(ByRef msg As String) As String

        Dim returnString As String = ""
        Dim numericstring As String = ""

        Dim tempstring As String

        Dim a, i, n As Int16

        n = Len(msg)
        For i = 0 To n - 1 Step 3
            tempstring = Mid(msg, i + 1, 3)

            If (IsNumeric(tempstring) = True) Then
                a = CShort(tempstring)
                numericstring = numericstring & Chr(a)
            End If
        Next

        Decrypt = ""
        n = Len(numericstring)


        For i = 0 To n - 1

            a = Asc(Mid(numericstring, i + 1, 1))
            a = a Xor (i Mod 256)

            ' Adding 256 before taking Mod keeps the result non-negative when the unmasked code is
            ' below 13.
            a = (a + 256 - 13) Mod 256

            returnString = returnString & Chr(a)

        Next
        Decrypt = returnString

    End Function

    Private Sub frmRegisterEnter_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Both fields are filled from the stored values under Software\VelteZa, so a user who
        ' registered earlier sees the saved details.
        txtEmail.Text = TryGetRegistryString("Software\VelteZa", "email")
        txtRegistration.Text = TryGetRegistryString("Software\VelteZa", "registration")

    End Sub

    Private Sub cmdRegister_Click(sender As Object, e As EventArgs) Handles cmdRegister.Click

        Dim tempstring As String
        Dim encoded As String
        Dim goodstring As String
        ' A valid code is the Base64 SHA-1 of the trimmed email with "2.5" appended. Comparison is
        ' exact and case-sensitive after trimming the entered code.
        tempstring = txtEmail.Text.Trim + "2.5"

        encoded = HashText(tempstring)
        goodstring = txtRegistration.Text.Trim

        If (encoded = goodstring) Then
            MsgBox("Thanks for Registering")

            _WasRegistrationCompleted = True

            TryWriteRegistryString("Software\VelteZa", "email", txtEmail.Text.Trim)
            TryWriteRegistryString("Software\VelteZa", "registration", txtRegistration.Text.Trim)
            TryWriteRegistryString("Software\VelteZa", "registrationcomplete", "2.5")

            ' The same three values are also written under the Wow6432Node path, so both registry
            ' views hold them.
            TryWriteRegistryString("Software\Wow6432Node\VelteZa", "email", txtEmail.Text.Trim)
            TryWriteRegistryString("Software\Wow6432Node\VelteZa", "registration", txtRegistration.Text.Trim)
            TryWriteRegistryString("Software\Wow6432Node\VelteZa", "registrationcomplete", "2.5")

            ' The form is always hidden; it is closed only when the caller set CloseAtEnd, which
            ' lets a caller read WasRegistrationCompleted afterwards.
            Me.Hide()
            If (_CloseAtEnd = True) Then Me.Close()

        Else

            MsgBox("Registration Code does not match the Email Address")

        End If
        Exit Sub


    End Sub
    ''' <summary>
    ''' SHA-1 over the UTF-8 bytes gives 20 bytes, which Base64 turns into a 28-character string. A
    ''' CryptographicException yields an empty string instead.
    ''' </summary>
    Private Function HashText(ByVal Test As String) As String
        'This is what makes the message unrecoverable.
        Dim x() As Byte
        Dim sha1 As SHA1 = New SHA1CryptoServiceProvider
        Dim rng As RNGCryptoServiceProvider = New RNGCryptoServiceProvider

        Try
            x = sha1.ComputeHash(UTF8Encoding.UTF8.GetBytes(Test))
            Return Convert.ToBase64String(x)
        Catch ex As System.Security.Cryptography.CryptographicException
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Becomes True only after a matching code in cmdRegister_Click; nothing shown here resets it.
    ''' </summary>
    Public ReadOnly Property WasRegistrationCompleted As Boolean

        Get

            Return _WasRegistrationCompleted

        End Get
    End Property

    Public Property CloseAtEnd As Boolean

        Get
            Return _CloseAtEnd
        End Get
        Set(value As Boolean)
            _CloseAtEnd = value
        End Set

    End Property

    Private Sub cmdEmail_Click(sender As Object, e As EventArgs) Handles cmdEmail.Click

        Dim frmTemp As New frmRegisterEmail
        frmTemp.ShowDialog()
        frmTemp.Dispose()

    End Sub

    ''' <summary>
    ''' Cancel follows the same hide-then-maybe-close rule as a successful registration but leaves
    ''' WasRegistrationCompleted unchanged.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        Me.Hide()
        If (_CloseAtEnd = True) Then Me.Close()


    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub
End Class
