Option Strict Off
Option Explicit On
Namespace Licensing

Friend Class TripleDesCipher
	Private des As New System.Security.Cryptography.TripleDESCryptoServiceProvider 'Triple DES service provider
	Private utf8 As New System.Text.UTF8Encoding 
	Private key() As Byte 'Encryption Key
	Private IV() As Byte 'Initialization Vector
	Sub New(ByVal KeyBytes As Byte(), ByVal IVBytes As Byte())
		key = KeyBytes
		IV = IVBytes
	End Sub
	
	'Encrypt an array of data
	Public Function Encrypt(ByVal input() As Byte) As Byte()
		'Given an array of data, we return an array of encrypted data
		Encrypt = DoTransform(input, des.CreateEncryptor(key, IV))
	End Function
	'Decrypt an array of data
	Public Function Decrypt(ByVal input() As Byte) As Byte()
		'Given an array of data, we return an array of the decrypted data
		Decrypt = DoTransform(input, des.CreateDecryptor(key, IV))
	End Function
	'Encrypt a string
	Public Function Encrypt(ByVal Value As String) As String
		'Given a string, we encrypt the string and return the results in String form
		Dim input() As Byte = utf8.GetBytes(Value) 'get bytes from the string
		Dim output() As Byte = DoTransform(input, des.CreateEncryptor(key, IV)) 'perform the encryption
		Encrypt = Convert.ToBase64String(output) 'return the String results
	End Function
	'Decrypt a string
	Public Function Decrypt(ByVal Value As String) As String
		'Given a string, we decrypt the string and return the results in String form
		Dim input() As Byte = Convert.FromBase64String(Value) 'Get the bytes from the base64 string
		Dim output() As Byte = DoTransform(input, des.CreateDecryptor(key, IV)) 'perform the decryption
		Decrypt = utf8.GetString(output) 'Return the String results
	End Function
	'Private function that performs the encryption \ decryption
	Private Function DoTransform(ByVal input() As Byte, ByVal Transform As System.Security.Cryptography.ICryptoTransform) As Byte()
		Dim stream As System.IO.MemoryStream
		Dim cs As System.Security.Cryptography.CryptoStream
		
		stream = New System.IO.MemoryStream()
		cs = New System.Security.Cryptography.CryptoStream(stream, Transform, System.Security.Cryptography.CryptoStreamMode.Write)
		
		'write the required bytes 
		cs.Write(input, 0, input.Length)
		cs.FlushFinalBlock()
		'read back the encrypted \ decrypted data 
		stream.Position = 0
		Dim output(stream.Length - 1) As Byte
		stream.Read(output, 0, output.Length)
		'clean up 
		stream.Close()
		cs.Close()
		'return the result 
		DoTransform = output
	End Function
End Class
End Namespace
