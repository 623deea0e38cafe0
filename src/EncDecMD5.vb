' Both methods pass the given text and one fixed key string to claseEncryptDecrypt and return its
' result. If that call throws, the exception is swallowed and an empty string is returned, so
' callers cannot tell a failure from an empty result.
Imports System
Imports System.Security
Imports System.Security.Cryptography

Public Class EncDecMD5
    Function EncryptPassword(ByVal Password As String) As String

        Dim strPwdEncrypted As String = ""
        Dim strCadena As String = "<ENCRYPTION_KEY>"

        Try
            strPwdEncrypted = claseEncryptDecrypt.EncryptPasswordMD5(Password, strCadena)
        Catch ex As Exception
            Return strPwdEncrypted
        End Try
        Return strPwdEncrypted

    End Function
    Function DecryptPassword(ByVal Password As String) As String

        Dim strPwdDecrypted As String = ""
        Dim strCadena As String = "<ENCRYPTION_KEY>"

        Try
            strPwdDecrypted = claseEncryptDecrypt.DecryptPasswordMD5(Password, strCadena)
        Catch ex As Exception
            Return strPwdDecrypted
        End Try
        Return strPwdDecrypted

    End Function

End Class
