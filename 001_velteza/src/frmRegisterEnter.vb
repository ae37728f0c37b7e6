''' <summary>
''' Registration form that accepts a code only if it equals the Base64 SHA-1 hash of the trimmed
''' email followed by "2.5". On success it records the email, code and a completion marker under
''' both registry paths. Callers read WasRegistrationCompleted afterwards, and CloseAtEnd decides
''' whether the form is only hidden or also closed. Encrypt and Decrypt form a separate reversible
''' text encoding, and Decrypt undoes Encrypt.
''' </summary>
Public Class frmRegisterEnter

    ''' <summary>
    ''' Each character becomes three decimal digits: its code plus 13, wrapped mod 256, then XORed
    ''' with its position. For "A" at index 0: 65+13=78, 78 Xor 0=78, giving "078".
    ''' </summary>
    Public Function Encrypt(ByRef msg As String) As String
        Dim retVal As String = ""
        Dim length As Short = Len(msg)
        Dim i As Short = 0
        Dim cipherNo As Short

        While i <= length - 1

            cipherNo = Asc(Mid(msg, i + 1, 1))
            cipherNo = (cipherNo + 13) Mod 256
            cipherNo = cipherNo Xor ((i) Mod 256)
            ' The implicit conversion writes the Short as decimal text without padding, so the two
            ' checks below pad it to three digits, such as 5 to "005" and 42 to "042".
            Dim cipher As String = cipherNo
            If Len(cipher) = 1 Then cipher = "00" & cipher
            If Len(cipher) = 2 Then cipher = "0" & cipher
            retVal = retVal & cipher
            i = i + 1
        End While

        Return retVal
    End Function
    ''' <summary>
    ''' First pass reads fixed three-character groups back into characters and drops any non-numeric
    ''' group. Second pass undoes the XOR and then subtracts 13. For "078": Chr(78), 78 Xor 0=78,
    ''' (78+256-13) Mod 256=65, giving "A".
    ''' </summary>
    Public Function Decrypt(ByRef msg As String) As String
        Dim retVal As String
        Dim length As Short = Len(msg)
        Dim i As Short = 0
        Dim cipherNo As Short
        Dim cipher As String
        Dim fullnum As String = ""

        While i <= length - 1
            cipher = Mid(msg, i + 1, 3)
            If IsNumeric(cipher) Then
                cipherNo = cipher
                fullnum = fullnum + Chr(cipherNo)
            End If
            i = i + 3
        End While

        retVal = ""

        length = Len(fullnum)

        i = 0
        While i <= length - 1
            Dim c As Short = Asc(Mid(fullnum, i + 1, 1))
            c = c Xor ((i) Mod 256)
            ' Adding 256 before subtracting keeps the value non-negative before the Mod.
            c = ((c + 256) - 13) Mod 256
            retVal = retVal + Chr(c)
            i = i + 1
        End While
        Decrypt = retVal
        Return retVal
    End Function

    ''' <summary>
    ''' Pre-fills both fields with any values saved by an earlier successful registration.
    ''' </summary>
    Private Sub frmRegisterEnter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtEmail.Text = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "email")
        txtRegistration.Text = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "registration")

    End Sub

    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click

        Dim Test As String
        Dim EncryptedText As String
        Dim EncryptedRegistration As String

        'Now test to see if registration is OK

        Test = Me.txtEmail.Text.Trim & "2.5"
        ' Trimming the email before hashing makes leading or trailing spaces irrelevant to the
        ' match.
        EncryptedText = HashText(Test)
        EncryptedRegistration = Me.txtRegistration.Text.Trim

        If EncryptedText = EncryptedRegistration Then
            MsgBox("Thanks for Registering")
            _WasRegistrationCompleted = True
            RegistryFunctions.TryWriteRegistryString("Software\VelteZa", "email", Me.txtEmail.Text.Trim)
            RegistryFunctions.TryWriteRegistryString("Software\VelteZa", "registration", Me.txtRegistration.Text.Trim)
            ' The same three values are also written under the Wow6432Node path.
            RegistryFunctions.TryWriteRegistryString("Software\VelteZa", "registrationcomplete", "2.5")

            RegistryFunctions.TryWriteRegistryString("Software\Wow6432Node\VelteZa", "email", Me.txtEmail.Text.Trim)
            RegistryFunctions.TryWriteRegistryString("Software\Wow6432Node\VelteZa", "registration", Me.txtRegistration.Text.Trim)
            RegistryFunctions.TryWriteRegistryString("Software\Wow6432Node\VelteZa", "registrationcomplete", "2.5")

            ' Hiding rather than closing leaves the instance alive, so WasRegistrationCompleted
            ' can still be read unless CloseAtEnd is set.
            Me.Hide()
            If _CloseAtEnd = True Then Me.Close()

        Else
            MsgBox("Registration Code does not match the Email Address")

        End If

    End Sub

    ''' <summary>
    ''' Hashes the UTF-8 bytes and returns them as Base64, which is the form the entered code must
    ''' match. A CryptographicException yields an empty string.
    ''' </summary>
    Private Function HashText(ByVal Test As String) As String

        ' The hash routine is SHA1 (160-bit).

        Try

            Dim SHA160HashProvider As New _
                System.Security.Cryptography.SHA1CryptoServiceProvider

            Dim RNGCSP As New _
                System.Security.Cryptography.RNGCryptoServiceProvider

            Dim Hash160() As Byte = _
                SHA160HashProvider.ComputeHash( _
                System.Text.Encoding.UTF8.GetBytes(Test))


            Return Convert.ToBase64String(Hash160)

        Catch Exc As Security.Cryptography.CryptographicException

            Return ""

        End Try

    End Function

    Private _WasRegistrationCompleted As Boolean

    Private _CloseAtEnd As Boolean

    Public ReadOnly Property WasRegistrationCompleted() As Boolean
        Get
            Return _WasRegistrationCompleted
        End Get
    End Property

    Public Property CloseAtEnd() As Boolean
        Get
            Return _CloseAtEnd
        End Get
        Set(ByVal value As Boolean)
            _CloseAtEnd = value
        End Set
    End Property

    Private Sub cmdEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmail.Click

        Dim frm As New frmRegisterEmail
        frm.ShowDialog()
        ' Disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the same hide-then-optionally-close sequence as a successful registration, leaving
    ''' WasRegistrationCompleted unchanged.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        If _CloseAtEnd = True Then Me.Close()

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

End Class
