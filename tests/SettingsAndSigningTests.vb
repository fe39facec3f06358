Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The settings file and the signed request header.
''' </summary>
Public Class SettingsAndSigningTests

    <Fact>
    Public Sub SettingsSavedToAFileLoadBackWithTheirPasswordsEncrypted()
        ' The GUID in the name gives each run its own settings file, so nothing left over from
        ' another run can be loaded back by mistake.
        Dim name As String = "OnlineSzamla-" & Guid.NewGuid().ToString("N") & ".config"
        ' Save and Load take only a file name, and the file sits beside the AppSettings assembly,
        ' so the test builds that same path to read and rewrite the raw text.
        Dim file As String = Path.Combine(Path.GetDirectoryName(GetType(AppSettings).Assembly.Location), name)
        Dim saved As New AppSettings With {.login = "techuser1", .password = "Jelszó1!", .smtpPassword = "Levél-2", .tesztUsed = True, .proxyUsed = 2, .softwareOperation = 1}
        saved.Save(name)
        Dim text As String = IO.File.ReadAllText(file)
        ' The Base64 of the plain UTF-8 bytes must not appear, so the stored password is more than
        ' the password encoded.
        Assert.DoesNotContain(Convert.ToBase64String(Encoding.UTF8.GetBytes("Jelszó1!")), text)
        Assert.DoesNotContain(Convert.ToBase64String(Encoding.UTF8.GetBytes("Levél-2")), text)
        ' Load is called on a fresh instance and its return value is used, so nothing is carried
        ' over from the saved object.
        Dim loaded As AppSettings = New AppSettings().Load(name)
        Assert.Equal("techuser1", loaded.login)
        Assert.Equal("Jelszó1!", loaded.password)
        Assert.Equal("Levél-2", loaded.smtpPassword)
        Assert.True(loaded.tesztUsed)
        Assert.Equal(2, loaded.proxyUsed)
        Assert.Equal(1, loaded.softwareOperation)
        ' A file saved before the encryption holds the password's UTF-8 bytes, and it still loads.
        IO.File.WriteAllText(file, text.Replace(Convert.ToBase64String(saved.encryptPassword), Convert.ToBase64String(Encoding.UTF8.GetBytes("Régi-1"))))
        ' This passes only if Load takes the raw UTF-8 bytes written above as a plain password.
        Dim old As AppSettings = New AppSettings().Load(name)
        Assert.Equal("Régi-1", old.password)
        ' Saving the old-style settings again must write the password in the new form, which the
        ' next two assertions check on disk and on reload.
        old.Save(name)
        Assert.DoesNotContain(Convert.ToBase64String(Encoding.UTF8.GetBytes("Régi-1")), IO.File.ReadAllText(file))
        Assert.Equal("Régi-1", New AppSettings().Load(name).password)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub Sha3Of512BitsMatchesThePublishedVectorOfTheEmptyString()
        ' CalculateSHA3 must return uppercase hexadecimal with no separators, which for 512 bits
        ' is 128 characters.
        Assert.Equal("A69F73CCA23A9AC5C8B567DC185A756E97C982164FE25859E0D1DCC1475C80A615B2123AF1F5F94C11E3E9402C3AC558F500199D95B6D3E301758586281DCD26",
                     OnlineSzamla.SHA3.SHA3.CalculateSHA3("", OnlineSzamla.SHA3.SHA3.SHA3Bitsize.SHA512))
    End Sub

    <Fact>
    Public Sub TokenExchangeRequestCarriesThePasswordHashAndTheRequestSignature()
        ' GenXML reads these shared Utils values, so they are set before the request is built.
        Utils.login = "L"
        Utils.password = "P"
        Utils.taxNumber = "12345678"
        Utils.signKey = "K"
        Dim request As New SzlaTokenExchangeRequest
        Dim xml As XDocument = XDocument.Parse(request.GenXML())
        Dim api As XNamespace = "http://schemas.nav.gov.hu/OSA/2.0/api"
        Dim user As XElement = xml.Root.Element(api + "user")
        Dim header As XElement = xml.Root.Element(api + "header")
        Using sha As SHA512 = SHA512.Create()
            ' BitConverter.ToString gives uppercase pairs joined by dashes, and removing the
            ' dashes gives the form expected in passwordHash.
            Assert.Equal(BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes("P"))).Replace("-", ""), user.Element(api + "passwordHash").Value)
        End Using
        ' The header carries milliseconds and a Z suffix, but the signature uses the time only to
        ' the second, so a time part of 10:15:30.123 becomes 101530.
        Dim timestamp As Date = Date.ParseExact(header.Element(api + "timestamp").Value, "yyyy-MM-dd'T'HH:mm:ss.fff'Z'", Globalization.CultureInfo.InvariantCulture)
        ' The signature is SHA3-512 over the requestId, then the compact timestamp, then the
        ' signing key, joined in that order with no separators.
        Dim expected As String = OnlineSzamla.SHA3.SHA3.CalculateSHA3(header.Element(api + "requestId").Value & timestamp.ToString("yyyyMMddHHmmss") & "K", OnlineSzamla.SHA3.SHA3.SHA3Bitsize.SHA512)
        Assert.Equal(expected, user.Element(api + "requestSignature").Value)
        Assert.Equal("L", user.Element(api + "login").Value)
        Assert.Equal("12345678", user.Element(api + "taxNumber").Value)
    End Sub
End Class
