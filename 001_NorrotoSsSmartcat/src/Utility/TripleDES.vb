Imports System
Imports System.IO
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text

Namespace Utility
  Public Class TripleDes
    ''-------------------------------------------------------
    ''- Encrypt a file using the supplied triple DES key
    Public Shared Sub EncryptData(ByVal inName As String, ByVal outName As String, ByVal tdesKey As Byte(), ByVal tdesIV As Byte())
      '' Create the file streams to handle the input and output files.
      Using fin As New FileStream(inName, FileMode.Open, FileAccess.Read)
      Using fout As New FileStream(outName, FileMode.OpenOrCreate, FileAccess.Write)
      fout.SetLength(0)

      '' Create variables to help with read and write.
      ' This is intermediate storage for the encryption. 
      Dim bin As Byte() = New [Byte](100) {}
      ' This is the total number of bytes written.
      Dim rdlen As Long = 0
      ' This is the total length of the input file.
      Dim totlen As Long = fin.Length
      ' This is the number of bytes to be written at a time.
      Dim len As Integer

      Dim tdes As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider

      '' Create the writer for output.
      Using encStream As CryptoStream = New CryptoStream(fout, tdes.CreateEncryptor(tdesKey, tdesIV), CryptoStreamMode.Write)

      Console.WriteLine("Encrypting...")
      '' Read from the input file, then encrypt and write to the output file.
      While rdlen < totlen
        len = fin.Read(bin, 0, 100)
        encStream.Write(bin, 0, len)
        rdlen = rdlen + len
        Console.WriteLine("{0} bytes processed", rdlen)
      End While

      encStream.Close()
      fin.Close()
      fout.Close()
      End Using
      End Using
      End Using
    End Sub 'EncryptData

    ''-------------------------------------------------------
    ''- Decrypt a file using the supplied triple DES key
    ''- The key *must* be identical to the key used for encryption
    Public Shared Sub DecryptData(ByVal inName As String, ByVal outName As String, ByVal tdesKey As Byte(), ByVal tdesIV() As Byte)

      '' Create the file streams to handle the input and output files.
      Using fin As New FileStream(inName, FileMode.Open, FileAccess.Read)
      Using fout As New FileStream(outName, FileMode.OpenOrCreate, FileAccess.Write)
      fout.SetLength(0)

      '' Create variables to help with read and write.
      ' This is intermediate storage for the decryption. 
      Dim bin As Byte() = New [Byte](100) {}
      ' This is the total number of bytes written.
      Dim rdlen As Long = 0
      ' This is the total length of the input file.
      Dim totlen As Long = fin.Length
      ' This is the number of bytes to be written at a time.
      Dim len As Integer

      Dim tdes As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider

      '' Create the writer for output.
      Dim encStream As CryptoStream = New CryptoStream(fout, tdes.CreateDecryptor(tdesKey, tdesIV), CryptoStreamMode.Write)

      System.Console.WriteLine("Decrypting...")
      '' Read from the input file, then decrypt and write to the output file.
      While rdlen < totlen
        len = fin.Read(bin, 0, 100)
        encStream.Write(bin, 0, len)
        rdlen = rdlen + len
        Console.WriteLine("{0} bytes processed", rdlen)
      End While

      encStream.Close()
      fin.Close()
      fout.Close()
      End Using
      End Using
    End Sub 'DecryptData

    Public Shared Function GetTDesKey() As Byte()
      Dim tdesKey As Byte() = New Byte(23) {}

      ' Placeholder key values
      tdesKey(0) = 1
      tdesKey(1) = 2
      tdesKey(2) = 3
      tdesKey(3) = 4
      tdesKey(4) = 5
      tdesKey(5) = 6
      tdesKey(6) = 7
      tdesKey(7) = 8
      tdesKey(8) = 9
      tdesKey(9) = 10
      tdesKey(10) = 11
      tdesKey(11) = 12
      tdesKey(12) = 13
      tdesKey(13) = 14
      tdesKey(14) = 15
      tdesKey(15) = 16
      tdesKey(16) = 17
      tdesKey(17) = 18
      tdesKey(18) = 19
      tdesKey(19) = 20
      tdesKey(20) = 21
      tdesKey(21) = 22
      tdesKey(22) = 23
      tdesKey(23) = 24

      Return tdesKey
    End Function

    Public Shared Function GetTDesIV() As Byte()
      Dim tdesIV As Byte() = New Byte(7) {}

      ' Placeholder IV values
      tdesIV(0) = 1
      tdesIV(1) = 2
      tdesIV(2) = 3
      tdesIV(3) = 4
      tdesIV(4) = 5
      tdesIV(5) = 6
      tdesIV(6) = 7
      tdesIV(7) = 8

      Return tdesIV
    End Function

    Public Shared Function GetKeyByFile(ByVal inName As String) As Byte()
      Using fin As New FileStream(inName, FileMode.Open, FileAccess.Read)
        '' Read key onto the byte stream key.
        Dim key As Byte() = New Byte(CInt(fin.Length - 1)) {}
        fin.Read(key, 0, key.Length)
        fin.Close()
        Return key
      End Using
    End Function

    Public Shared Function DikEncryptData(ByVal inValue As String, ByVal tdesKey As Byte(), ByVal tdesIV As Byte()) As String
      Dim encVal As String = ""
      Dim bytesToEncrypt() As Byte = System.Text.Encoding.UTF8.GetBytes(inValue)

      '## バイナリを暗号化
      Using desp As New TripleDESCryptoServiceProvider
        With desp
          .Mode = CipherMode.CBC
          .Padding = PaddingMode.PKCS7
          .BlockSize = 64
          .FeedbackSize = 8
          .KeySize = 192
        End With

        '# 変換されたデータを保持するメモリストリームを作成
        Using streamMemory As New MemoryStream
          Using crStream As New CryptoStream(streamMemory, _
                                             desp.CreateEncryptor(tdesKey, _
                                                                  tdesIV), _
                                             CryptoStreamMode.Write)
            crStream.Write(bytesToEncrypt, 0, _
                           bytesToEncrypt.Length)
            crStream.Close()
          End Using

          encVal = BitConverter.ToString(streamMemory.ToArray)
          streamMemory.Close()
        End Using
      End Using

      Return encVal.Replace("-", "")

    End Function
    Public Shared Function DikDecryptData(ByVal inValue As String, ByVal tdesKey As Byte(), ByVal tdesIV As Byte()) As String
      Dim decVal As String = ""

      Dim encLen As Integer = CInt(inValue.Length / 2)
      Dim encVal(encLen - 1) As Byte

      For i As Integer = 0 To encLen - 1
        Dim value As String = inValue.Substring(i * 2, 2)
        encVal(i) = Convert.ToByte(value, 16)
      Next

      Using desp As New TripleDESCryptoServiceProvider
        With desp
          .Mode = CipherMode.CBC
          .Padding = PaddingMode.PKCS7
          .BlockSize = 64
          .FeedbackSize = 8
          .KeySize = 192
        End With

        '# 変換されたデータを保持するメモリストリームを作成
        Using streamMemory As New MemoryStream
          Using crStream As New CryptoStream(streamMemory, _
                                             desp.CreateDecryptor(tdesKey, _
                                                                  tdesIV), _
                                             CryptoStreamMode.Write)
            crStream.Write(encVal, 0, encVal.Length)
            crStream.Close()
          End Using

          decVal = System.Text.Encoding.UTF8.GetString(streamMemory.ToArray)
          streamMemory.Close()
        End Using
      End Using

      Return decVal

    End Function
    Public Shared Function EncryptString(ByVal inValue As String, Optional ByVal tdesKey As Byte() = Nothing, Optional ByVal tdesIV As Byte() = Nothing) As String
      Dim encVal As String = ""
      If tdesKey Is Nothing Then tdesKey = GetTDesKey()
      If tdesIV Is Nothing Then tdesIV = GetTDesIV()

      Dim bytesToEncrypt() As Byte = System.Text.Encoding.UTF8.GetBytes(inValue)

      '## バイナリを暗号化
      Using desp As New TripleDESCryptoServiceProvider
        With desp
          .Mode = CipherMode.CBC
          .Padding = PaddingMode.PKCS7
          .BlockSize = 64
          .FeedbackSize = 8
          .KeySize = 192
        End With

        '# 変換されたデータを保持するメモリストリームを作成
        Using streamMemory As New MemoryStream
          Using crStream As New CryptoStream(streamMemory, _
                                             desp.CreateEncryptor(tdesKey, _
                                                                  tdesIV), _
                                             CryptoStreamMode.Write)
            crStream.Write(bytesToEncrypt, 0, _
                           bytesToEncrypt.Length)
            crStream.Close()
          End Using

          encVal = BitConverter.ToString(streamMemory.ToArray)
          streamMemory.Close()
        End Using
      End Using

      Return encVal.Replace("-", "")

    End Function
    Public Shared Function DecryptString(ByVal inValue As String, Optional ByVal tdesKey As Byte() = Nothing, Optional ByVal tdesIV As Byte() = Nothing) As String
      Dim decVal As String = ""
      If tdesKey Is Nothing Then tdesKey = GetTDesKey()
      If tdesIV Is Nothing Then tdesIV = GetTDesIV()

      Dim encLen As Integer = CInt(inValue.Length / 2)
      Dim encVal(encLen - 1) As Byte

      For i As Integer = 0 To encLen - 1
        Dim value As String = inValue.Substring(i * 2, 2)
        encVal(i) = Convert.ToByte(value, 16)
      Next

      Using desp As New TripleDESCryptoServiceProvider
        With desp
          .Mode = CipherMode.CBC
          .Padding = PaddingMode.PKCS7
          .BlockSize = 64
          .FeedbackSize = 8
          .KeySize = 192
        End With

        '# 変換されたデータを保持するメモリストリームを作成
        Using streamMemory As New MemoryStream
          Using crStream As New CryptoStream(streamMemory, _
                                             desp.CreateDecryptor(tdesKey, _
                                                                  tdesIV), _
                                             CryptoStreamMode.Write)
            crStream.Write(encVal, 0, encVal.Length)
            crStream.Close()
          End Using

          decVal = System.Text.Encoding.UTF8.GetString(streamMemory.ToArray)
          streamMemory.Close()
        End Using
      End Using

      Return decVal

    End Function
  End Class

End Namespace
