''' <summary>
''' Builds and checks registration codes, and encodes trial dates, with one scheme. A payload and
''' the MD5 of payload plus key are rotated by a random byte, prefixed with that byte, XOR-masked
''' and Base64-encoded. enc_shfit_rnd and enc produce this form; the shared dec reverses it and
''' checks the digest, and ValidateRegistrationCode and date_dec then read fields from the payload.
''' MakeRegistrationCode validates each new code before returning it, so the encoder and decoder
''' must agree on lengths, offsets, keys and masks.
''' </summary>
Public Class Registration
    Private Const REGISTRATION_CODE_HEADER As String = "wrap_printer"
    Private Const CRYPT_KEY As String = "CRYPT_KEY_PLACEHOLDER"
    Private Const CRYPT_MASK As Byte = &H75
    ''' <summary>
    ''' 1 shift byte + 12 header + 8 ticks + 4 num + 4 random + 16 MD5 = 45 decoded bytes.
    ''' </summary>
    Private Const REGISTRATION_CODE_LENGTH As Integer = 45
    Private Const MD5_LENGTH As Integer = 16
    ''' <summary>
    ''' Ticks follow the 12-byte header, and num follows the 8 ticks bytes at 12 + 8 = 20.
    ''' </summary>
    Private Const OFFSET_TICKS As Integer = 12
    Private Const OFFSET_NUM As Integer = 12 + 8
    ''' <summary>
    ''' 1 shift byte + 8 ticks bytes + 16 MD5 = 25.
    ''' </summary>
    Private Const DATE_ENC_LENGTH As Integer = 25
    Private Const DATE_ENC_KEY As String = "DATE_ENC_KEY_PLACEHOLDER"
    Private Const DATE_ENC_MASK As Byte = &HDF

    ''' <summary>
    ''' Returns the enum member's name for use in messages; values outside the enum give ?.
    ''' </summary>
    Public Shared Function ResultToString(ByVal result As ValidationResult) As String
        Select Case result
            Case ValidationResult.Valid
                Return "Valid"
            Case ValidationResult.InvalidBase64
                Return "InvalidBase64"
            Case ValidationResult.LengthNotMatch
                Return "LengthNotMatch"
            Case ValidationResult.DigestNotMatch
                Return "DigestNotMatch"
            Case ValidationResult.InvalidHeader
                Return "InvalidHeader"
            Case Else
                Return "?"
        End Select
    End Function
    Public Shared Function MakeRegistrationCode(ByVal ticks As Int64, ByVal num As Integer) As String
        Dim code As String
        Dim data As Byte()
        Dim header() As Byte
        Dim crypt_key() As Byte
        Dim ticks_b() As Byte
        Dim num_b() As Byte
        Dim rnd_b() As Byte
        Dim rnd As System.Security.Cryptography.RNGCryptoServiceProvider
        ' The header is 12 ASCII characters, so its UTF-8 bytes are also 12 long. The offsets and
        ' the header check rely on this.
        header = System.Text.Encoding.UTF8.GetBytes(REGISTRATION_CODE_HEADER)
        ticks_b = BitConverter.GetBytes(ticks)
        rnd_b = New Byte(3) {}
        rnd = New System.Security.Cryptography.RNGCryptoServiceProvider
        num_b = BitConverter.GetBytes(num)
        ' Four random bytes make codes for the same ticks and num differ from each other.
        rnd.GetBytes(rnd_b)
        ' The payload is header, ticks, num, random: 28 bytes in that order, matching OFFSET_TICKS
        ' and OFFSET_NUM.
        data = ArrayUtils.ConcatBytes(header, ticks_b)
        data = ArrayUtils.ConcatBytes(data, num_b)
        data = ArrayUtils.ConcatBytes(data, rnd_b)
        crypt_key = System.Text.Encoding.UTF8.GetBytes(Registration.CRYPT_KEY)
        code = enc_shfit_rnd(data, crypt_key, CRYPT_MASK)

        Dim validated As ValidationResult
        ' Round-trips the new code through the validator, so a code that would not validate is
        ' never returned; it throws instead.
        validated = ValidateRegistrationCode(code)
        If validated <> ValidationResult.Valid Then
            Throw New Exception("invalid key is made: " + code + vbCrLf + ResultToString(validated))
        End If
        Return code
    End Function
    ''' <summary>
    ''' The outputs are set only when the result is Valid; callers that omit them get just the
    ''' result. Ticks and num are read with BitConverter in the machine's byte order, as
    ''' MakeRegistrationCode wrote them.
    ''' </summary>
    Public Shared Function ValidateRegistrationCode(ByVal code As String, Optional ByRef oTicks As Int64 = Nothing, Optional ByRef oNum As Integer = Nothing, Optional ByRef oShift As Byte = Nothing) As ValidationResult
        Dim decoded As Byte()
        Dim validated As ValidationResult
        Dim shift As Byte
        decoded = Nothing
        validated = dec(code, REGISTRATION_CODE_LENGTH, CRYPT_KEY, CRYPT_MASK, decoded, shift)
        If validated <> ValidationResult.Valid Then
            Return validated
        End If
        Dim header() As Byte
        header = ArrayUtils.LeftByte(decoded, REGISTRATION_CODE_HEADER.Length)
        If Not ArrayUtils.EqualBytes(System.Text.Encoding.UTF8.GetBytes(REGISTRATION_CODE_HEADER), header) Then
            Return ValidationResult.InvalidHeader
        End If
        oTicks = BitConverter.ToInt64(decoded, OFFSET_TICKS)
        oNum = BitConverter.ToInt32(decoded, OFFSET_NUM)
        oShift = shift

        Return ValidationResult.Valid
    End Function
    Private Shared Function dec(ByVal cryped_txt As String, ByVal expect_length As Integer, ByVal key As String, ByVal mask As Byte, ByRef oData() As Byte, Optional ByRef oShift As Byte = 0) As ValidationResult
        Dim b64d As Byte()
        Dim data_with_sign As Byte()
        Dim shift_encrypted As Byte()
        Dim shift As Byte
        Dim md5 As Byte()
        Dim datavar As Byte()
        Dim dataextkey As Byte()
        Dim calclatedmd5 As Byte()

        Try
            ' Checks run in order: Base64, then length, then digest. The length check returns
            ' before any indexing, so the code below always works on expect_length bytes.
            b64d = System.Convert.FromBase64String(cryped_txt)
            If b64d.Length <> expect_length Then
                Return ValidationResult.LengthNotMatch
            End If
        Catch ex As Exception
            Return ValidationResult.InvalidBase64
        End Try
        ' XOR with the same mask undoes the mask applied by enc.
        shift_encrypted = ArrayUtils.ByteXor(b64d, mask)

        shift = shift_encrypted(0)
        'シフトを外す
        datavar = ArrayUtils.RightByte(shift_encrypted, shift_encrypted.Length - 1)
        ' Rotating right by the stored shift undoes enc's left rotation. Both reduce shift modulo
        ' the same length: 44 for codes and 24 for dates.
        datavar = ArrayUtils.ByteRotateRight(datavar, shift)
        'md5を分離する
        md5 = ArrayUtils.RightByte(datavar, MD5_LENGTH)
        'データ
        data_with_sign = ArrayUtils.LeftByte(datavar, datavar.Length - MD5_LENGTH)

        '1-c パスワード結合
        Dim provider As System.Security.Cryptography.MD5CryptoServiceProvider
        provider = New System.Security.Cryptography.MD5CryptoServiceProvider
        dataextkey = System.Text.Encoding.UTF8.GetBytes(key)
        ' The key is appended only for hashing and is not part of the encoded bytes.
        datavar = ArrayUtils.ConcatBytes(data_with_sign, dataextkey)
        '1-d MD5ハッシュ作成
        calclatedmd5 = provider.ComputeHash(datavar)
        'MD5比較
        If Not ArrayUtils.EqualBytes(md5, calclatedmd5) Then
            Return ValidationResult.DigestNotMatch
        End If
        ' oData receives a copy, and only after the digest matches.
        ReDim oData(data_with_sign.Length - 1)
        Array.Copy(data_with_sign, oData, data_with_sign.Length)
        oShift = shift
        Return ValidationResult.Valid
    End Function
    ''' <summary>
    ''' Picks one random shift byte, 0 to 255, and encodes with it; the rotation reduces it modulo
    ''' the array length.
    ''' </summary>
    Private Shared Function enc_shfit_rnd(ByVal data As Byte(), ByVal key As Byte(), ByVal mask As Byte) As String
        Dim rand() As Byte
        Dim rnd As System.Security.Cryptography.RNGCryptoServiceProvider
        rand = New Byte(0) {}
        rnd = New System.Security.Cryptography.RNGCryptoServiceProvider
        rnd.GetBytes(rand)
        Return enc(data, key, rand(0), mask)
    End Function
    Private Shared Function enc(ByVal data As Byte(), ByVal key As Byte(), ByVal shift As Byte, ByVal mask As Byte) As String
        Dim md5datakey As Byte()
        Dim md5 As Byte()
        Dim shifted_md5datakey As Byte()
        Dim shift_b(0) As Byte
        Dim datavar As Byte()
        Dim crypt As Byte()
        Dim provider As System.Security.Cryptography.MD5CryptoServiceProvider
        provider = New System.Security.Cryptography.MD5CryptoServiceProvider
        ' The MD5 covers data plus key, but only the data and the MD5 are kept: 28 + 16 = 44 bytes
        ' for a code.
        datavar = ArrayUtils.ConcatBytes(data, key)
        md5 = provider.ComputeHash(datavar)
        md5datakey = ArrayUtils.ConcatBytes(data, md5)
        shifted_md5datakey = ArrayUtils.ByteRotateLeft(md5datakey, shift)

        ' The shift byte goes first and is not rotated, so dec can read it right after unmasking.
        shift_b(0) = shift
        datavar = shift_b
        datavar = ArrayUtils.ConcatBytes(datavar, shifted_md5datakey)

        ' Every byte, the shift included, is XORed with mask before Base64; 45 bytes give 60
        ' characters.
        crypt = ArrayUtils.ByteXor(datavar, mask)
        Return System.Convert.ToBase64String(crypt)
    End Function
    Private Function dec(ByVal enc_data As String, ByVal key As Byte(), ByRef data As Byte(), ByVal mask As Byte, Optional ByRef oShift As Byte = 0) As Boolean
        Dim enc_data_d As Byte()
        enc_data_d = System.Convert.FromBase64String(enc_data)
        Dim datavar2 As Byte()
        datavar2 = ArrayUtils.ByteXor(enc_data_d, mask)

        Dim shift_encrypted As Byte()
        shift_encrypted = datavar2
        Dim shift As Byte
        shift = datavar2(0)
        shift_encrypted = ArrayUtils.RightByte(shift_encrypted, shift_encrypted.Length - 1)
        shift_encrypted = ArrayUtils.ByteRotateRight(shift_encrypted, shift)

        If shift_encrypted.Length < MD5_LENGTH Then
            Return False
        End If
        'md5を分離する
        Dim md5 As Byte()
        md5 = ArrayUtils.RightByte(shift_encrypted, MD5_LENGTH)
        'データ
        Dim data_with_sign As Byte()
        Dim datavar1 As Byte()
        data_with_sign = ArrayUtils.LeftByte(shift_encrypted, shift_encrypted.Length - MD5_LENGTH)

        '1-c パスワード結合
        Dim provider As System.Security.Cryptography.MD5CryptoServiceProvider
        provider = New System.Security.Cryptography.MD5CryptoServiceProvider

        datavar1 = ArrayUtils.ConcatBytes(data_with_sign, key)

        '1-d MD5ハッシュ作成
        Dim md5_2 As Byte()
        md5_2 = provider.ComputeHash(datavar1)

        If Not ArrayUtils.EqualBytes(md5, md5_2) Then
            Return False
        End If
        ReDim data(data_with_sign.Length - 1)
        Array.Copy(data_with_sign, data, data_with_sign.Length)
        oShift = shift
        Return True
    End Function
    Friend Shared Function date_enc(ByVal d As Date) As String
        Dim databytes As Byte()
        ' Only the 8 ticks bytes are encoded, so the date's Kind is not kept.
        databytes = BitConverter.GetBytes(d.Ticks)
        Return enc_shfit_rnd(databytes, System.Text.Encoding.UTF8.GetBytes(DATE_ENC_KEY), DATE_ENC_MASK)
    End Function
    ''' <summary>
    ''' Reads back a date_enc result. False when it does not decode with the date key and mask.
    ''' </summary>
    Friend Shared Function date_dec(ByVal enc_date As String, ByRef oDate As Date) As Boolean
        Dim data As Byte() = Nothing
        ' Decoding with DATE_ENC_LENGTH rejects registration codes and any other text of the wrong
        ' length.
        If dec(enc_date, DATE_ENC_LENGTH, DATE_ENC_KEY, DATE_ENC_MASK, data) <> ValidationResult.Valid Then
            Return False
        End If
        oDate = New Date(BitConverter.ToInt64(data, 0))
        Return True
    End Function
    ''' <summary>
    ''' Valid means both dec and ValidateRegistrationCode passed; each other value names the first
    ''' check that failed.
    ''' </summary>
    Public Enum ValidationResult
        Valid
        InvalidBase64
        LengthNotMatch
        DigestNotMatch
        InvalidHeader
    End Enum


End Class
