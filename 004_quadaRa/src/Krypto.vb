' Wraps the Crypto class with a fixed key and the DES provider for string encryption and
' decryption. Each call reports an unverified result through Msg.ProgErr but still returns it. The
' hex variants encode each ciphertext character as two hex digits. DecryptStringFromHex accepts
' hex or comma-separated character codes, rebuilds the ciphertext and passes it to DecryptString.
Imports quadaRa.Functions

Public Class Krypto

   Private Const apiKey As String = "YOUR_ENCRYPTION_KEY"

   Public Shared Function EncryptString(ByVal Text As String) As String

      Dim c As New Crypto
      Dim result As String = c.EncryptStringToString(Text, apiKey, True, True, Crypto.CryptoSymmetricProviderEnum.DES)

      If Not c.Success Then
         Msg.ProgErr("Encryption", "String was not verified", MsgBoxStyle.OkOnly)
      End If

      Return result

   End Function

   Public Shared Function DecryptString(ByVal EncryptedText As String) As String

      Dim c As New Crypto
      Dim result As String = c.DecryptStringToString(EncryptedText, apiKey, True, True, Crypto.CryptoSymmetricProviderEnum.DES)

      If Not c.Success Then
         Msg.ProgErr("Decryption", "String was not verified", MsgBoxStyle.OkOnly)
      End If

      Return result

   End Function

   Public Shared Function EncryptStringToHex(ByVal key As String) As String

      Dim c As New Crypto
      Dim s As String = c.EncryptStringToString(key, apiKey, True, True, Crypto.CryptoSymmetricProviderEnum.DES)

      ' Empty ciphertext gives an empty hex string without going through the loop.
      If s = "" Then
         Return ""
      End If

      Dim hex As String = ""
      Do While s.Length > 0

         ' Each character must have a code of 255 or less to fit in a Byte; for example, code 65
         ' becomes "41".
         Dim x As Byte = AscW(s.Substring(0, 1))

         hex &= x.ToString("X2")

         s = s.Substring(1)

      Loop

      Return hex

   End Function

   Public Shared Function DecryptStringFromHex(ByVal key As String) As String

      Dim s As String = key

      If s = "" Then
         Return s
      End If

      ' A comma after the first position selects the comma-separated integer form; otherwise the
      ' text is read as hex.
      If key.IndexOf(","c) > 0 Then
         Dim c As New CSV(s)
         s = ""
         Do Until c.isEmpty
            s &= ChrW(c.GetInteger)
         Loop
      Else
         s = ""

         Do While key.Length > 0
            ' Two hex digits are consumed per character, so "41" becomes character 65; the input
            ' length must be even.
            Dim x As Byte = Byte.Parse(key.Substring(0, 2), System.Globalization.NumberStyles.HexNumber)
            s &= ChrW(x)
            key = key.Substring(2)

         Loop
      End If

      Return DecryptString(s)

   End Function


End Class
