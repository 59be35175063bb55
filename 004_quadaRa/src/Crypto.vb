''' <summary>
''' Encrypts and decrypts strings, files and streams with a symmetric algorithm chosen from DES,
''' TripleDES, RC2 or Rijndael, deriving both key and IV from a text passphrase. Each operation has
''' a parameterized wrapper that copies its arguments into the instance's properties and then calls
''' a parameterless method that reads those properties, so a caller can also set the properties
''' first and call the parameterless form. The parameterless methods build a read-mode CryptoStream
''' through Encrypting or Decrypting, which call CreateKeyAndIV, and pull data through it into a
''' string, file or memory stream. With Verify on, they then run the reverse operation on a fresh
''' instance. Failures are not thrown to the caller: they raise evError, store the message in
''' ErrorMsg and leave Success False, while evMessage reports progress and a final 100 percent
''' message.
''' </summary>
Public Class Crypto
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' The numeric values take part in no calculation; only which member is chosen drives the
    ''' Select Case blocks in SelectedProvider and CryptoServiceProvider.
    ''' </summary>
    Public Enum CryptoSymmetricProviderEnum
        DES = 0
        TripleDES = 1
        RC2 = 2
        Rijndael = 3
    End Enum
    ''' <summary>
    ''' Supplies the fixed drop-down list of provider names for a designer property grid; because
    ''' GetStandardValuesExclusive returns True, only these four strings can be chosen there, and
    ''' each one matches a Case in the CryptoServiceProvider setter.
    ''' </summary>
    Public Class SelectedProviderConverter
        Inherits System.ComponentModel.TypeConverter
        ''' <summary>
        ''' Shared, so every converter instance hands out the same collection.
        ''' </summary>
        Private Shared defaults() As String = {"DES", "RC2", "Rijndael", "TripleDES"}
        Private Shared defaultsymprov As New System.ComponentModel.TypeConverter.StandardValuesCollection(defaults)

        Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return defaultsymprov
        End Function

        Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

#Region " Declarations and NEW"
    ''' <summary>
    ''' Carries the exception caught by any operation to evError handlers; the same exception's
    ''' message is also copied into ErrorMsg.
    ''' </summary>
    Public Class CryptoErrorEventArgs
        Inherits System.EventArgs
        Private mError As Exception
        Public ReadOnly Property Err() As Exception
            Get
                Return mError
            End Get
        End Property
        Public Sub New(ByVal err As Exception)
            mError = err
        End Sub
    End Class

    ''' <summary>
    ''' Progress payload for evMessage: WriteToStream sends Finished=False with 0 to 100, and
    ''' RaiseFinishedMessage sends Finished=True with 100 at the end of every public operation.
    ''' </summary>
    Public Class CryptoMsgEventArgs
        Inherits System.EventArgs
        Private mFinished As Boolean = False
        Private mPercentComplete As Short = 0
        Public ReadOnly Property Finished() As Boolean
            Get
                Return mFinished
            End Get
        End Property
        Public ReadOnly Property PercentComplete() As Short
            Get
                Return mPercentComplete
            End Get
        End Property
        Public Sub New(ByVal Finished As Boolean, ByVal PercentComplete As Short)
            mFinished = Finished
            mPercentComplete = PercentComplete
        End Sub
    End Class

    ''' <summary>
    ''' Starts as Rijndael to match the defaults of mSelectedProvider and mCryptoserviceprovider.
    ''' The SelectedProvider setter replaces it with a new instance on each assignment, and
    ''' CreateKeyAndIV sets its KeySize, Key and IV before every encrypt or decrypt.
    ''' </summary>
    Private CryptoService As System.Security.Cryptography.SymmetricAlgorithm = New System.Security.Cryptography.RijndaelManaged
    ''' <summary>
    ''' Holds only the latest caught error message; the operations do not clear it, so read it
    ''' together with Success or evError rather than on its own.
    ''' </summary>
    Private mErrorMsg As String
    Public Event evError As CryptoErrorEventHandler
    Public Event evMessage As CryptoMsgEventHandler
    ''' <summary>
    ''' Overridable so a subclass can react to errors before or instead of raising the event; every
    ''' catch block in the class goes through here.
    ''' </summary>
    Protected Overridable Sub OnError(ByVal e As CryptoErrorEventArgs)
        RaiseEvent evError(Me, e)
    End Sub
    Protected Overridable Sub OnMessage(ByVal e As CryptoMsgEventArgs)
        RaiseEvent evMessage(Me, e)
    End Sub
    Private mCryptoserviceprovider As String = "Rijndael"

    ''' <summary>
    ''' String view of SelectedProvider for the designer; the enum is the single source of truth,
    ''' and this property only translates to and from it.
    ''' </summary>
    Public Property CryptoServiceProvider() As String

        Get
            ' The getter rebuilds the string from the enum on each read, so any unrecognized value
            ' stored by the setter is replaced on the next read. Example: setting "AES" leaves
            ' SelectedProvider unchanged, and reading back gives the current provider's name, such
            ' as "Rijndael".
            Select Case SelectedProvider
                Case CryptoSymmetricProviderEnum.Rijndael
                    mCryptoserviceprovider = "Rijndael"
                Case CryptoSymmetricProviderEnum.DES
                    mCryptoserviceprovider = "DES"
                Case CryptoSymmetricProviderEnum.RC2
                    mCryptoserviceprovider = "RC2"
                Case CryptoSymmetricProviderEnum.TripleDES
                    mCryptoserviceprovider = "TripleDES"
            End Select
            Return mCryptoserviceprovider
        End Get


        Set(ByVal Value As String)
            ' An unmatched string falls through every Case, so no provider switch happens.
            mCryptoserviceprovider = Value
            Select Case mCryptoserviceprovider
                Case "Rijndael"
                    SelectedProvider = CryptoSymmetricProviderEnum.Rijndael
                Case "TripleDES"
                    SelectedProvider = CryptoSymmetricProviderEnum.TripleDES
                Case "DES"
                    SelectedProvider = CryptoSymmetricProviderEnum.DES
                Case "RC2"
                    SelectedProvider = CryptoSymmetricProviderEnum.RC2
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Kept in step with CryptoService because it changes only through the SelectedProvider setter,
    ''' which also swaps the algorithm object.
    ''' </summary>
    Private mSelectedProvider As CryptoSymmetricProviderEnum = CryptoSymmetricProviderEnum.Rijndael
    Private mFilenameIn As String
    Private mFilenameOut As String
    Private mKey As String
    Private mBase64 As Boolean = False
    Private mVerify As Boolean = False
    Private mSuccess As Boolean = False
    Private mSource As String
    Private mEncryptedString As String
    Private mDecryptedString As String
    ''' <summary>
    ''' Set either by the StreamIn property or by the methods that open FilenameIn. The file-based
    ''' methods close it in their Finally blocks, while EncryptStreamToFile leaves a caller-supplied
    ''' stream open.
    ''' </summary>
    Private mStreamIn As System.IO.Stream
    ''' <summary>
    ''' Holds the last output: a FileStream that the file methods close after writing, or a
    ''' MemoryStream that DecryptFileToStream leaves open for the caller to read.
    ''' </summary>
    Private mStreamOut As System.IO.Stream

    ''' <summary>
    ''' Write-only input for EncryptStreamToFile; the stream must support Length, and for
    ''' verification also Seek, because CompareStreams rewinds it.
    ''' </summary>
    Public WriteOnly Property StreamIn() As System.IO.Stream
        Set(ByVal Value As System.IO.Stream)
            mStreamIn = Value
        End Set
    End Property
    Public ReadOnly Property StreamOut() As System.IO.Stream
        Get
            Return mStreamOut
        End Get
    End Property

    ''' <summary>
    ''' Result of EncryptStringToString; that call resets it to Nothing at the start, so it stays
    ''' Nothing if encryption fails.
    ''' </summary>
    Public ReadOnly Property EncryptedString() As String
        Get
            Return mEncryptedString
        End Get
    End Property

    Public ReadOnly Property DecryptedString() As String
        Get
            Return mDecryptedString
        End Get
    End Property

    ''' <summary>
    ''' Input text for the string methods: plaintext for encryption and ciphertext for decryption;
    ''' DecryptFileToString fills it from the file.
    ''' </summary>
    Public Property Source() As String
        Get
            Return mSource
        End Get
        Set(ByVal Value As String)
            mSource = Value
        End Set
    End Property

    Public Property FilenameIn() As String
        Get
            Return mFilenameIn
        End Get
        Set(ByVal Value As String)
            mFilenameIn = Value
        End Set
    End Property

    Public Property FilenameOut() As String
        Get
            Return mFilenameOut
        End Get
        Set(ByVal Value As String)
            mFilenameOut = Value
        End Set
    End Property

    ''' <summary>
    ''' A passphrase, not raw key bytes; CreateKeyAndIV pads or trims it to a legal key length for
    ''' the selected algorithm.
    ''' </summary>
    Public Property Key() As String
        Get
            Return mKey
        End Get
        Set(ByVal Value As String)
            mKey = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, the ciphertext is Base64 text: Encrypting appends a ToBase64Transform after the
    ''' cipher, and Decrypting puts a FromBase64Transform before it. Both ends must use the same
    ''' setting.
    ''' </summary>
    Public Property Base64() As Boolean
        Get
            Return mBase64
        End Get
        Set(ByVal Value As Boolean)
            mBase64 = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, each operation runs the reverse operation on a new Crypto instance with
    ''' Verify=False, which keeps the round trip from recursing.
    ''' </summary>
    Public Property Verify() As Boolean
        Get
            Return mVerify
        End Get
        Set(ByVal Value As Boolean)
            mVerify = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the verification step sets this to True. Every operation first resets it to False, so
    ''' with Verify off it stays False even when the operation worked.
    ''' </summary>
    Public Property Success() As Boolean
        Get
            Return mSuccess
        End Get
        Set(ByVal Value As Boolean)
            mSuccess = Value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment creates a fresh algorithm object, even when the same provider is assigned
    ''' again, so no key or IV carries over from a previous call.
    ''' </summary>
    Public Property SelectedProvider() As CryptoSymmetricProviderEnum
        Get
            Return mSelectedProvider
        End Get
        Set(ByVal Value As CryptoSymmetricProviderEnum)
            mSelectedProvider = Value
            Select Case mSelectedProvider
                Case CryptoSymmetricProviderEnum.TripleDES
                    CryptoService = New System.Security.Cryptography.TripleDESCryptoServiceProvider
                Case CryptoSymmetricProviderEnum.RC2
                    CryptoService = New System.Security.Cryptography.RC2CryptoServiceProvider
                Case CryptoSymmetricProviderEnum.Rijndael
                    CryptoService = New System.Security.Cryptography.RijndaelManaged
                Case CryptoSymmetricProviderEnum.DES
                    CryptoService = New System.Security.Cryptography.DESCryptoServiceProvider
            End Select
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return mErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Registers with the designer container so it is disposed together with the form that owns it.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        container.Add(Me)
        InitializeComponent()
    End Sub
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#Region " Components "
    Private components As System.ComponentModel.Container
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Each public operation calls this from its Finally block, so the message arrives even after a
    ''' failure. Nested calls, such as DecryptFileToString calling DecryptStringToString, send it
    ''' more than once.
    ''' </summary>
    Private Sub RaiseFinishedMessage()   'call only as last step! presets Finished=True
        Dim e As CryptoMsgEventArgs = New CryptoMsgEventArgs(True, 100)
        OnMessage(e)
    End Sub

    ''' <summary>
    ''' Turns the Key string into key bytes and an IV for CryptoService, and rethrows on failure
    ''' after reporting. Sizes come from the first LegalKeySizes entry, converted from bits to
    ''' characters. Example with Rijndael (128 to 256 bits, step 64): a 17-character key climbs from
    ''' 16 to 24 in the loop, is padded with spaces to 24 characters, and KeySize becomes 192.
    ''' </summary>
    Private Sub CreateKeyAndIV()
        Dim keystr As String = Key
        Dim keybyt() As Byte = Nothing
        Dim ivbyt() As Byte = Nothing
        Try
            Dim minletters As Integer = CType(CryptoService.LegalKeySizes(0).MinSize / 8, Integer)
            Dim maxletters As Integer = CType(CryptoService.LegalKeySizes(0).MaxSize / 8, Integer)
            Dim skipsize As Integer = CType(CryptoService.LegalKeySizes(0).SkipSize / 8, Integer)
            'find the correct keysize, pad or truncate the key if neccesary
            If keystr.Length < minletters Then
                ' Short keys are padded with spaces up to the minimum. Example: RC2 allows 40 to
                ' 128 bits, so "abc" becomes "abc  " and KeySize is 40.
                keystr = keystr.PadRight(minletters)
                CryptoService.KeySize = minletters * 8
            ElseIf keystr.Length > maxletters Then        'NOT (>=)! we want to pad to max, if length=max then there will be no padding anyway
                ' Keeps the first maxletters-1 characters and adds one space. Example: a
                ' 40-character key with Rijndael (max 32) becomes its first 31 characters plus a
                ' space, with KeySize 256.
                keystr = keystr.Substring(0, maxletters - 1).PadRight(maxletters)
                CryptoService.KeySize = maxletters * 8
            Else
                ' Rounds the length up to the next legal step above the minimum. For DES (64 bits,
                ' step 0), this branch is reached only when the key is exactly 8 characters, so
                ' the loop does not run.
                While keystr.Length > minletters
                    minletters += skipsize
                End While
                keystr = keystr.PadRight(minletters)
                CryptoService.KeySize = minletters * 8
            End If
            ' The same passphrase must yield the same bytes here on both the encrypting and the
            ' decrypting side, because the key and IV are both taken from these bytes.
            keybyt = System.Text.Encoding.Default.GetBytes(keystr)
            'create the IV
            Dim b As Integer
            ' DES, TripleDES and RC2 use a 64-bit block, so their IV is 8 bytes; Rijndael here
            ' uses 16.
            Dim j As Integer = 8  'keep in mind that des takes 8 bytes ivs
            Dim keybyt2() As Byte = Nothing

            ' The IV is the leading bytes of the key material, so it is fixed for a given key and
            ' provider. That fixed IV is what lets the verification steps compare freshly
            ' re-encrypted output with the original ciphertext byte for byte.
            Select Case SelectedProvider
                Case CryptoSymmetricProviderEnum.Rijndael
                    'rijndael has the same size key and IV
                    j = 16
                    keybyt2 = keybyt
                Case Else
                    j = 8
                    ' Only an RC2 key shorter than 8 characters has fewer bytes than the 8-byte
                    ' IV, and the padded copy supplies the extra bytes without changing the real
                    ' key. Example: "abc" gives the key "abc  " (5 bytes) but takes its IV bytes
                    ' from "abc     ".
                    If CryptoService.KeySize / 8 < j Then 'if keysize < j padding is neccesary
                        keybyt2 = System.Text.Encoding.Default.GetBytes(keystr.PadRight(j))
                    Else
                        keybyt2 = keybyt
                    End If
            End Select

            ' ReDim with upper bound j-1 gives exactly j bytes.
            ReDim ivbyt(j - 1)
            For b = 0 To j - 1
                ivbyt(b) = keybyt2(b)
            Next
            ' Key is assigned after KeySize was set above, so its length must match that size.
            CryptoService.Key = keybyt
            CryptoService.IV = ivbyt

        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
            ' Without the key the provider's own random key would be used, which nothing can undo.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Pumps a read-mode CryptoStream into the output in 1024-byte chunks and raises a progress
    ''' message after each chunk. totlen is the input length, so percent compares output bytes with
    ''' input bytes and is capped at 100. Example: with totlen 4096, 2048 bytes written give 50.
    ''' When totlen is 0, percent stays 0. Errors go to evError and are not rethrown, so the caller
    ''' goes on to Flush and Close.
    ''' </summary>
    Private Sub WriteToStream(ByRef cs As System.Security.Cryptography.CryptoStream, ByRef streamout As System.IO.Stream, ByVal totlen As [Decimal])
        quadaRa.Functions.Msg.ProgMsg("WriteToStream not tested", MsgBoxStyle.OkOnly)
        Try
            Dim bw As Integer
            Dim percent As Short = 0
            Dim MyReadBuffer(1024) As Byte
            Dim totbw As [Decimal] = 0
            Do
                ' Lets the UI thread process pending messages so that progress handlers can
                ' repaint during long reads.
                Application.DoEvents()
                ' A read of 0 ends the loop after one last empty write and progress message;
                ' reaching the end of the CryptoStream also runs the final transform block.
                bw = cs.Read(MyReadBuffer, 0, 1024)
                totbw += bw
                streamout.Write(MyReadBuffer, 0, bw)
                If totlen > 0 Then percent = CType(100 * totbw / totlen, Short)
                If percent > 100 Then percent = 100
                Dim ev As CryptoMsgEventArgs = New CryptoMsgEventArgs(False, percent)
                OnMessage(ev)
            Loop While bw > 0
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
    End Sub

    ''' <summary>
    ''' Builds the read-mode chain input, then encryptor, then optional Base64 encoder, so reading
    ''' from the returned stream yields ciphertext. A key error rethrown by CreateKeyAndIV is caught
    ''' here, reported and turned into Nothing, which then makes the caller's reader fail inside the
    ''' caller's own Try.
    ''' </summary>
    Private Function Encrypting(ByVal StreamIn As System.IO.Stream) As System.Security.Cryptography.CryptoStream

        Dim cs As System.Security.Cryptography.CryptoStream

        Try
            Dim cs2 As System.Security.Cryptography.CryptoStream
            CreateKeyAndIV()
            Dim enc As System.Security.Cryptography.ICryptoTransform = CryptoService.CreateEncryptor()
            ' On encryption, Base64 must be the outer transform so the encryptor's raw bytes
            ' become text.
            If Base64 Then
                cs2 = New System.Security.Cryptography.CryptoStream(StreamIn, enc, System.Security.Cryptography.CryptoStreamMode.Read)
                cs = New System.Security.Cryptography.CryptoStream(cs2, New System.Security.Cryptography.ToBase64Transform(), System.Security.Cryptography.CryptoStreamMode.Read)
            Else
                cs = New System.Security.Cryptography.CryptoStream(StreamIn, enc, System.Security.Cryptography.CryptoStreamMode.Read)
            End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
            Return Nothing
        End Try
        Return cs
    End Function

    ''' <summary>
    ''' Mirror of Encrypting: input, then optional Base64 decoder, then decryptor, so Base64 text
    ''' becomes raw ciphertext before the decryptor sees it. Key and IV come from the same
    ''' derivation, so decryption needs the same Key, Base64 and SelectedProvider values that were
    ''' used for encryption.
    ''' </summary>
    Private Function Decrypting(ByVal StreamIn As System.IO.Stream) As System.Security.Cryptography.CryptoStream

        Dim cs As System.Security.Cryptography.CryptoStream

        Try
            Dim cs2 As System.Security.Cryptography.CryptoStream
            CreateKeyAndIV()
            Dim enc As System.Security.Cryptography.ICryptoTransform = CryptoService.CreateDecryptor()
            If Base64 Then
                cs2 = New System.Security.Cryptography.CryptoStream(StreamIn, New System.Security.Cryptography.FromBase64Transform(), System.Security.Cryptography.CryptoStreamMode.Read)
                cs = New System.Security.Cryptography.CryptoStream(cs2, enc, System.Security.Cryptography.CryptoStreamMode.Read)
            Else
                cs = New System.Security.Cryptography.CryptoStream(StreamIn, enc, System.Security.Cryptography.CryptoStreamMode.Read)
            End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
            Return Nothing
        End Try
        Return cs
    End Function

    ''' <summary>
    ''' Rewinds both streams and compares them in 1024-byte chunks up to the longer length,
    ''' returning False at the first chunk whose byte counts or buffer contents differ. Both streams
    ''' must be seekable and support Length.
    ''' </summary>
    Private Function CompareStreams(ByVal streamold As System.IO.Stream, ByVal streamnew As System.IO.Stream) As Boolean
        Try
            Dim BufferSize As Integer = 1024
            Dim bytes1read As Integer = 0
            Dim bytes2read As Integer = 0
            Dim totread As Integer = 0
            ' Using the longer length means a stream that ends early gives a shorter read, and so
            ' a byte-count mismatch.
            Dim totlen As Integer = Math.Max(streamold.Length, streamnew.Length)
            Dim i As Integer = 0

            Dim bytes1() As Byte = New Byte(BufferSize) {}
            Dim bytes2() As Byte = New Byte(BufferSize) {}
            Dim reader1 As System.IO.BinaryReader = New System.IO.BinaryReader(streamold)
            Dim reader2 As System.IO.BinaryReader = New System.IO.BinaryReader(streamnew)

            reader1.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            reader2.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)

            ' totread counts only the first stream's bytes; the loop ends once it reaches totlen.
            While totread < totlen
                bytes1read = reader1.Read(bytes1, 0, BufferSize)
                bytes2read = reader2.Read(bytes2, 0, BufferSize)
                totread += bytes1read

                If bytes1read <> bytes2read Then
                    Return False
                End If
                For i = 0 To BufferSize - 1
                    If bytes1(i) <> bytes2(i) Then
                        Return False
                    End If
                Next
            End While
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Opens both files read-only and delegates to CompareStreams. The Finally closes them, and its
    ''' empty Catch absorbs the error when a stream is Nothing because opening it failed.
    ''' </summary>
    Private Function CompareFiles(ByVal FilenameOld As String, ByVal FilenameNew As String) As Boolean
        quadaRa.Functions.Msg.ProgMsg("CompareFiles not tested", MsgBoxStyle.OkOnly)
        Dim sOldStream As System.IO.FileStream = Nothing
        Dim sNewStream As System.IO.FileStream = Nothing
        Try
            sOldStream = New System.IO.FileStream(FilenameOld, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sNewStream = New System.IO.FileStream(FilenameNew, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Return CompareStreams(sOldStream, sNewStream)
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
            Return False
        Finally
            Try
                sOldStream.Close()
                sNewStream.Close()
            Catch : End Try
        End Try
        Return True

    End Function

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Convenience form: copies the arguments into the properties, runs the parameterless
    ''' EncryptStringToString and returns EncryptedString. On failure the inner method reports the
    ''' error and EncryptedString stays Nothing, so that is what comes back.
    ''' </summary>
    Public Function EncryptStringToString(ByVal StringIn As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum) As String
        Try
            Me.Source = StringIn
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            EncryptStringToString()
            Return EncryptedString
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reads Source as Encoding.Default bytes, encrypts them through Encrypting, and reads the
    ''' whole ciphertext back as a string with the same encoding. RaiseFinishedMessage runs in the
    ''' Finally, so listeners get Finished=True even after an error.
    ''' </summary>
    Public Sub EncryptStringToString()
        Try
            ' Cleared first so a failed call cannot leave the previous result looking current.
            mEncryptedString = Nothing
            Success = False
            'convert Source (must be set by user before call)
            Dim bsource() As Byte = System.Text.Encoding.Default.GetBytes(Source)
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bsource, 0, bsource.Length)
            Dim cs As System.Security.Cryptography.CryptoStream = Encrypting(ms)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(cs, System.Text.Encoding.Default)
            ' ReadToEnd drains the CryptoStream to its end, which also emits the final padded
            ' block.
            mEncryptedString = sr.ReadToEnd()
            If Verify Then
                ' Verification uses a separate instance so this instance's properties and results
                ' are not overwritten.
                Dim dc As New Crypto()
                ' Round trip: decrypt the new ciphertext with the same settings and require exact
                ' equality with the original text.
                If dc.DecryptStringToString(EncryptedString, Key, Base64, False, SelectedProvider).Equals(Source) Then
                    Success = True
                End If
            End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            RaiseFinishedMessage()
        End Try
    End Sub

    Public Function DecryptStringToString(ByVal EncryptedStringIn As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum) As String
        Try
            Me.Source = EncryptedStringIn
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            DecryptStringToString()
            Return DecryptedString
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Decodes Source as Encoding.Default bytes, which are Base64 text when Base64 is True,
    ''' decrypts them and reads the plaintext with the same encoding into DecryptedString.
    ''' </summary>
    Public Sub DecryptStringToString()
        Try
            mDecryptedString = Nothing
            Success = False
            'convert Source (must be set by user before call)
            Dim bsource() As Byte = System.Text.Encoding.Default.GetBytes(Source)

            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bsource, 0, bsource.Length)

            Dim cs As System.Security.Cryptography.CryptoStream = Decrypting(ms)

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(cs, System.Text.Encoding.Default)
            mDecryptedString = sr.ReadToEnd()

            If Verify Then
                Dim dc As New Crypto()
                ' Checks by re-encrypting the recovered text and comparing it with the ciphertext
                ' in Source. This works because CreateKeyAndIV derives the same IV for the same
                ' key, so identical plaintext gives identical ciphertext.
                If dc.EncryptStringToString(DecryptedString, Key, Base64, False, SelectedProvider).Equals(Source) Then
                    Success = True
                End If
            End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            RaiseFinishedMessage()
        End Try
    End Sub

    ''' <summary>
    ''' Wrapper: copies the arguments into the properties, including FilenameOut, then runs the
    ''' parameterless EncryptStringToFile.
    ''' </summary>
    Public Sub EncryptStringToFile(ByVal StringIn As String, ByVal FilenameOut As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum)

        quadaRa.Functions.Msg.ProgMsg("EncryptStringToFile not tested", MsgBoxStyle.OkOnly)
        Try
            Me.Source = StringIn
            Me.FilenameOut = FilenameOut
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            EncryptStringToFile()
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try

    End Sub

    ''' <summary>
    ''' Encrypts Source into FilenameOut and, with Verify on, decrypts the file back to a string to
    ''' compare with Source.
    ''' </summary>
    Public Sub EncryptStringToFile()

        quadaRa.Functions.Msg.ProgMsg("EncryptStringToFile not tested", MsgBoxStyle.OkOnly)
        Try
            Success = False
            'convert Source (must be set by user before call)
            Dim bsource() As Byte = System.Text.Encoding.Default.GetBytes(Source)
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bsource, 0, bsource.Length)
            Dim cs As System.Security.Cryptography.CryptoStream = Encrypting(ms)

            ' OpenOrCreate keeps an existing file's bytes, so the truncation that follows is
            ' needed; without it, a shorter output would leave old bytes at the end.
            mStreamOut = New System.IO.FileStream(FilenameOut, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write) 'open/create
            mStreamOut.SetLength(0) 'cut existing
            ' Progress is measured against the plaintext byte count.
            WriteToStream(cs, mStreamOut, bsource.Length)
            StreamOut.Flush()
            Try
                ' The file is closed before verification because the checking instance opens it
                ' again for reading.
                StreamOut.Close()
            Catch : End Try
                If Verify Then
                    Dim dc As New Crypto()
                    If dc.DecryptFileToString(FilenameOut, Key, Base64, False, SelectedProvider).Equals(Source) Then
                        Success = True
                    End If
                End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            ' Closes the output again for the error path; a second Close on the FileStream has no
            ' further effect.
            RaiseFinishedMessage()
            Try
                StreamOut.Close()
            Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Wrapper: sets FilenameIn and the other options, runs DecryptFileToString and returns
    ''' DecryptedString.
    ''' </summary>
    Public Function DecryptFileToString(ByVal FilenameIn As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum) As String

        quadaRa.Functions.Msg.ProgMsg("DecryptFileToString not tested", MsgBoxStyle.OkOnly)
        Try
            Me.FilenameIn = FilenameIn
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            DecryptFileToString()
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
        Return DecryptedString
    End Function

    ''' <summary>
    ''' Reads the whole file as text into Source and hands it to DecryptStringToString, so the file
    ''' is expected to hold what EncryptStringToFile wrote. DecryptStringToString raises its own
    ''' Finished message, so listeners see Finished=True twice.
    ''' </summary>
    Public Sub DecryptFileToString()

        quadaRa.Functions.Msg.ProgMsg("DecryptFileToString not tested", MsgBoxStyle.OkOnly)
        Try
            Success = False
            ' Assigned through the StreamIn property, which stores it in mStreamIn; the Finally
            ' closes it.
            StreamIn = New System.IO.FileStream(FilenameIn, System.IO.FileMode.Open, System.IO.FileAccess.Read) 'open
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(mStreamIn, System.Text.Encoding.Default)
            'convert Source (must be set by user before call)
            Source = sr.ReadToEnd()
            DecryptStringToString()
            If Verify Then
                ' Verification re-encrypts the recovered text into a temporary file and compares
                ' that file byte for byte with the input file. GetTempFileName creates the file,
                ' and it is deleted afterwards; a delete error is only reported.
                Dim tmpfilename As String = System.IO.Path.GetTempFileName()
                Dim dc As New Crypto()
                dc.EncryptStringToFile(DecryptedString, tmpfilename, Key, Base64, False, SelectedProvider)
                Success = CompareFiles(tmpfilename, FilenameIn)
                Try
                    System.IO.File.Delete(tmpfilename)
                Catch es As Exception
                    Dim err As New CryptoErrorEventArgs(es)
                    OnError(err)
                    mErrorMsg = es.Message
                End Try
            End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            RaiseFinishedMessage()
            Try
                mStreamIn.Close()
            Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Wrapper for EncryptFileToFile: copies the arguments into the properties and runs the
    ''' parameterless method.
    ''' </summary>
    Public Sub EncryptFileToFile(ByVal FilenameIn As String, ByVal FilenameOut As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum)

        quadaRa.Functions.Msg.ProgMsg("EncryptFileToFile not tested", MsgBoxStyle.OkOnly)
        Try
            Me.FilenameIn = FilenameIn
            Me.FilenameOut = FilenameOut
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            EncryptFileToFile()
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try

    End Sub

    ''' <summary>
    ''' Streams FilenameIn through the encryptor into FilenameOut without loading the whole file
    ''' into memory; progress is measured against the input file length.
    ''' </summary>
    Public Sub EncryptFileToFile()

        quadaRa.Functions.Msg.ProgMsg("EncryptFileToFile not tested", MsgBoxStyle.OkOnly)
        Try
            Success = False
            mStreamIn = New System.IO.FileStream(FilenameIn, System.IO.FileMode.Open, System.IO.FileAccess.Read) 'open
            Dim cs As System.Security.Cryptography.CryptoStream = Encrypting(mStreamIn)
            mStreamOut = New System.IO.FileStream(FilenameOut, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write) 'open/create
            mStreamOut.SetLength(0) 'cut existing

            WriteToStream(cs, mStreamOut, mStreamIn.Length)
            mStreamOut.Flush()
            ' Both files are closed before verification, which reopens FilenameOut and FilenameIn.
            Try
                mStreamOut.Close()
                mStreamIn.Close()
            Catch : End Try
                ' Verification decrypts the new file into a temporary file and compares it with
                ' the original input.
                If Verify Then
                    Dim tmpfilename As String = System.IO.Path.GetTempFileName()
                    Dim dc As New Crypto()
                    dc.DecryptFileToFile(FilenameOut, tmpfilename, Key, Base64, False, SelectedProvider)
                    Success = CompareFiles(tmpfilename, FilenameIn)
                    Try
                        System.IO.File.Delete(tmpfilename)
                    Catch es As Exception
                        Dim err As New CryptoErrorEventArgs(es)
                        OnError(err)
                        mErrorMsg = es.Message
                    End Try
                End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            RaiseFinishedMessage()
            Try
                mStreamIn.Close()
                mStreamOut.Close()
            Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Wrapper for DecryptFileToFile: copies the arguments into the properties and runs the
    ''' parameterless method.
    ''' </summary>
    Public Sub DecryptFileToFile(ByVal FilenameIn As String, ByVal FilenameOut As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum)

        quadaRa.Functions.Msg.ProgMsg("DecryptFileToFile not tested", MsgBoxStyle.OkOnly)
        Try
            Me.FilenameIn = FilenameIn
            Me.FilenameOut = FilenameOut
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            DecryptFileToFile()
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of EncryptFileToFile: FilenameIn must hold ciphertext made with the same Key, Base64
    ''' and provider.
    ''' </summary>
    Public Sub DecryptFileToFile()

        quadaRa.Functions.Msg.ProgMsg("DecryptFileToFile not tested", MsgBoxStyle.OkOnly)
        Dim tmpfilename As String = Nothing

        Try
            Success = False
            mStreamIn = New System.IO.FileStream(FilenameIn, System.IO.FileMode.Open, System.IO.FileAccess.Read) 'open
            Dim cs As System.Security.Cryptography.CryptoStream = Decrypting(mStreamIn)

            mStreamOut = New System.IO.FileStream(FilenameOut, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write) 'open/create
            mStreamOut.SetLength(0) 'cut existing
            WriteToStream(cs, mStreamOut, mStreamIn.Length)
            StreamOut.Flush()
            Try
                mStreamOut.Close()
                mStreamIn.Close()
            Catch : End Try
                If Verify Then
                    tmpfilename = System.IO.Path.GetTempFileName()
                    Dim dc As New Crypto()
                    ' Re-encrypting the decrypted output must reproduce the input ciphertext
                    ' exactly, which relies on the IV derived from the key.
                    dc.EncryptFileToFile(FilenameOut, tmpfilename, Key, Base64, False, SelectedProvider)
                    Success = CompareFiles(tmpfilename, FilenameIn)
                    Try
                        System.IO.File.Delete(tmpfilename)
                    Catch es As Exception
                        Dim err As New CryptoErrorEventArgs(es)
                        OnError(err)
                        mErrorMsg = es.Message
                    End Try
                End If

        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            RaiseFinishedMessage()
            Try
                mStreamIn.Close()
                mStreamOut.Close()
            Catch
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Wrapper: the caller's stream is stored in StreamIn, and this class does not close it.
    ''' </summary>
    Public Sub EncryptStreamToFile(ByVal StreamIn As System.IO.Stream, ByVal FilenameOut As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum)
        quadaRa.Functions.Msg.ProgMsg("EncryptStreamToFile not tested", MsgBoxStyle.OkOnly)
        Try
            Me.StreamIn = StreamIn
            Me.FilenameOut = FilenameOut
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            EncryptStreamToFile()
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
    End Sub

    ''' <summary>
    ''' Encrypts from the current position of mStreamIn into FilenameOut; progress uses
    ''' mStreamIn.Length, the full stream length, even when the position is not 0.
    ''' </summary>
    Public Sub EncryptStreamToFile()
        quadaRa.Functions.Msg.ProgMsg("EncryptStreamToFile not tested", MsgBoxStyle.OkOnly)

        Try
            Success = False
            Dim cs As System.Security.Cryptography.CryptoStream = Encrypting(mStreamIn)
            mStreamOut = New System.IO.FileStream(FilenameOut, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write) 'open/create
            mStreamOut.SetLength(0) 'cut existing
            WriteToStream(cs, StreamOut, mStreamIn.Length)
            mStreamOut.Flush()
            Try
                mStreamOut.Close()
            Catch : End Try
                If Verify Then
                    Dim dc As New Crypto()
                    ' Verification decrypts the file into the checking instance's MemoryStream,
                    ' and CompareStreams rewinds both that stream and mStreamIn before comparing.
                    dc.DecryptFileToStream(FilenameOut, Key, Base64, False, SelectedProvider)
                    Success = CompareStreams(dc.StreamOut, mStreamIn)
                End If
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            ' Only the output file is closed here, because mStreamIn belongs to the caller.
            RaiseFinishedMessage()
            Try
                StreamOut.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Wrapper for DecryptFileToStream; read the result from StreamOut afterwards.
    ''' </summary>
    Public Sub DecryptFileToStream(ByVal FilenameIn As String, ByVal Key As String, ByVal Base64 As Boolean, ByVal Verify As Boolean, ByVal SelectedProvider As CryptoSymmetricProviderEnum)
        quadaRa.Functions.Msg.ProgMsg("DecryptFileToStream not tested", MsgBoxStyle.OkOnly)
        Try
            Me.FilenameIn = FilenameIn
            Me.Key = Key
            Me.Base64 = Base64
            Me.Verify = Verify
            Me.SelectedProvider = SelectedProvider
            DecryptFileToStream()
        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        End Try
    End Sub

    ''' <summary>
    ''' Decrypts FilenameIn into a new MemoryStream exposed as StreamOut and left open for the
    ''' caller.
    ''' </summary>
    Public Sub DecryptFileToStream()
        quadaRa.Functions.Msg.ProgMsg("DecryptFileToStream not tested", MsgBoxStyle.OkOnly)
        Try
            Success = False
            StreamIn = New System.IO.FileStream(FilenameIn, System.IO.FileMode.Open, System.IO.FileAccess.Read) 'open
            ' After writing, the position of this stream is at its end; set Position to 0 before
            ' reading StreamOut.
            mStreamOut = New System.IO.MemoryStream()
            Dim cs As System.Security.Cryptography.CryptoStream = Decrypting(mStreamIn)
            WriteToStream(cs, mStreamOut, mStreamIn.Length)
            mStreamOut.Flush()

            If Verify Then
                Dim tmpfilename As String = System.IO.Path.GetTempFileName()
                ' Rewound so the checking instance encrypts from the first decrypted byte.
                mStreamOut.Position = 0
                Dim dc As New Crypto()
                dc.EncryptStreamToFile(mStreamOut, tmpfilename, Key, Base64, False, SelectedProvider)
                ' Compares the original ciphertext file with the re-encrypted temporary file.
                Success = CompareFiles(FilenameIn, tmpfilename)
                Try
                    System.IO.File.Delete(tmpfilename)
                Catch es As Exception
                    Dim err As New CryptoErrorEventArgs(es)
                    OnError(err)
                    mErrorMsg = es.Message
                End Try
            End If

        Catch e As Exception
            Dim err As New CryptoErrorEventArgs(e)
            OnError(err)
            mErrorMsg = e.Message
        Finally
            RaiseFinishedMessage()
            Try
                ' Closes only the input file; StreamOut stays open.
                mStreamIn.Close()
            Catch
            End Try
        End Try
    End Sub

#End Region
End Class
