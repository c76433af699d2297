Imports System.Security.Cryptography
Imports System.Text

Namespace OAuth
    ''' <summary>
    ''' OAuth 1.0 request signing as RFC 5849 describes it.
    ''' </summary>
    Public Class OAuthBase
        Public Enum SignatureTypes
            HMACSHA1
        End Enum

        ''' <summary>
        ''' All instances share one generator, so objects created in quick succession don't start
        ''' from the same time-based seed and repeat nonces.
        ''' </summary>
        Private Shared Rnd As New Random

        Public Function GenerateTimeStamp() As String
            ' Gives whole seconds since the Unix epoch. Fix drops the fraction instead of rounding
            ' it.
            Return Fix((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds).ToString
        End Function

        Public Function GenerateNonce() As String
            ' Next excludes its upper bound, so nonces run from 123400 to 9999998, which is six or
            ' seven digits.
            Return Rnd.Next(123400, 9999999).ToString
        End Function

        ' RFC 5849 3.6: UTF-8 bytes, all but the unreserved characters as %XX
        Public Shared Function UrlEncode(ByVal value As String) As String
            Dim sb As New StringBuilder
            For Each b As Byte In Encoding.UTF8.GetBytes(value)
                ' Each UTF-8 byte is tested alone, so every byte of a multibyte character is
                ' escaped in uppercase hex. For example, "é" gives %C3%A9 and a space gives %20,
                ' while "~" is kept as it is.
                If "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789-._~".IndexOf(Chr(b)) >= 0 Then
                    sb.Append(Chr(b))
                Else
                    sb.Append("%" & b.ToString("X2"))
                End If
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Builds the signature base from the URL's query, the oauth_ parameters and the method,
        ''' then signs it. The normalized URL and the sorted parameter string go back through the
        ''' ByRef arguments, so the caller gets exactly the strings that were signed.
        ''' </summary>
        Public Function GenerateSignature(ByVal url As Uri, ByVal callbackUrl As String, ByVal consumerKey As String, ByVal consumerSecret As String, _
                                          ByVal token As String, ByVal tokenSecret As String, ByVal httpMethod As String, ByVal timeStamp As String, _
                                          ByVal nonce As String, ByVal signatureType As SignatureTypes, _
                                          ByRef normalizedUrl As String, ByRef normalizedRequestParameters As String) As String
            Dim params As New List(Of String())
            ' A literal + becomes a space before unescaping, and each name and value is
            ' re-encoded. So "a=b%2Bc" gives a and b%2Bc, "a=b+c" gives a and b%20c, and a bare
            ' "flag" gets an empty value from the appended "=".
            For Each pair As String In url.Query.TrimStart("?"c).Split("&"c)
                If pair = "" Then Continue For
                Dim kv() As String = (pair.Replace("+", " ") & "=").Split("="c)
                params.Add(New String() {UrlEncode(Uri.UnescapeDataString(kv(0))), UrlEncode(Uri.UnescapeDataString(kv(1)))})
            Next
            ' oauth_callback and oauth_token are added only when their arguments are not empty.
            ' The other oauth_ parameters are always signed.
            If callbackUrl <> "" Then params.Add(New String() {"oauth_callback", UrlEncode(callbackUrl)})
            params.Add(New String() {"oauth_consumer_key", UrlEncode(consumerKey)})
            params.Add(New String() {"oauth_nonce", UrlEncode(nonce)})
            params.Add(New String() {"oauth_signature_method", "HMAC-SHA1"})
            params.Add(New String() {"oauth_timestamp", UrlEncode(timeStamp)})
            If token <> "" Then params.Add(New String() {"oauth_token", UrlEncode(token)})
            params.Add(New String() {"oauth_version", "1.0"})
            ' Sorts by encoded name, then by encoded value, both ordinally. For example, a=10
            ' comes before a=2 because '1' sorts before '2'.
            params.Sort(Function(a, b) If(String.CompareOrdinal(a(0), b(0)) <> 0, String.CompareOrdinal(a(0), b(0)), String.CompareOrdinal(a(1), b(1))))

            ' Scheme and host are lowercased. The port is kept only when it isn't the scheme's
            ' default, so 80 on http is dropped and 8080 is kept. The query is left out because
            ' its pairs are already in the parameter list.
            normalizedUrl = url.Scheme.ToLower & "://" & url.Host.ToLower & If(url.IsDefaultPort, "", ":" & url.Port) & url.AbsolutePath
            normalizedRequestParameters = String.Join("&", params.ConvertAll(Function(p) p(0) & "=" & p(1)).ToArray)
            ' Encoding the already encoded parameter string again turns each & into %26, = into
            ' %3D and % into %25. Only the two bare & signs then separate the three parts.
            Dim signatureBase As String = httpMethod.ToUpper & "&" & UrlEncode(normalizedUrl) & "&" & UrlEncode(normalizedRequestParameters)
            ' The key is the encoded consumer secret, then &, then the encoded token secret. After
            ' UrlEncode both are pure ASCII, so ASCII bytes lose nothing.
            Dim hmac As New HMACSHA1(Encoding.ASCII.GetBytes(UrlEncode(consumerSecret) & "&" & UrlEncode(tokenSecret)))
            ' An HMAC-SHA1 digest is 20 bytes, which Base64 turns into 28 characters ending in one
            ' =. The result may contain + and /.
            Return Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes(signatureBase)))
        End Function
    End Class
End Namespace
