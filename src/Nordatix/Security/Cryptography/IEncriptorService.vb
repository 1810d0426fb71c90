' Declares paired string encryption and decryption, each taking text plus a key and returning
' text.
Namespace Nordatix.Security.Cryptography
    Public Interface IEncriptorService


        Function EncryptString(StringToBeEncrypted As String, EncryptionKey As String) As String


        Function DecryptString(StringToBeDecrypted As String, DecryptionKey As String) As String


    End Interface
End Namespace
