' Keeps the invoicing program's settings as properties that a Windows Forms PropertyGrid shows and
' XmlSerializer stores: the software identity sent in NAV requests, live and test technical-user
' credentials, mail, SMTP, XML validation and proxy settings. Category, display-name and
' description attributes give the grid its Hungarian labels. Two nested type converters show
' Booleans as Igen/Nem and integer codes as drop-down texts. Load reads the XML from a file or a
' database row and returns a new instance, and Save writes this instance back to either place.
' Passwords are held as DPAPI-encrypted bytes that serialize as base64, and load or save errors
' are shown in a message box rather than thrown.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' XmlSerializer writes every public read-write property not marked XmlIgnore, so adding a public
''' property adds an element to saved settings. A file that lacks the element leaves the backing
''' field at its initializer.
''' </summary>
<Serializable()> _
Public Class AppSettings

#Region "Class"
    ''' <summary>
    ''' Shows a Boolean property as "Igen" or "Nem" in the grid and parses those words back. The
    ''' grid uses CanConvertFrom and ConvertFrom when the user types or picks a value, and it uses
    ''' ConvertTo to display the stored Boolean.
    ''' </summary>
    Public Class IgenNemTypeConverter
        Inherits TypeConverter

        ''' <summary>
        ''' Only string input is claimed here, because ConvertFrom below handles only strings and
        ''' passes other types to the base converter.
        ''' </summary>
        Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            If sourceType Is GetType(String) Then
                Return True
            Else
                Return MyBase.CanConvertFrom(context, sourceType)
            End If
        End Function

        Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            Else
                Return MyBase.CanConvertTo(context, destinationType)
            End If
        End Function

        ''' <summary>
        ''' Matching ignores case, so "IGEN" gives True and "nem" gives False. Any other text,
        ''' including one with extra spaces, throws, and the grid shows the exception message and
        ''' keeps the old value.
        ''' </summary>
        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If value.GetType Is GetType(String) Then
                If CStr(value).ToLower = "igen" Then Return True
                If CStr(value).ToLower = "nem" Then Return False
                Throw New Exception("Az érték ""Igen"" vagy ""Nem"" lehet")
            Else
                Return MyBase.ConvertFrom(context, culture, value)
            End If
        End Function

        ''' <summary>
        ''' CBool reads the boxed Boolean. IIf evaluates both branches and returns Object, so the
        ''' result is always one of the two literal strings.
        ''' </summary>
        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            If destinationType Is GetType(String) Then
                Return IIf(CBool(value) = True, "Igen", "Nem")
            Else
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End If
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' The drop-down holds the raw Booleans. The grid shows each one through ConvertTo, so the
        ''' list reads Igen, Nem, and a pick comes back as a Boolean without going through
        ''' ConvertFrom.
        ''' </summary>
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(New Boolean() {True, False})
        End Function
    End Class

    ''' <summary>
    ''' A single converter serves several integer properties and tells them apart only by
    ''' context.PropertyDescriptor.Name, compared without regard to case. The property keeps an
    ''' integer code, and the grid sees a text from one of the arrays below. Renaming a property
    ''' breaks its mapping unless the name checks here change with it.
    ''' </summary>
    Public Class dropdownconverter
        Inherits TypeConverter

        ''' <summary>
        ''' Proxy texts in code order: position 0 "Nincs", 1 "Alapértelmezett", 2 "Dedikált". These
        ''' positions must agree with the hard-coded Select Case numbers in ConvertTo and
        ''' ConvertFrom.
        ''' </summary>
        Dim npProxy As New List(Of String)
        Dim npProxyID As New List(Of String)
        ''' <summary>
        ''' For the npszamla name the stored code is the array index plus one, so "Alap" is 1 and
        ''' "Kétnyelvű" is 7. Reordering or inserting entries changes which text existing saved
        ''' codes show.
        ''' </summary>
        Dim npszamla() As String = {"Alap", "Extra", "Csekk", "Design", "Logós", "Termékdíjas", "Kétnyelvű"}
        ''' <summary>
        ''' For softwareOperation the stored code is the index itself: 0 is "Local software", 1 is
        ''' "Online szervíz".
        ''' </summary>
        Dim npSOT() As String = {"Local software", "Online szervíz"}

        ''' <summary>
        ''' The Add calls run in code order, so each list index equals the code of its text.
        ''' </summary>
        Public Sub New()
            npProxy.Add("Nincs")
            npProxyID.Add("0")
            npProxy.Add("Alapértelmezett")
            npProxyID.Add("1")
            npProxy.Add("Dedikált")
            npProxyID.Add("2")

        End Sub

        ''' <summary>
        ''' Returns the text list for the property being edited, which the grid shows as the
        ''' drop-down. A chosen text then goes through ConvertFrom to become the integer code. Any
        ''' other property name gives Nothing, so no list is offered.
        ''' </summary>
        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Select Case context.PropertyDescriptor.Name.ToLower()
                Case "proxyused"
                    Return New TypeConverter.StandardValuesCollection(npProxy)
                Case "npszamla"
                    Return New TypeConverter.StandardValuesCollection(npszamla)
                Case "softwareoperation"
                    Return New TypeConverter.StandardValuesCollection(npSOT)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' For the three listed names this reports True for every destination type, not only
        ''' String. All other names defer to the base TypeConverter.
        ''' </summary>
        Public Overrides Function CanConvertTo(context As System.ComponentModel.ITypeDescriptorContext, destinationType As System.Type) As Boolean
            If context.PropertyDescriptor.Name.ToUpper = "PROXYUSED" Or _
                context.PropertyDescriptor.Name.ToUpper = "NPAFATIPUS" Or _
                context.PropertyDescriptor.Name.ToUpper = "SOFTWAREOPERATION" Then
                Return True
            Else
                Return MyBase.CanConvertTo(context, destinationType)
            End If
        End Function

        ''' <summary>
        ''' Mirrors CanConvertTo: the same three names accept any source type, and ConvertFrom then
        ''' handles only strings itself.
        ''' </summary>
        Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As System.Type) As Boolean
            If context.PropertyDescriptor.Name.ToUpper = "PROXYUSED" Or _
                context.PropertyDescriptor.Name.ToUpper = "NPAFATIPUS" Or _
                context.PropertyDescriptor.Name.ToUpper = "SOFTWAREOPERATION" Then
                Return True
            Else
                Return MyBase.CanConvertFrom(context, sourceType)
            End If
        End Function

        ''' <summary>
        ''' Only an Int32 going to String is mapped. Anything else, such as a string value from the
        ''' standard-value list, falls to the base ConvertTo at the end, which returns its ToString.
        ''' </summary>
        Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
            If destinationType Is GetType(System.String) Then
                If value IsNot Nothing Then
                    If value.GetType() Is GetType(System.Int32) Then
                        ' Without a context there is no property name to choose a mapping by, so
                        ' the bare number is returned, for example "2".
                        If context IsNot Nothing Then
                            If context.PropertyDescriptor.Name.ToUpper = "NPSZAMLA" Then
                                ' The late-bound value - 1 makes valid codes 1 to 7; code 3 gives
                                ' index 2, "Csekk".
                                Return npszamla(value - 1)
                            End If
                            If context.PropertyDescriptor.Name.ToUpper = "SOFTWAREOPERATION" Then
                                ' Valid codes are 0 and 1 here; 1 gives "Online szervíz".
                                Return npSOT(value)
                            End If
                            ' Every property not matched above is treated as the proxy setting.
                            ' Any Int32 other than 1 or 2, for example 0 or 5, displays as
                            ' "Nincs".
                            Select Case value
                                Case 1
                                    Return "Alapértelmezett"
                                Case 2
                                    Return "Dedikált"
                                Case Else
                                    Return "Nincs"
                            End Select
                        Else
                            Return value.ToString
                        End If
                    End If
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        ''' <summary>
        ''' Turns the text picked in the grid back into the stored code. The npszamla and
        ''' softwareOperation lookups use Array.IndexOf, which compares with case. The proxy lookup
        ''' lowercases first and so ignores case.
        ''' </summary>
        Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
            If value.GetType() Is GetType(System.String) Then
                If context.PropertyDescriptor.Name.ToUpper = "NPSZAMLA" Then
                    ' "Extra" is at index 1 and gives 2. A text not in the array gives IndexOf -1,
                    ' plus one, which is 0.
                    Return Array.IndexOf(npszamla, value) + 1
                End If
                If context.PropertyDescriptor.Name.ToUpper = "SOFTWAREOPERATION" Then
                    ' An unknown text gives -1, which is stored as the code as it stands.
                    Return Array.IndexOf(npSOT, value)
                End If
                ' "Nincs" and every unrecognized text fall to Case Else and give 0.
                Select Case value.ToString.ToLower
                    Case "alapértelmezett"
                        Return 1
                    Case "dedikált"
                        Return 2
                    Case Else
                        Return 0
                End Select
            Else
                Return MyBase.ConvertFrom(context, culture, value)
            End If
        End Function

        ''' <summary>
        ''' True means the grid offers only the drop-down and does not let the user type a free
        ''' value.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesSupported(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Protected backing fields. Their initializers are the defaults for a new instance, and
    ''' XmlSerializer keeps them for any element missing from the loaded XML.
    ''' </summary>
    Protected softwarefield As Boolean = False
    Protected softwareIdfield As String = String.Empty
    Protected softwareNamefield As String = String.Empty
    Protected softwareOperationfield As Integer = 0
    Protected softwareMainVersionfield As String = String.Empty
    Protected softwareDevNamefield As String = String.Empty
    Protected softwareDevContactfield As String = String.Empty
    Protected softwareDevCountryCodefield As String = String.Empty
    Protected softwareDevTaxNumberfield As String = String.Empty
    Protected loginfield As String = String.Empty
    Protected taxNumberfield As String = String.Empty
    Protected passwordfield As String = String.Empty
    ''' <summary>
    ''' Encrypted copy of the live password. Only this array is written to XML, while passwordfield
    ''' is set by the password setter.
    ''' </summary>
    Protected encryptpasswordfield() As Byte = New Byte() {}
    Protected signKeyfield As String = String.Empty
    Protected decKeyfield As String = String.Empty
    ''' <summary>
    ''' The t_ fields are the test-server counterparts of the credentials above. t_warning alone
    ''' starts True, so a new instance has the test-send warning on.
    ''' </summary>
    Protected t_tesztUsed As Boolean = False
    Protected t_warning As Boolean = True
    Protected t_loginfield As String = String.Empty
    Protected t_taxNumberfield As String = String.Empty
    Protected t_passwordfield As String = String.Empty
    Protected t_encryptpasswordfield() As Byte = New Byte() {}
    Protected t_signKeyfield As String = String.Empty
    Protected t_decKeyfield As String = String.Empty

    ''' <summary>
    ''' Mail defaults are empty strings. The setters do not check address format.
    ''' </summary>
    Protected mailFromfield As String = String.Empty
    Protected mailTofield As String = String.Empty
    Protected mailCCfield As String = String.Empty
    Protected mailBCCfield As String = String.Empty
    Protected mailSubjectfield As String = String.Empty
    Protected mailBodyfield As String = String.Empty

    ''' <summary>
    ''' The port is kept as text, and nothing here checks that it is numeric.
    ''' </summary>
    Protected smtpHostfield As String = String.Empty
    Protected smtpPortfield As String = String.Empty
    Protected smtpAccountfield As String = String.Empty
    Protected smtpPasswordfield As String = String.Empty
    Protected encryptsmtpPasswordfield() As Byte = New Byte() {}
    Protected smtpUseSSLfield As Boolean = False

    Protected testToolUsingfield As Boolean = False
    Protected testToolPathfield As String = String.Empty
    Protected testToolCommandfield As String = String.Empty
    Protected testXSDpathfield As String = String.Empty

    ''' <summary>
    ''' Proxy mode code, turned into a drop-down text by dropdownconverter: 0 "Nincs", 1
    ''' "Alapértelmezett", 2 "Dedikált".
    ''' </summary>
    Protected proxyUsedfield As Integer = 0
    Protected proxyfield As String = String.Empty
    Protected proxyAccountfield As String = String.Empty
    Protected proxyPasswordfield As String = String.Empty
    Protected encryptproxyPasswordfield() As Byte = New Byte() {}
    Protected proxyLocalBypassfield As Boolean = False

    ''' <summary>
    ''' The IgenNemTypeConverter attribute makes the grid show this flag as Igen or Nem. XML still
    ''' stores it as a plain Boolean.
    ''' </summary>
    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Program adatok küldése"), _
    DescriptionAttribute("NAV kérelmekben a számlázó programra vonatkozó (szerzői, verzió, stb.) adatok elküldése"), _
    TypeConverter(GetType(IgenNemTypeConverter))> _
    Public Property software As Boolean
        Get
            Return softwarefield
        End Get
        Set(ByVal value As Boolean)
            softwarefield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Program azonosítója"), _
    DescriptionAttribute("A számlázó program azonosítója")> _
    Public Property softwareId As String
        Get
            Return softwareIdfield
        End Get
        Set(ByVal value As String)
            softwareIdfield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Program neve"), _
    DescriptionAttribute("A számlázó program neve")> _
    Public Property softwareName As String
        Get
            Return softwareNamefield
        End Get
        Set(ByVal value As String)
            softwareNamefield = value
        End Set
    End Property

    ''' <summary>
    ''' Integer code shown through dropdownconverter: 0 is "Local software" and 1 is "Online
    ''' szervíz". The XML stores the number.
    ''' </summary>
    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Program működési típusa"), _
    DescriptionAttribute("A számlázó program működési típusa"), _
    TypeConverter(GetType(dropdownconverter))> _
    Public Property softwareOperation As Integer
        Get
            Return softwareOperationfield
        End Get
        Set(ByVal value As Integer)
            softwareOperationfield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Program fő verziója"), _
    DescriptionAttribute("A számlázó program fő verziója")> _
    Public Property softwareMainVersion As String
        Get
            Return softwareMainVersionfield
        End Get
        Set(ByVal value As String)
            softwareMainVersionfield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Fejlesztő neve"), _
    DescriptionAttribute("A számlázó program fejlesztőjének neve")> _
    Public Property softwareDevName As String
        Get
            Return softwareDevNamefield
        End Get
        Set(ByVal value As String)
            softwareDevNamefield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Fejlesztő email címe"), _
    DescriptionAttribute("A számlázó program fejlesztőjének működő email címe")> _
    Public Property softwareDevContact As String
        Get
            Return softwareDevContactfield
        End Get
        Set(ByVal value As String)
            softwareDevContactfield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Fejlesztő országkódja"), _
    DescriptionAttribute("A számlázó program fejlesztőjének országkódja")> _
    Public Property softwareDevCountryCode As String
        Get
            Return softwareDevCountryCodefield
        End Get
        Set(ByVal value As String)
            softwareDevCountryCodefield = value
        End Set
    End Property

    <CategoryAttribute("Szoftver"), _
    DisplayNameAttribute("Fejlesztő adószáma"), _
    DescriptionAttribute("A számlázó program fejlesztőjének adószáma")> _
    Public Property softwareDevTaxNumber As String
        Get
            Return softwareDevTaxNumberfield
        End Get
        Set(ByVal value As String)
            softwareDevTaxNumberfield = value
        End Set
    End Property

    <CategoryAttribute("Felhasználó"), _
    DisplayNameAttribute("Login név"), _
    DescriptionAttribute("A technikai felhasználó login neve"), _
    PropertyOrderAttribute(-5)> _
    Public Property login As String
        Get
            Return loginfield
        End Get
        Set(ByVal value As String)
            loginfield = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored exactly as typed, with no length or digit check.
    ''' </summary>
    <CategoryAttribute("Felhasználó"), _
    DisplayNameAttribute("Adószám"), _
    DescriptionAttribute("Azon adózó adószámának első 8 jegye, aki az interfész szolgáltatását igénybe veszi, és akihez a technikai felhasználó tartozik")> _
    Public Property taxNumber As String
        Get
            Return taxNumberfield
        End Get
        Set(ByVal value As String)
            taxNumberfield = value
        End Set
    End Property

    <CategoryAttribute("Felhasználó"), _
    DisplayNameAttribute("Jelszó"), _
    DescriptionAttribute("Technikai felhasználó jelszava"), _
    PasswordPropertyText(True), _
    XmlIgnore()> _
    Public Property password As String
        Get
            ' Each read decrypts the current encrypted bytes, so a value set through
            ' encryptPassword, for example by deserialization, is what this returns.
            Return Unprotect(encryptPassword)
        End Get
        Set(ByVal value As String)
            passwordfield = value
            ' The string is stored encrypted for the current user. Setting Nothing throws,
            ' because Encoding.GetBytes rejects a null string.
            encryptPassword = Protect(value)
        End Set
    End Property
    ''' <summary>
    ''' The XML element keeps the name "password" and holds the encrypted bytes as base64.
    ''' Browsable(False) hides the raw bytes from the grid.
    ''' </summary>
    <Browsable(False), _
    XmlElement(DataType:="base64Binary", ElementName:="password")> _
    Public Property encryptPassword As Byte()
        Get
            Return encryptpasswordfield
        End Get
        Set(ByVal value As Byte())
            encryptpasswordfield = value
        End Set
    End Property

    <CategoryAttribute("Felhasználó"), _
    DisplayNameAttribute("Aláíró kulcs"), _
    DescriptionAttribute("A technikai felhasználó aláírókulcsa")> _
    Public Property signKey As String
        Get
            Return signKeyfield
        End Get
        Set(ByVal value As String)
            signKeyfield = value
        End Set
    End Property

    <CategoryAttribute("Felhasználó"), _
    DisplayNameAttribute("Csere kulcs"), _
    DescriptionAttribute("Technikai felhasználó cserekulcsa")> _
    Public Property decKey As String
        Get
            Return decKeyfield
        End Get
        Set(ByVal value As String)
            decKeyfield = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("Teszt mód használata"), _
    DescriptionAttribute("A program teszt felhasználó adatokkal a NAV teszt szerverére küldi a jelentéseket"), _
    TypeConverter(GetType(IgenNemTypeConverter))> _
    Public Property tesztUsed As Boolean
        Get
            Return t_tesztUsed
        End Get
        Set(ByVal value As Boolean)
            t_tesztUsed = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("Teszt figyelmeztetés"), _
    DescriptionAttribute("Teszt üzemmóddban küldés figyelmeztetés"), _
    TypeConverter(GetType(IgenNemTypeConverter))> _
    Public Property tesztWarning As Boolean
        Get
            Return t_warning
        End Get
        Set(ByVal value As Boolean)
            t_warning = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("TESZT login név"), _
    DescriptionAttribute("A technikai felhasználó login neve"), _
    PropertyOrderAttribute(-5)> _
    Public Property t_login As String
        Get
            Return t_loginfield
        End Get
        Set(ByVal value As String)
            t_loginfield = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("TESZT adószám"), _
    DescriptionAttribute("Azon adózó adószámának első 8 jegye, aki az interfész szolgáltatását igénybe veszi, és akihez a technikai felhasználó tartozik")> _
    Public Property t_taxNumber As String
        Get
            Return t_taxNumberfield
        End Get
        Set(ByVal value As String)
            t_taxNumberfield = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("TESZT jelszó"), _
    DescriptionAttribute("Technikai felhasználó jelszava"), _
    PasswordPropertyText(True), _
    XmlIgnore()> _
    Public Property t_password As String
        Get
            ' Works the same as password: the getter decrypts t_encryptPassword, the setter
            ' re-encrypts it, and Nothing throws in Protect.
            Return Unprotect(t_encryptPassword)
        End Get
        Set(ByVal value As String)
            t_passwordfield = value
            t_encryptPassword = Protect(value)
        End Set
    End Property
    ''' <summary>
    ''' Holds the encrypted test password. It is saved as base64 under the element t_password, so
    ''' the XML keeps the plain property's name.
    ''' </summary>
    <Browsable(False), _
    XmlElement(DataType:="base64Binary", ElementName:="t_password")> _
    Public Property t_encryptPassword As Byte()
        Get
            Return t_encryptpasswordfield
        End Get
        Set(ByVal value As Byte())
            t_encryptpasswordfield = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("TESZT aláíró kulcs"), _
    DescriptionAttribute("A technikai felhasználó aláírókulcsa")> _
    Public Property t_signKey As String
        Get
            Return t_signKeyfield
        End Get
        Set(ByVal value As String)
            t_signKeyfield = value
        End Set
    End Property

    <CategoryAttribute("Teszt üzem"), _
    DisplayNameAttribute("TESZT csere kulcs"), _
    DescriptionAttribute("Technikai felhasználó cserekulcsa")> _
    Public Property t_decKey As String
        Get
            Return t_decKeyfield
        End Get
        Set(ByVal value As String)
            t_decKeyfield = value
        End Set
    End Property


    <CategoryAttribute("Levélküldés"), _
    DisplayNameAttribute("Feladó"), _
    DescriptionAttribute("A levél küldőjének email címe")> _
    Public Property mailFrom As String
        Get
            Return mailFromfield
        End Get
        Set(ByVal value As String)
            mailFromfield = value
        End Set
    End Property

    <CategoryAttribute("Levélküldés"), _
    DisplayNameAttribute("Címzett"), _
    DescriptionAttribute("A levél címzettjének email címe")> _
    Public Property mailTo As String
        Get
            Return mailTofield
        End Get
        Set(ByVal value As String)
            mailTofield = value
        End Set
    End Property

    <CategoryAttribute("Levélküldés"), _
    DisplayNameAttribute("Másolat címzettje"), _
    DescriptionAttribute("A levélmásolat címzettjének email címe")> _
    Public Property mailCC As String
        Get
            Return mailCCfield
        End Get
        Set(ByVal value As String)
            mailCCfield = value
        End Set
    End Property

    <CategoryAttribute("Levélküldés"), _
    DisplayNameAttribute("Titkos másolat címzettje"), _
    DescriptionAttribute("A titkos levélmásolat címzettjének email címe")> _
    Public Property mailBCC As String
        Get
            Return mailBCCfield
        End Get
        Set(ByVal value As String)
            mailBCCfield = value
        End Set
    End Property

    <CategoryAttribute("Levélküldés"), _
    DisplayNameAttribute("Tárgy"), _
    DescriptionAttribute("A levél tárgya")> _
    Public Property mailSubject As String
        Get
            Return mailSubjectfield
        End Get
        Set(ByVal value As String)
            mailSubjectfield = value
        End Set
    End Property

    ''' <summary>
    ''' MultilineStringEditor gives the grid a drop-down text box, so the body can hold line breaks.
    ''' </summary>
    <CategoryAttribute("Levélküldés"), _
    DisplayNameAttribute("Levél szövege"), _
    DescriptionAttribute("Alapértelmezett szöveg, amely minden levélben elküldésre kerül"), _
    EditorAttribute(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property mailBody As String
        Get
            Return mailBodyfield
        End Get
        Set(ByVal value As String)
            mailBodyfield = value
        End Set
    End Property

    <CategoryAttribute("SMTP beállítások"), _
    DisplayNameAttribute("SMTP host"), _
    DescriptionAttribute("A levélküldő szolgáltató host neve vagy IP címe")> _
    Public Property smtpHost As String
        Get
            Return smtpHostfield
        End Get
        Set(ByVal value As String)
            smtpHostfield = value
        End Set
    End Property

    <CategoryAttribute("SMTP beállítások"), _
    DisplayNameAttribute("SMTP port"), _
    DescriptionAttribute("A levélküldő szolgáltató poetja")> _
    Public Property smtpPort As String
        Get
            Return smtpPortfield
        End Get
        Set(ByVal value As String)
            smtpPortfield = value
        End Set
    End Property

    <CategoryAttribute("SMTP beállítások"), _
    DisplayNameAttribute("SMTP account"), _
    DescriptionAttribute("A feladó levelezési fiókjának belépési neve")> _
    Public Property smtpAccount As String
        Get
            Return smtpAccountfield
        End Get
        Set(ByVal value As String)
            smtpAccountfield = value
        End Set
    End Property

    <CategoryAttribute("SMTP beállítások"), _
    DisplayNameAttribute("SMTP password"), _
    DescriptionAttribute("A feladó levelezési fiókjának belépési jelszava"), _
    PasswordPropertyText(True), _
    XmlIgnore()> _
    Public Property smtpPassword As String
        Get
            ' Same pattern as password: the getter decrypts encryptsmtpPassword, and the setter
            ' stores the newly encrypted bytes.
            Return Unprotect(encryptsmtpPassword)
        End Get
        Set(ByVal value As String)
            smtpPasswordfield = value
            encryptsmtpPassword = Protect(value)
        End Set
    End Property
    <Browsable(False), _
    XmlElement(DataType:="base64Binary", ElementName:="smtpPassword")> _
    Public Property encryptsmtpPassword As Byte()
        Get
            Return encryptsmtpPasswordfield
        End Get
        Set(ByVal value As Byte())
            encryptsmtpPasswordfield = value
        End Set
    End Property

    <CategoryAttribute("SMTP beállítások"), _
    DisplayNameAttribute("SSL használata"), _
    DescriptionAttribute("A levélküldő szolgáltató SSL hitelesítést igényel"), _
    TypeConverter(GetType(IgenNemTypeConverter))> _
    Public Property smtpUseSSL As Boolean
        Get
            Return smtpUseSSLfield
        End Get
        Set(ByVal value As Boolean)
            smtpUseSSLfield = value
        End Set
    End Property

    <CategoryAttribute("XML validáció"), _
    DisplayNameAttribute("3rd XML validátor"), _
    DescriptionAttribute("Használ-e harmadik féltől származó XML validátor programot?"), _
    TypeConverter(GetType(IgenNemTypeConverter)), _
    PropertyOrderAttribute(-1)> _
    Public Property testToolUsing As Boolean
        Get
            Return testToolUsingfield
        End Get
        Set(ByVal value As Boolean)
            testToolUsingfield = value
        End Set
    End Property

    ''' <summary>
    ''' FileNameEditor adds a browse button that fills the value from an open-file dialog.
    ''' </summary>
    <CategoryAttribute("XML validáció"), _
    DisplayNameAttribute("3rd XML validátor útvonala"), _
    DescriptionAttribute("A harmadik féltől származó XML validátor program elérési útvonala"), _
    EditorAttribute(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property testToolPath As String
        Get
            Return testToolPathfield
        End Get
        Set(ByVal value As String)
            testToolPathfield = value
        End Set
    End Property

    <CategoryAttribute("XML validáció"), _
    DisplayNameAttribute("3rd XML validátor parancs"), _
    DescriptionAttribute("A harmadik féltől származó XML validátor program paramétersora {0} az XML fájl, {1} az XSD fájl behelyettesítése")> _
    Public Property testToolCommand As String
        Get
            Return testToolCommandfield
        End Get
        Set(ByVal value As String)
            testToolCommandfield = value
        End Set
    End Property

    <CategoryAttribute("XML validáció"), _
    DisplayNameAttribute("XSD fájl útvonala"), _
    DescriptionAttribute("A validáció alapjául szolgáló XSD fájl elérési útvonala"), _
    EditorAttribute(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property testXSDpath As String
        Get
            Return testXSDpathfield
        End Get
        Set(ByVal value As String)
            testXSDpathfield = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the integer code, while the grid shows the matching text from dropdownconverter.
    ''' </summary>
    <CategoryAttribute("PROXY"), _
    DisplayNameAttribute("Proxy használata"), _
    DescriptionAttribute("A kapcsolat elérése proxyn kesreztül történik?"), _
    TypeConverter(GetType(dropdownconverter))> _
    Public Property proxyUsed As Integer
        Get
            Return proxyUsedfield
        End Get
        Set(ByVal value As Integer)
            proxyUsedfield = value
        End Set
    End Property

    <CategoryAttribute("PROXY"), _
    DisplayNameAttribute("PROXY cím és port"), _
    DescriptionAttribute("A proxy szerver címe és portja")> _
    Public Property proxy As String
        Get
            Return proxyfield
        End Get
        Set(ByVal value As String)
            proxyfield = value
        End Set
    End Property

    <CategoryAttribute("PROXY"), _
    DisplayNameAttribute("Felhasználónév"), _
    DescriptionAttribute("A proxy szerver felhaználó neve")> _
    Public Property proxyAccount As String
        Get
            Return proxyAccountfield
        End Get
        Set(ByVal value As String)
            proxyAccountfield = value
        End Set
    End Property

    <CategoryAttribute("PROXY"), _
    DisplayNameAttribute("Jelszó"), _
    DescriptionAttribute("A proxy szerver felhasználó jelszava"), _
    PasswordPropertyText(True), _
    XmlIgnore()> _
    Public Property proxyPassword As String
        Get
            ' Same pattern as password: the getter decrypts encryptproxyPassword, and the setter
            ' re-encrypts it.
            Return Unprotect(encryptproxyPassword)
        End Get
        Set(ByVal value As String)
            proxyPasswordfield = value
            encryptproxyPassword = Protect(value)
        End Set
    End Property
    <Browsable(False), _
    XmlElement(DataType:="base64Binary", ElementName:="proxyPassword")> _
    Public Property encryptproxyPassword As Byte()
        Get
            Return encryptproxyPasswordfield
        End Get
        Set(ByVal value As Byte())
            encryptproxyPasswordfield = value
        End Set
    End Property

    <CategoryAttribute("PROXY"), _
    DisplayNameAttribute("Bypass Local"), _
    DescriptionAttribute("Helyi IP címekre proxihasználat nélküli küldés?"), _
    TypeConverter(GetType(IgenNemTypeConverter))> _
    Public Property proxyLocalBypass As Boolean
        Get
            Return proxyLocalBypassfield
        End Get
        Set(ByVal value As Boolean)
            proxyLocalBypassfield = value
        End Set
    End Property


    ''' <summary>
    ''' Returns a new instance and leaves Me unchanged, so the caller must use the result, for
    ''' example settings = settings.Load(). Load(String) catches its own errors, so this catch only
    ''' sees errors raised before that call.
    ''' </summary>
    Public Function Load() As AppSettings
        Try
            Return Load("OnlineSzamla.config")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New AppSettings
        End Try
    End Function

    ''' <summary>
    ''' Deserializes settings from an XML file. A missing file gives defaults silently, and any
    ''' other error shows a message and also gives defaults.
    ''' </summary>
    Public Function Load(ByVal SettingsFile As String) As AppSettings
        Dim s As New XmlSerializer(GetType(AppSettings))
        Dim reader As TextReader = Nothing
        ' read the settings from file
        Try
            ' A relative name is joined to the folder of the running assembly, not to the current
            ' directory. For example, "OnlineSzamla.config" becomes that folder plus
            ' "\OnlineSzamla.config".
            Dim Settingspath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\" & SettingsFile
            ' A name that starts with "\\" (a UNC path) or contains ":" (a drive letter) is used
            ' unchanged. So "D:\cfg\a.config" is read from that exact place.
            If (SettingsFile.StartsWith("\\")) Or (SettingsFile.Contains(":")) Then Settingspath = SettingsFile
            ' A missing file is not an error: a fresh AppSettings is returned with no message,
            ' which is how a first run starts empty.
            If System.IO.File.Exists(Settingspath) Then
                reader = New StringReader(System.IO.File.ReadAllText(Settingspath))
                ' Load is assigned as the function's return value. The serializer fills the
                ' encrypted byte arrays from base64, and the string password properties are
                ' XmlIgnore, so they are never read from XML.
                Load = CType(s.Deserialize(reader), AppSettings)
            Else
                Load = New AppSettings
            End If
        Catch ex As Exception
            ' Malformed XML or an unreadable file lands here. The bad file stays on disk until the
            ' next Save overwrites it.
            MessageBox.Show(ex.Message)
            Load = New AppSettings
        End Try
    End Function
    ''' <summary>
    ''' commandString must return a column named navonlineparam. The loop keeps the value from the
    ''' last row read, so with several rows the last one wins.
    ''' </summary>
    Public Function Load(ByVal connectionString As String, ByVal commandString As String) As AppSettings
        Dim s As New XmlSerializer(GetType(AppSettings))
        Dim reader As TextReader
        Dim SettingsString As String = Nothing
        Try
            Using conn As New SqlConnection(connectionString)
                Using cmd As New SqlCommand(commandString, conn)
                    conn.Open()
                    Using dr As SqlDataReader = cmd.ExecuteReader
                        While dr.Read
                            ' ToString turns a database NULL into an empty string, which the check
                            ' below treats as no settings.
                            SettingsString = dr.Item("navonlineparam").ToString
                        End While
                    End Using
                End Using
            End Using
            ' When no row is returned or the value is empty or NULL (which ToString makes ""),
            ' defaults are returned without a message.
            If (SettingsString Is DBNull.Value) OrElse (String.IsNullOrEmpty(SettingsString)) Then
                Return New AppSettings
            Else
                reader = New StringReader(SettingsString)
                ' The XML text is deserialized the same way as in the file overload, so both
                ' stores hold the same document shape.
                Return CType(s.Deserialize(reader), AppSettings)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New AppSettings
        End Try
    End Function

    ''' <summary>
    ''' Uses the same default file name as Load(), so a Save followed by Load() reads back the same
    ''' file.
    ''' </summary>
    Public Sub Save()
        Try
            Save("OnlineSzamla.config")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. ProtectPasswords runs before Serialize, so any password still held as
    ''' plain bytes is encrypted before it reaches the XML.
    ''' </summary>
    Public Sub Save(ByVal SettingsFile As String)
        Try
            'Serializes the object to XML and saves it to a file
            Dim s As New XmlSerializer(GetType(AppSettings))
            ' XmlSerializer writes the encoding in the XML declaration from the TextWriter's
            ' Encoding property. A plain StringWriter reports UTF-16, while this writer is built
            ' with UTF-8.
            Dim SettingsString As StringWriter = New StringWriterWithEncoding(Text.Encoding.UTF8)
            ' write the Settings to file
            ProtectPasswords()
            s.Serialize(SettingsString, Me)
            Dim Settingspath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\" & SettingsFile
            ' Same path rule as Load(String), so a given name reads from and writes to the same
            ' place.
            If (SettingsFile.StartsWith("\\")) Or (SettingsFile.Contains(":")) Then Settingspath = SettingsFile
            ' StreamWriter(path) replaces any existing file and writes UTF-8, which matches the
            ' declaration written above.
            Using writer As New StreamWriter(Settingspath)
                ' Writing the StringWriter object writes its ToString, the whole serialized XML
                ' text.
                writer.Write(SettingsString)
            End Using
        Catch ex As Exception
            ' Errors are only shown to the user. The caller gets no sign that the save failed.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Sub Save(ByVal connectionString As String, ByVal commandString As String)
        Try
            Dim s As New XmlSerializer(GetType(AppSettings))
            ' A plain StringWriter declares UTF-16, which matches the Unicode string passed to the
            ' xml parameter below.
            Dim SettingsString As StringWriter = New StringWriter
            ' write the Settings to file
            ProtectPasswords()
            s.Serialize(SettingsString, Me)

            Using conn As New SqlConnection(connectionString)
                conn.Open()
                Using cmd As New SqlCommand()
                    cmd.Connection = conn
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = commandString
                    cmd.Parameters.Add("@navonlineparam", System.Data.SqlDbType.Xml).Value = SettingsString.ToString
                    cmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passwords are kept encrypted for the current user (DPAPI). Bytes that do not decrypt are
    ''' read as the UTF-8 text that settings saved before the encryption hold.
    ''' </summary>
    Private Shared Function Protect(ByVal value As String) As Byte()
        ' Converts the text to UTF-8 and encrypts it with DPAPI for the current Windows user, with
        ' no extra entropy. Only that user account can decrypt the bytes.
        Return ProtectedData.Protect(Text.Encoding.UTF8.GetBytes(value), Nothing, DataProtectionScope.CurrentUser)
    End Function

    Private Shared Function Unprotect(ByVal data As Byte()) As String
        Try
            ' On success this returns the stored text. Any CryptographicException falls to the
            ' branch below.
            Return Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(data, Nothing, DataProtectionScope.CurrentUser))
        Catch ex As CryptographicException
            ' On failure the raw bytes are read as UTF-8 text. Bytes written by another user's
            ' DPAPI therefore come back as unreadable text rather than raising an error.
            Return Text.Encoding.UTF8.GetString(data)
        End Try
    End Function

    ''' <summary>
    ''' Setting each password again encrypts the plain bytes of settings loaded from before the
    ''' encryption, so that Save writes no password in plain text.
    ''' </summary>
    Private Sub ProtectPasswords()
        ' Each line reads through the getter, which decrypts or falls back to plain text, and then
        ' writes through the setter, which encrypts again. For example, legacy bytes of "abc" fail
        ' to decrypt, are read as "abc", and are stored again as DPAPI output.
        password = password
        t_password = t_password
        smtpPassword = smtpPassword
        proxyPassword = proxyPassword
    End Sub

    ''' <summary>
    ''' Round-trips this object through a DES-encrypted file at a fixed path. It serializes Me
    ''' through an encrypting CryptoStream, then reopens the file and deserializes it through a
    ''' decrypting stream. DES needs an 8-byte key and an 8-byte IV.
    ''' </summary>
    Sub crytapp()
        ' placeholder key and IV, replace with real values
        Dim encKey() As Byte = {&H1A, &H2B, &H3C, &H4D, &H5E, &H6F, &H70, &H81}
        Dim encIV() As Byte = {&H1A, &H2B, &H3C, &H4D, &H5E, &H6F, &H70, &H81}

        ' The same provider, key and IV build both the encryptor and the decryptor. Decryption
        ' gives back the XML only when all of them match.
        Dim DES As New DESCryptoServiceProvider()

        ' Hozzon létre egy FileStream törzsévé titkosított titkosított adatfolyamot 
        Using fs As New System.IO.FileStream("C:\path\to.file", System.IO.FileMode.Create, System.IO.FileAccess.Write)

            ' Hozzon létre egy kripto adatfolyam fájl adatfolyam használata 
            Using cs As New System.Security.Cryptography.CryptoStream(fs, DES.CreateEncryptor(encKey, encIV), System.Security.Cryptography.CryptoStreamMode.Write)

                ' Serialize the AppSettings to the cs crypto stream encrypted XML 
                Dim xs As New XmlSerializer(GetType(AppSettings))
                ' The inner Using must end before the file is reopened. Disposing the CryptoStream
                ' writes the final padded block, and closing fs releases the file for reading.
                xs.Serialize(cs, Me)
            End Using
        End Using


        ' Kimeneti fájl megnyitása olvasásra 
        Using fsRead As New System.IO.FileStream("C:\path\to.file", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' Hozzon létre egy kripto adatfolyam fájl adatfolyam használata 

            ' Deserializálása a kezdeti (végeredmény) xml visszafejtés 
            Using csDES As New System.Security.Cryptography.CryptoStream(fsRead, DES.CreateDecryptor(encKey, encIV), System.Security.Cryptography.CryptoStreamMode.Read)

                ' Reads through the decrypting stream, so the serializer sees the plain XML
                ' written above and builds a new AppSettings from it.
                Dim xsDES As New XmlSerializer(GetType(AppSettings))
                Dim loadedSettings As AppSettings = CType(xsDES.Deserialize(csDES), AppSettings)
            End Using
        End Using

    End Sub
End Class
