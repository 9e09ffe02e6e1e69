Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Hulpfuncties voor controle van invoer en het maken van codes.
''' </summary>
Public Module Toolbox

    ''' <summary>
    ''' Controleer een emailadres (mijn@mail.nl).
    ''' </summary>
    Public Function validateEmail(ByVal iEmail As String) As Boolean
        Return iEmail IsNot Nothing AndAlso Regex.IsMatch(iEmail, "^[^@\s]+@[^@\s]+\.[^@\s]+$")
    End Function

    ''' <summary>
    ''' Controleer een url (http://www.url.nl of https).
    ''' </summary>
    Public Function validateURL(ByVal iUrl As String) As Boolean
        Return iUrl IsNot Nothing AndAlso Regex.IsMatch(iUrl, "^https?://[^\s/.]+(\.[^\s/.]+)+(/\S*)?$")
    End Function

    ''' <summary>
    ''' De MD5 van de UTF-8 bytes van de tekst als 32 kleine hexadecimale tekens.
    ''' </summary>
    Public Function getMD5(ByVal iTekst As String) As String
        Return Convert.ToHexString(MD5.HashData(Encoding.UTF8.GetBytes(iTekst))).ToLowerInvariant()
    End Function

End Module
