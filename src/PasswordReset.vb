Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms

''' <summary>
''' Generates a random password that meets length and character-class minimums read from system
''' parameters, shows it to the user, and returns an MD5 hash of it while keeping the plain text in
''' NewPassword.
''' </summary>
Public Class PasswordReset
    Dim strtest As String = "System.StateAbbrev"

    ''' <summary>
    ''' The length bounds and class minimums below are cached per instance: each is read from system
    ''' parameters only while it is still zero.
    ''' </summary>
    Private _minLength As Integer
    Private _maxLength As Integer

    Private _upperCharsLength As Integer
    Private _lowerCharsLength As Integer
    Private _numCharsLength As Integer
    Private _specialCharsLength As Integer
    Private _systemParamService As SystemParameterController.Interface.Services.ISystemParameterService
    Private _password As String

    ''' <summary>
    ''' One shared generator serves every instance, so NextSecureNumber locks it around each use.
    ''' </summary>
    Private Shared ReadOnly _rng As New RNGCryptoServiceProvider

    ''' <summary>
    ''' Uses the passed service rather than the field of the same name, which the parameter hides;
    ''' keeps generating until a candidate passes ValidatePassword, then returns the hash string.
    ''' </summary>
    Public Function pwdReset(ByVal _systemParamService As SystemParameterController.Interface.Services.ISystemParameterService)
        Dim wk_SystemParameter As SystemParameterController.Interface.BusinessEntities.cSystemParameter


        Dim wk_passwd As String
        Dim wk_passwdlength As Integer
        Dim wk_IsValid As Boolean
        Dim wk_ReturnPasswd As String = Nothing

        ' One parameter supplies both bounds, with PairMin as the minimum length and PairMax as
        ' the maximum.
        wk_SystemParameter = _systemParamService.GetSystemParameter("System.PasswordNumberofCharacters")

        ' A missing parameter or missing pair value leaves the bound at zero; with both bounds at
        ' zero only an empty candidate can be drawn.
        If _minLength = 0 Then
            If (Not wk_SystemParameter Is Nothing) AndAlso (wk_SystemParameter.PairMin.HasValue = True) Then
                _minLength = Convert.ToInt32(wk_SystemParameter.PairMin.Value)
            Else
                _minLength = 0
            End If
        End If
        If _maxLength = 0 Then
            If (Not wk_SystemParameter Is Nothing) AndAlso (wk_SystemParameter.PairMax.HasValue = True) Then
                _maxLength = Convert.ToInt32(wk_SystemParameter.PairMax.Value)
            Else
                _maxLength = 0
            End If
        End If

        ' Each class minimum stays at zero, meaning no requirement, when its parameter or its
        ' integer value is absent.
        If _upperCharsLength = 0 Then
            wk_SystemParameter = _systemParamService.GetSystemParameter("System.PasswordMinimumNumberofUpperCharacters")
            If (Not wk_SystemParameter Is Nothing) AndAlso (wk_SystemParameter.IntegerValue.HasValue = True) Then
                _upperCharsLength = CInt(wk_SystemParameter.IntegerValue)
            End If
        End If
        If _lowerCharsLength = 0 Then
            wk_SystemParameter = _systemParamService.GetSystemParameter("System.PasswordMinimumNumberofLowerCharacters")
            If (Not wk_SystemParameter Is Nothing) AndAlso (wk_SystemParameter.IntegerValue.HasValue = True) Then
                _lowerCharsLength = CInt(wk_SystemParameter.IntegerValue)
            End If
        End If
        If _numCharsLength = 0 Then
            wk_SystemParameter = _systemParamService.GetSystemParameter("System.PasswordMinimumNumberofNumericCharacters")
            If (Not wk_SystemParameter Is Nothing) AndAlso (wk_SystemParameter.IntegerValue.HasValue = True) Then
                _numCharsLength = CInt(wk_SystemParameter.IntegerValue)
            End If
        End If
        If _specialCharsLength = 0 Then
            wk_SystemParameter = _systemParamService.GetSystemParameter("System.PasswordMinimumNumberofSpecialCharacters")
            If (Not wk_SystemParameter Is Nothing) AndAlso (wk_SystemParameter.IntegerValue.HasValue = True) Then
                _specialCharsLength = CInt(wk_SystemParameter.IntegerValue)
            End If
        End If

        wk_IsValid = False
        While wk_IsValid = False
            ' Generate a random number of characters to base the password on, again at each
            ' try, as a length below the minimum counts can never pass.
            wk_passwdlength = NextSecureNumber(_minLength, _maxLength + 1)
            ' Example: bounds 8 and 12 give NextSecureNumber(8, 13), which yields a length from 8
            ' to 12 inclusive.
            wk_passwd = GeneratePassword(wk_passwdlength)
            wk_IsValid = ValidatePassword(wk_passwd)
            If wk_IsValid = True Then

                ' The password is encoded as UTF-16 bytes before hashing, so the digest depends on
                ' that encoding choice.
                Dim crypto As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
                Dim encoder As UnicodeEncoding = New UnicodeEncoding()
                Dim textBytes() As Byte = encoder.GetBytes(wk_passwd)
                Dim hash() As Byte = crypto.ComputeHash(textBytes)
                Dim wk_encoding As Encoding = Encoding.ASCII
                ' The 16 hash bytes are turned into text by ASCII decoding, so any consumer that
                ' compares against the returned value must build its own value the same way.
                Dim wk_strHash As String = wk_encoding.GetString(hash)
                ' The plain text is shown once in a modal box, which blocks until the user
                ' dismisses it.
                MessageBox.Show("The new password is " & wk_passwd & vbNewLine & vbNewLine & "Please write down the password.", "Reset Password", MessageBoxButtons.OK, MessageBoxIcon.Information)
                wk_ReturnPasswd = wk_strHash
                ' Only the plain text is kept on the instance; the returned value is the hashed
                ' string.
                NewPassword = wk_passwd

            End If
        End While

        Return wk_ReturnPasswd
    End Function
    'This function will a generate a random password
    'The function will pass in the number of characters 
    Private Function GeneratePassword(ByVal noOfChars) As String
        Dim password As String = String.Empty
        Dim isValid As Boolean
        Dim value As Integer
        Dim counter As Integer
        Dim counterValue As Integer
        ' Character codes in this list are rejected and redrawn, so the password never contains
        ' them.
        Dim dontUseChar() As Integer = {34, 38, 39, 40, 41, 44, 46, 47, 58, 59, 60, 62, 91, 92, 93, 94, 95, 96}
        For counter = 0 To noOfChars - 1
            isValid = True
            Do
                isValid = True

                ' Draws a code from 33 to 122, the printable range that starts just after space;
                ' Chr then turns the code into its character.
                value = NextSecureNumber(33, 123)
                counterValue = 0
                ' A linear scan that stops at the first match; any match sets isValid to False and
                ' the Do loop draws again.
                While isValid And counterValue < dontUseChar.GetLength(0)
                    isValid = Not (value = dontUseChar(counterValue))
                    counterValue += 1
                End While
                'Generate another random number if unacceptable
            Loop While isValid = False
            password &= Chr(value)
        Next counter
        Return password
    End Function
    'Returns a cryptographically strong random number from minValue up to, but not including, maxValue
    Private Shared Function NextSecureNumber(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        ' An empty or reversed range returns minValue instead of reaching a modulo by zero below.
        If maxValue <= minValue Then Return minValue
        Dim buffer(3) As Byte
        ' Locked because the generator is shared across instances and threads.
        SyncLock _rng
            _rng.GetBytes(buffer)
        End SyncLock
        ' Four random bytes form a UInt32 that is reduced modulo the range width; for (33, 123)
        ' the width is 90, giving 33 to 122.
        Return minValue + CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(maxValue - minValue))
    End Function
    'This function will validate a given password.
    Private Function ValidatePassword(ByVal password As String) As Boolean
        Dim wk_RtnValue As Boolean = True
        Dim upperCase As Integer = 0
        Dim lowerCase As Integer = 0
        Dim numeric As Integer = 0
        Dim special As Integer = 0
        Dim asciiValue As Integer
        Dim counter As Integer

        ' Make sure that the supplied password is within the min and max length
        If password.Trim.Length >= _minLength And password.Trim.Length <= _maxLength Then
            ' Indexes the untrimmed string up to the trimmed length; generated passwords hold no
            ' spaces, so both lengths match.
            For counter = 0 To password.Trim.Length - 1
                'convert the chararacter into a Ascii values
                asciiValue = Convert.ToInt32(password.Chars(counter))
                'Determine what type of character it is

                If (asciiValue >= 65 And asciiValue <= 90) Then upperCase += 1
                If (asciiValue >= 97 And asciiValue <= 122) Then lowerCase += 1
                If (asciiValue >= 48 And asciiValue <= 57) Then numeric += 1
                ' Special means any character that is not an ASCII letter or digit, so "Ab3#"
                ' counts one character in each class.
                If Not ((asciiValue >= 48 And asciiValue <= 57) Or (asciiValue >= 97 And asciiValue <= 122) Or (asciiValue >= 65 And asciiValue <= 90)) Then special += 1
            Next counter

            ' Make sure that the generated password contains the minimum
            ' acceptable values for each type of character
            If upperCase < _upperCharsLength Then wk_RtnValue = False
            ' Any single class below its minimum fails the whole password; a minimum of zero
            ' always passes.
            If lowerCase < _lowerCharsLength Then wk_RtnValue = False
            If numeric < _numCharsLength Then wk_RtnValue = False
            If special < _specialCharsLength Then wk_RtnValue = False
        Else
            ' A length outside the bounds fails without counting any characters.
            wk_RtnValue = False
        End If

        ' If we met all of the reqs above, the generated password is valid
        Return wk_RtnValue
    End Function

    ''' <summary>
    ''' Holds the plain text of the last accepted password, set by pwdReset when it returns the
    ''' hash.
    ''' </summary>
    Public Property NewPassword() As String
        Get
            Return _password
        End Get
        Set(ByVal value As String)
            _password = value
        End Set
    End Property
End Class
