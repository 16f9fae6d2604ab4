' Checks this program's license and builds registration requests. Inicjuj runs once per process.
' It derives a machine identifier, then tries the primary license file and, if that fails, a
' secondary one. It caches the accepted license in m_Lic and m_LicJest, or the last rejection
' reason in m_LastError. Each license or lock file is read the same way: decrypt with
' Util_Szyfrowanie, decompress with GZip, verify the RSA signature, then parse the XML. CheckLic
' and CheckLic2 compare the parsed fields with the class constants and scan the lock file beside
' the assembly. The public methods call Inicjuj before using the cached state.
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Xml
Imports CydaRio
Imports SymeDor.My.Resources
Imports System.Runtime.InteropServices

''' <summary>
''' Only Instance can create this class, so every caller shares one cached license state.
''' </summary>
Public Class BobEngine
    ''' <summary>
    ''' Package symbol that both license kinds must carry; it also names the lock file read by
    ''' Plik_Blokad.
    ''' </summary>
    Private Const SymbolPakietu As String = "VelteVoPakiet"
    ''' <summary>
    ''' Sub-version of this build. A license is rejected if its OdPodwersji is greater than this,
    ''' and the lock file's Podwersja element must equal it exactly.
    ''' </summary>
    Private Const PodWersja As Integer = 8
    ''' <summary>
    ''' Program symbol and version that CheckLic requires; Wersja also appears in the primary
    ''' license file name.
    ''' </summary>
    Private Const SymbolProgramu As String = "VelvatorCollector"
    Private Const Wersja As Integer = 1
    ''' <summary>
    ''' Program symbol and version required by CheckLic2. SymbolProgramu2 is also the key argument
    ''' for decrypting every license and lock file.
    ''' </summary>
    Private Const SymbolProgramu2 As String = "VelteVo"
    Private Const Wersja2 As Integer = 1
    ''' <summary>
    ''' Three-character trade codes expected at positions 3 to 5 of a license number, between the
    ''' two hyphens.
    ''' </summary>
    Private Const Coll_KodHandlowy As String = "CO1"
    Private Const Prof_KodHandlowy As String = "KP1"
    Private Const Lite_KodHandlowy As String = "KL1"
    ''' <summary>
    ''' Holds meaningful data only while m_LicJest is True; both are set together in Inicjuj once a
    ''' license passes every check.
    ''' </summary>
    Private m_Lic As LicStruct
    Private m_LicJest As Boolean
    ''' <summary>
    ''' Machine identifier compared with each license's GUID element. It is empty when neither the
    ''' SID lookup nor the registry read produced a value.
    ''' </summary>
    Private m_Guid As String
    ''' <summary>
    ''' Set at the start of Inicjuj, before any work, so a failed first initialisation is not
    ''' retried later in the process.
    ''' </summary>
    Private m_Zainicjowane As Boolean
    ''' <summary>
    ''' Receives the most recent rejection reason; a later failed step overwrites an earlier one.
    ''' </summary>
    Private m_LastError As String
    Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByVal nSize As Long) As Long
    ''' <summary>
    ''' Called twice by Inicjuj. The first call passes zero sizes so the buffer sizes needed come
    ''' back through cbSid and cbReferencedDomainName.
    ''' </summary>
    Private Declare Function LookupAccountName Lib "advapi32.dll" Alias "LookupAccountNameA" (ByVal lpSystemName As String, ByVal lpAccountName As String, ByVal Sid As IntPtr, ByRef cbSid As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Long
    ''' <summary>
    ''' Fills SIDString with the textual form of the SID found by LookupAccountName.
    ''' </summary>
    Private Declare Auto Function ConvertSidToStringSid Lib "advapi32.dll" (ByVal bSID As IntPtr, <[In](), Out(), MarshalAs(UnmanagedType.LPTStr)> ByRef SIDString As String) As Integer
    ''' <summary>
    ''' Read-only view of the accepted license that WezInfo returns to callers.
    ''' </summary>
    Public Structure InfoStruct
        Public JestLicencja As Boolean
        Public NrLicencji As String
        Public DoDnia As Date?
        Public Email As String
        Public Owner As String
    End Structure
    ''' <summary>
    ''' Name/value pair that CreateRegistrationFile writes as a child element of Parametry. Symbol
    ''' is used as the element name, so it must be a valid XML name or the writer throws.
    ''' </summary>
    Public Structure StatParams
        Public Symbol As String
        Public Value As String
    End Structure
    ''' <summary>
    ''' Creates the shared instance on first use. It calls Inicjuj on every request, but after the
    ''' first call Inicjuj returns at once.
    ''' </summary>
    Public Shared Function Instance() As BobEngine
        If m_Instance Is Nothing Then m_Instance = New BobEngine()
        m_Instance.Inicjuj()
        Return m_Instance
    End Function
    ''' <summary>
    ''' Private so that Instance is the only way to get an object.
    ''' </summary>
    Private Sub New()
    End Sub

    'RSA public key modulus (placeholder)
    Private Shared modulus As Byte() = {0}
    ''' <summary>
    ''' The public-key exponent. It pairs with modulus both when encrypting registration requests
    ''' and when verifying signatures in LoadInfo and CheckLic.
    ''' </summary>
    Private Shared exponent As Byte() = {1, 0, 1}
    Private Shared m_Instance As BobEngine
#Region "Public functions"
    ''' <summary>
    ''' Empty or Nothing unless Inicjuj rejected a license or threw; it is never cleared afterwards.
    ''' </summary>
    Public ReadOnly Property LastError As String
        Get
            Return m_LastError
        End Get
    End Property
    ''' <summary>
    ''' Maps a feature level to allowed or denied, using the trade code that follows the first
    ''' hyphen of the cached license number. With no license, Numer is "", IndexOf gives -1, Start
    ''' becomes 0 and the length guard fails, so the default table applies: levels 0 and 100 are
    ''' allowed. Each of the three codes allows only 100 and 300. Any level other than 0, 100, 200,
    ''' 300 or 400 reaches the final Throw.
    ''' </summary>
    Public Function CheckLevel(Level As Integer) As Boolean
        Inicjuj()
        Dim Numer As String = ""
        If m_LicJest AndAlso m_Lic.NrLicencji IsNot Nothing AndAlso m_Lic.NrLicencji.Length > 0 Then
            Numer = m_Lic.NrLicencji
        End If

        ' With no hyphen, IndexOf returns -1 and Start becomes 0, so the code is looked for at the
        ' start of the string.
        Dim Start As Integer = Numer.IndexOf("-") + 1

        ' The length guard keeps Substring from throwing on short or empty numbers. For example,
        ' "12-CO1-1234567" gives Start 3 and the code "CO1".
        If Start + 3 <= Numer.Length AndAlso Numer.Substring(Start, 3) = Coll_KodHandlowy Then
            If Level = 0 Then Return False
            If Level = 100 Then Return True
            If Level = 200 Then Return False
            If Level = 300 Then Return True
            If Level = 400 Then Return False
        End If
        Start = Numer.IndexOf("-") + 1
        If Start + 3 <= Numer.Length AndAlso Numer.Substring(Start, 3) = Lite_KodHandlowy Then
            If Level = 0 Then Return False
            If Level = 100 Then Return True
            If Level = 200 Then Return False
            If Level = 300 Then Return True
            If Level = 400 Then Return False
        End If
        If Start + 3 <= Numer.Length AndAlso Numer.Substring(Start, 3) = Prof_KodHandlowy Then
            If Level = 0 Then Return False
            If Level = 100 Then Return True
            If Level = 200 Then Return False
            If Level = 300 Then Return True
            If Level = 400 Then Return False
        End If
        ' Default table, used when there is no valid license or the number carries none of the
        ' three trade codes.
        If Level = 0 Then Return True
        If Level = 100 Then Return True
        If Level = 200 Then Return False
        If Level = 300 Then Return False
        If Level = 400 Then Return False
        Throw New ArgumentException("CheckLevel: wrong arguments")
    End Function
    ''' <summary>
    ''' Validates the caller's details and the license number, then writes an encrypted XML request
    ''' to a fixed file in the data folder and copies it to File. It throws if a request already
    ''' exists, so only one request can be pending at a time.
    ''' </summary>
    Public Sub CreateRegistrationFile(Numer As String, owner As String, Email As String, Miasto As String, Kraj As String, File As String, Param As StatParams())
        Inicjuj()
        If JestPlikRejestracyjny() Then Throw New ApplicationException(My.Resources.BobEngine_CreateReg_FileExists)
        If m_Guid Is Nothing OrElse m_Guid.Length = 0 Then Throw New ApplicationException(My.Resources.BobEngine_CreateReg_NoGuid)
        If owner Is Nothing OrElse owner.Length < 5 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongOwner)
        If Email Is Nothing OrElse Email.Length < 5 OrElse Email.IndexOf("@") < 0 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongEmail)
        If Miasto Is Nothing OrElse Miasto.Length = 0 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongCity)
        If Kraj Is Nothing OrElse Kraj.Length = 0 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongCountry)

        ' Only the format and checksum of the number are checked here; no license file is needed.
        If (Not WeryfikujNumer(Numer)) Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongLicNo)

        ' The request is always written to the same data-folder path first. That file stays
        ' behind, so JestPlikRejestracyjny returns True afterwards.
        Dim tmpPath As String = Pliki_Zgloszenie()

        Dim xFstream As Stream = New FileStream(tmpPath, FileMode.Create)
        ' The encryption stream wraps the file stream, so everything the XML writer produces is
        ' encrypted with the public key before it reaches the disk.
        Dim xDstream As Stream = Util_Szyfrowanie.AsymEncrypt_CreateStream(xFstream, modulus, exponent)

        Dim xSettings As XmlWriterSettings = New XmlWriterSettings()
        xSettings.Encoding = System.Text.Encoding.Unicode
        xSettings.Indent = True
        Dim xdoc As XmlWriter = XmlWriter.Create(xDstream, xSettings)
        xdoc.WriteStartDocument()
        xdoc.WriteStartElement("MsgPrg_NowyKlient")
        xdoc.WriteAttributeString("Wersja", "1")
        xdoc.WriteElementString("NrLicencji", Numer)
        xdoc.WriteElementString("SymbolPakietu", SymbolPakietu)
        xdoc.WriteElementString("SymbolProgramu", SymbolProgramu)
        xdoc.WriteElementString("Wersja", CStr(Wersja))
        xdoc.WriteElementString("Podwersja", CStr(PodWersja))
        xdoc.WriteElementString("Owner", owner)
        xdoc.WriteElementString("Email", Email)
        xdoc.WriteElementString("Miasto", Miasto)
        xdoc.WriteElementString("Kraj", Kraj)
        xdoc.WriteElementString("GUID", m_Guid)
        ' Local time with its UTC offset, in XML date format.
        xdoc.WriteElementString("DataStworzenia", XmlConvert.ToString(Date.Now, XmlDateTimeSerializationMode.Local))

        ' The current license is read from disk again rather than taken from m_Lic, so details of
        ' a license that Inicjuj rejected are still reported. CheckLic's verdict only fills
        ' InfoLicErr; InfoLicOk stays True, so a license that loaded but failed checks is written
        ' together with Poprz_Err.
        Dim InfoLic As LicStruct = New LicStruct
        Dim InfoLicOk As Boolean = True
        Dim InfoLicErr As String = ""
        Try
            InfoLicOk = LoadInfo(Plik_Licencja(), InfoLic, InfoLicErr)
            If InfoLicOk Then CheckLic(InfoLic, InfoLicErr)
        Catch ex As Exception
            InfoLicOk = False
            If InfoLicErr.Length = 0 Then InfoLicErr = ex.Message
        End Try

        If InfoLicErr.Length > 0 Then xdoc.WriteElementString("Poprz_Err", InfoLicErr)
        If InfoLicOk Then
            xdoc.WriteElementString("Poprz_NrLicencji", InfoLic.NrLicencji)
            xdoc.WriteElementString("Poprz_SymbolPakietu", InfoLic.SymbolPakietu)
            xdoc.WriteElementString("Poprz_SymbolProgramu", InfoLic.SymbolProgramu)
            xdoc.WriteElementString("Poprz_Wersja", CStr(InfoLic.Wersja))
            xdoc.WriteElementString("Poprz_OdPodwersji", CStr(InfoLic.OdPodwersji))
            xdoc.WriteElementString("Poprz_GUID", InfoLic.GUID)
            If Not InfoLic.OdDnia Is Nothing Then xdoc.WriteElementString("Poprz_OdDnia", XmlConvert.ToString(InfoLic.OdDnia.Value, XmlDateTimeSerializationMode.Local))
            If Not InfoLic.DoDnia Is Nothing Then xdoc.WriteElementString("Poprz_DoDnia", XmlConvert.ToString(InfoLic.DoDnia.Value, XmlDateTimeSerializationMode.Local))
            xdoc.WriteElementString("Poprz_Owner", InfoLic.Owner)
            xdoc.WriteElementString("Poprz_Email", InfoLic.Email)
            xdoc.WriteElementString("Poprz_Ilosc", CStr(InfoLic.Ilosc))
        End If
        ' Caller-supplied statistics. Param must not be Nothing, because For Each over Nothing
        ' throws.
        xdoc.WriteStartElement("Parametry")
        For Each par As StatParams In Param
            xdoc.WriteElementString(par.Symbol, par.Value)
        Next
        xdoc.WriteEndElement()

        xdoc.WriteEndElement()
        xdoc.WriteEndDocument()
        ' Writer, encryption stream and file are closed from the innermost outward, so buffered
        ' and encrypted data is flushed before the file closes.
        xdoc.Close()
        xDstream.Close()
        xFstream.Close()

        ' File.Copy without overwrite throws when the target exists, so any existing target is
        ' deleted first.
        If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
        System.IO.File.Copy(tmpPath, File)

    End Sub
    ''' <summary>
    ''' True once a registration request has been written; it stays True because nothing here
    ''' deletes that file.
    ''' </summary>
    Public Function JestPlikRejestracyjny() As Boolean
        Return File.Exists(Pliki_Zgloszenie)
    End Function
    ''' <summary>
    ''' Copies the pending request without overwriting, so the copy throws if File already exists.
    ''' Inicjuj is not needed here because only paths are involved.
    ''' </summary>
    Public Sub CopyRegFile(File As String)
        If Not JestPlikRejestracyjny() Then Throw New ApplicationException(My.Resources.BobEngine_CopyReg_NoReg)
        IO.File.Copy(Pliki_Zgloszenie(), File)
    End Sub
    ''' <summary>
    ''' Accepts a license file only if it decrypts, passes signature and parse checks, and passes
    ''' CheckLic's primary-license rules. It then copies the file over the primary license path. The
    ''' cached state from Inicjuj is not rebuilt, so m_LicJest and m_Lic keep their values for the
    ''' rest of the process.
    ''' </summary>
    Public Sub RegisterFile(file As String)
        Inicjuj()
        Dim tmpString As String = ""
        Dim Lic As LicStruct = New LicStruct
        If Not LoadInfo(file, Lic, tmpString) OrElse Not CheckLic(Lic, tmpString) Then Throw New ArgumentException(My.Resources.BobEngine_RegFile_Wrong + tmpString)
        Dim plik As String = Plik_Licencja()
        ' Skips the copy when the caller passed the license path itself.
        If plik <> file Then
            IO.File.Copy(file, plik, True)
        End If
    End Sub
    ''' <summary>
    ''' Returns license details only when a license was accepted; otherwise every field except
    ''' JestLicencja keeps its default value.
    ''' </summary>
    Public Function WezInfo() As InfoStruct
        Inicjuj()
        Dim ret As InfoStruct = New InfoStruct()
        ret.JestLicencja = m_LicJest
        If m_LicJest Then
            Dim Start As Integer = m_Lic.NrLicencji.IndexOf("-") + 1
            ' Drops the prefix up to the first hyphen and the two checksum digits. For example,
            ' "00-KP1-0000030" gives Start 3 and length 14-2-3 = 9, so the result is "KP1-00000".
            ret.NrLicencji = m_Lic.NrLicencji.Substring(Start, m_Lic.NrLicencji.Length - 2 - Start)
            If Not m_Lic.DoDnia Is Nothing Then ret.DoDnia = m_Lic.DoDnia
            ret.Email = m_Lic.Email
            ret.Owner = m_Lic.Owner
        End If
        Return ret
    End Function
#End Region

#Region "Internal functions"
    ''' <summary>
    ''' Runs its body only once. It builds m_Guid, then tries the primary license and, if that
    ''' fails, the secondary one. Any exception is stored in m_LastError and leaves m_LicJest False.
    ''' </summary>
    Private Sub Inicjuj()
        If Not m_Zainicjowane Then
            m_Guid = ""
            m_Zainicjowane = True
            Try
                Dim tmpGUID As String = ""

                ' Values above Win32Windows in PlatformID are the NT family and later platforms.
                ' The SID route also requires the current principal to be a Windows identity.
                If Environment.OSVersion.Platform > PlatformID.Win32Windows AndAlso TypeOf My.User.CurrentPrincipal.Identity Is System.Security.Principal.WindowsIdentity Then
                    'On NT based systems use SID as GUID
                    Dim CName As String = My.Computer.Name
                    Dim ben As Integer = 0
                    Dim cbs As Integer = 0
                    Dim cbrdn As Integer = 0
                    Dim tmp As String = Nothing
                    Dim z As IntPtr = Nothing
                    Dim tmpDom As String = Nothing
                    ' This first call only measures. The SID size comes back in ben and the domain
                    ' name length in cbs, and they size the buffers below.
                    LookupAccountName(tmp, CName, z, ben, tmpDom, cbs, cbrdn)
                    Dim RefDom As String = Space(cbs)
                    Dim Sid As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ben)
                    tmpDom = Nothing
                    ' A non-zero return means success. On failure tmpGUID stays "", which will not
                    ' match a license issued for a real identifier.
                    If LookupAccountName(tmpDom, CName, Sid, ben, RefDom, cbs, cbrdn) <> 0 Then
                        Dim oSid As String = ""
                        ConvertSidToStringSid(Sid, oSid)
                        tmpGUID = oSid.Trim()
                    End If
                Else
                    'Otherwise use product id on CurrentVersion
                    tmpGUID = CType(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion", "ProductId", ""), String)
                End If

                m_Guid = tmpGUID

                ' Primary license checks, in order: load and signature, CheckLic field and lock
                ' checks, expiry date, start date, then sub-version. Only the first failure is
                ' recorded.
                Dim Plik As String = Plik_Licencja()
                If IO.File.Exists(Plik) Then
                    Dim Lic As New LicStruct
                    Dim LicErr As String = ""
                    If Not LoadInfo(Plik, Lic, LicErr) Then
                        m_LastError = LicErr
                    ElseIf Not CheckLic(Lic, LicErr) Then
                        m_LastError = LicErr
                    Else
                        ' A license stays valid through the whole of its DoDnia day. With DoDnia
                        ' equal to today it is accepted; with DoDnia yesterday it is rejected. A
                        ' missing date means no limit.
                        If Not Lic.DoDnia Is Nothing AndAlso Lic.DoDnia < DateTime.Today Then
                            m_LastError = My.Resources.BobEngine_Init_OutOfDate + Lic.DoDnia.ToString()
                        ElseIf Not Lic.OdDnia Is Nothing AndAlso Lic.OdDnia > DateTime.Today Then
                            m_LastError = My.Resources.BobEngine_Init_WrongYourDate
                        ElseIf Lic.OdPodwersji > PodWersja Then
                            m_LastError = My.Resources.BobEngine_Init_WrongVersion + CStr(Wersja) + "." + CStr(PodWersja)
                        Else
                            m_Lic = Lic
                            m_LicJest = True
                        End If
                    End If
                End If

                ' The secondary license is tried only when the primary one is absent or rejected.
                ' Its own error then replaces the primary one in m_LastError.
                If Not m_LicJest Then
                    'We have Kolejka License 
                    Plik = Plik_Licencja2()
                    If IO.File.Exists(Plik) Then
                        Dim Lic As New LicStruct
                        Dim LicErr As String = ""
                        If Not LoadInfo(Plik, Lic, LicErr) Then
                            m_LastError = LicErr
                        ElseIf Not CheckLic2(Lic, LicErr) Then
                            m_LastError = LicErr
                        Else
                            If Not Lic.DoDnia Is Nothing AndAlso Lic.DoDnia < DateTime.Today Then
                                m_LastError = My.Resources.BobEngine_Init_OutOfDate + Lic.DoDnia.ToString()
                            ElseIf Not Lic.OdDnia Is Nothing AndAlso Lic.OdDnia > DateTime.Today Then
                                m_LastError = My.Resources.BobEngine_Init_WrongYourDate
                            ElseIf Lic.OdPodwersji > PodWersja Then
                                m_LastError = My.Resources.BobEngine_Init_WrongVersion + CStr(Wersja) + "." + CStr(PodWersja)
                            Else
                                m_Lic = Lic
                                m_LicJest = True
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Stores the full exception text, including the stack trace, not just the message.
                m_LastError = ex.ToString()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Returns the data folder under the common application data folder, creating both directory
    ''' levels if they do not exist.
    ''' </summary>
    Private Function Pliki_Baza() As String
        Dim Katalog As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Katalog = Katalog & "\Velvator Software"
        If Not Directory.Exists(Katalog) Then Directory.CreateDirectory(Katalog)
        Katalog = Katalog & "\VelvatorCollector"
        If Not Directory.Exists(Katalog) Then Directory.CreateDirectory(Katalog)
        Return Katalog
    End Function
    Private Function Pliki_Zgloszenie() As String
        Return Pliki_Baza() & "\VelvatorCollector.gbbmsg"
    End Function
    Private Function Plik_Licencja() As String
        ' The file name includes Wersja, so a license for another major version is never found
        ' here.
        Return Pliki_Baza() & "\VelvatorCollector_" & Wersja & ".lic"
    End Function
    Private Function Plik_Licencja2() As String
        ' Builds its path directly rather than through Pliki_Baza, so no directory is created;
        ' Inicjuj checks that the file exists before reading it.
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Velvator Software" & "\VelteVo" & "\VelteVo_" & Wersja2 & ".lic"
    End Function
    ''' <summary>
    ''' The lock file sits in the executing assembly's directory and is named from SymbolPakietu.
    ''' CheckLic and CheckLic2 fail if it is missing.
    ''' </summary>
    Private Function Plik_Blokad() As String
        Dim tmp As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        tmp = tmp.Substring(0, tmp.LastIndexOf("\"))
        tmp = tmp + "\" & SymbolPakietu & ".blk"
        Return tmp
    End Function
    ''' <summary>
    ''' Accepts exactly 14 characters in the form NN-CCC-NNNNNNN, where CCC is one of the three
    ''' trade codes and the last two digits are a checksum. The checksum is the sum of the character
    ''' codes of the first 12 characters, mod 100, written as two digits. For "00-KP1-00000" the sum
    ''' is 96+45+75+80+49+45+240 = 630, which gives 30, so the full number "00-KP1-0000030" is
    ''' valid.
    ''' </summary>
    Private Shared Function WeryfikujNumer(s As String) As Boolean
        If s Is Nothing Then Return False
        ' Upper-casing first means lower-case trade codes are also accepted.
        s = s.ToUpper
        If s.Length <> 14 Then Return False

        Dim n() As Char = s.ToCharArray()
        If n(0) < "0"c Or n(0) > "9"c Then Return False
        If n(1) < "0"c Or n(1) > "9"c Then Return False
        If n(2) <> "-"c Then Return False

        If s.Substring(3, 3) <> Prof_KodHandlowy AndAlso s.Substring(3, 3) <> Lite_KodHandlowy AndAlso s.Substring(3, 3) <> Coll_KodHandlowy Then Return False

        If n(6) <> "-"c Then Return False

        ' Positions 7 to 13, which include the two checksum digits, must all be decimal digits.
        For i As Integer = 7 To 13
            If n(i) < "0"c Or n(i) > "9"c Then Return False
        Next

        Dim iCount As Integer = 0

        For i As Integer = 0 To s.Length - 3
            iCount = iCount + Asc(n(i))
        Next

        If s.Substring(s.Length - 2, 2) <> (iCount Mod 100).ToString("d2") Then Return False

        'Otherwise counted fine
        Return True

    End Function
    ''' <summary>
    ''' File, decryption keyed by SymbolProgramu2, GZip, and signature check yield the plaintext
    ''' XML, which must have the root MsgPrg_Licencja. Unknown elements are skipped, and missing
    ''' ones keep their defaults (Nothing or 0). Any exception becomes False with its message in
    ''' ErrStr, and LicRet is then left unchanged.
    ''' </summary>
    Private Function LoadInfo(File As String, ByRef LicRet As LicStruct, ByRef ErrStr As String) As Boolean
        Try
            Dim DecryptedStream As Stream = Util_Szyfrowanie.Decrypt_CreateStream(New FileStream(File, FileMode.Open, FileAccess.Read), SymbolProgramu2)
            Dim GZipS As GZipStream = New GZipStream(DecryptedStream, CompressionMode.Decompress)
            Dim rsaParams As RSAParameters = New RSAParameters()
            rsaParams.Modulus = modulus
            rsaParams.Exponent = exponent
            Dim RsaServ As RSACryptoServiceProvider = New RSACryptoServiceProvider()
            RsaServ.ImportParameters(rsaParams)

            Dim PlaintextStream As MemoryStream = Util_Szyfrowanie.Podpis_Sprawdz(GZipS, RsaServ)

            Dim xreadset As XmlReaderSettings = New XmlReaderSettings()
            ' Fragment conformance with whitespace and comments ignored, so the reader lands
            ' directly on elements.
            xreadset.ConformanceLevel = ConformanceLevel.Fragment
            xreadset.IgnoreWhitespace = True
            xreadset.IgnoreComments = True
            Dim xdoc As XmlReader = XmlReader.Create(PlaintextStream, xreadset)
            xdoc.MoveToContent()

            If xdoc.Name <> "MsgPrg_Licencja" Then Throw New ApplicationException(My.Resources.BobEngine_Load_WrongFileType + xdoc.Name)
            xdoc.Read()

            Dim Lic As LicStruct = New LicStruct
            ' ReadElementContent methods already move past the element, so Read is called only for
            ' non-start nodes such as end tags; otherwise the loop would skip the next sibling.
            Do While Not xdoc.EOF
                If xdoc.IsStartElement() Then
                    Select Case xdoc.Name
                        Case "GUID"
                            Lic.GUID = xdoc.ReadElementContentAsString()
                        Case "NrLicencji"
                            Lic.NrLicencji = xdoc.ReadElementContentAsString()
                        Case "SymbolPakietu"
                            Lic.SymbolPakietu = xdoc.ReadElementContentAsString()
                        Case "SymbolProgramu"
                            Lic.SymbolProgramu = xdoc.ReadElementContentAsString()
                        Case "Wersja"
                            Lic.Wersja = xdoc.ReadElementContentAsInt()
                        Case "Ilosc"
                            Lic.Ilosc = xdoc.ReadElementContentAsInt()
                        Case "OdPodwersji"
                            Lic.OdPodwersji = CInt(xdoc.ReadElementContentAsString())
                        Case "OdDnia"
                            Lic.OdDnia = xdoc.ReadElementContentAsDateTime()
                        Case "DoDnia"
                            Lic.DoDnia = xdoc.ReadElementContentAsDateTime()
                        Case "Owner"
                            Lic.Owner = xdoc.ReadElementContentAsString()
                        Case "Email"
                            Lic.Email = xdoc.ReadElementContentAsString()
                        Case Else
                            xdoc.Skip()
                    End Select
                Else
                    xdoc.Read()
                End If
            Loop
            xdoc.Close()
            LicRet = Lic
            Return True

        Catch ex As Exception
            ErrStr = ex.Message()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rejects a license at the first field that does not match: machine GUID, package symbol,
    ''' program symbol, version, then number format. It then reads the lock file with the same
    ''' decryption pipeline. The file's first element must be Podwersja equal to PodWersja, and any
    ''' GUID or NrLicencji entry equal to the license's own value rejects it. m_Guid must already be
    ''' set by Inicjuj.
    ''' </summary>
    Private Function CheckLic(Lic As LicStruct, ByRef ErrStr As String) As Boolean
        If Lic.GUID <> m_Guid Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongGUID
            Return False
        End If
        If Lic.SymbolPakietu <> SymbolPakietu Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongPackageSymbol + Lic.SymbolPakietu
            Return False
        End If
        If Lic.SymbolProgramu <> SymbolProgramu Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongProgramSymbol + Lic.SymbolProgramu
            Return False
        End If
        If Lic.Wersja <> Wersja Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongVersion + CStr(Lic.Wersja)
            Return False
        End If
        If (Not WeryfikujNumer(Lic.NrLicencji)) Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongLicNo + Lic.NrLicencji
            Return False
        End If

        Dim RFstream As FileStream = Nothing
        Dim RDstream As Stream = Nothing
        Dim GZipS As GZipStream = Nothing
        Dim xdoc As XmlReader = Nothing
        Try

            RFstream = New FileStream(Plik_Blokad(), FileMode.Open, FileAccess.Read)
            RDstream = Util_Szyfrowanie.Decrypt_CreateStream(RFstream, SymbolProgramu2)
            GZipS = New GZipStream(RDstream, CompressionMode.Decompress)
            Dim rsaParams As RSAParameters = New RSAParameters()
            rsaParams.Modulus = modulus
            rsaParams.Exponent = exponent
            Dim RsaServ As RSACryptoServiceProvider = New RSACryptoServiceProvider()
            RsaServ.ImportParameters(rsaParams)

            Dim PlaintextStream As MemoryStream = Util_Szyfrowanie.Podpis_Sprawdz(GZipS, RsaServ)

            Dim xreadset As XmlReaderSettings = New XmlReaderSettings()
            xreadset.ConformanceLevel = ConformanceLevel.Fragment
            xreadset.IgnoreWhitespace = True
            xreadset.IgnoreComments = True
            xdoc = XmlReader.Create(PlaintextStream, xreadset)
            xdoc.MoveToContent()
            If xdoc.Name <> "MsgPrg_Blokady" Then Throw New ApplicationException(My.Resources.BobEngine_CheckLic_WrongFileType + xdoc.Name)
            xdoc.Read()
            ' Podwersja must be the very first child of the root; any other element there rejects
            ' the license.
            If xdoc.Name <> "Podwersja" Then
                ErrStr = My.Resources.BobEngine_CheckLib_WrongFile + Plik_Blokad()
                Return False
            Else
                If PodWersja <> xdoc.ReadElementContentAsInt() Then
                    ErrStr = My.Resources.BobEngine_CheckLib_WrongLockFile
                    Return False
                End If
            End If

            Do While Not xdoc.EOF
                If xdoc.IsStartElement() Then
                    Select Case xdoc.Name
                        ' Blokada is entered with Read instead of skipped, so the GUID and
                        ' NrLicencji elements inside each lock entry are compared.
                        Case "Blokada"
                            xdoc.Read()
                            Continue Do
                        Case "GUID"
                            If Lic.GUID = xdoc.ReadElementContentAsString() Then
                                ErrStr = My.Resources.BobEngine_CheckLib_LockedGUID
                                Return False
                            End If
                        Case "NrLicencji"
                            If Lic.NrLicencji = xdoc.ReadElementContentAsString() Then
                                ErrStr = My.Resources.BobEngine_CheckLib_LockedLicNo
                                Return False
                            End If
                        Case Else
                            ' Skip moves past the whole unknown subtree.
                            xdoc.Skip()
                    End Select
                Else
                    xdoc.Read()
                End If
            Loop


        Catch ex As Exception
            ' A missing, unreadable or badly signed lock file ends here, so the license is
            ' refused.
            ErrStr = ex.Message
            Return False
        Finally
            ' The Finally block also runs on the early Return False paths, closing the reader and
            ' streams from the innermost outward.
            If Not xdoc Is Nothing Then xdoc.Close()
            If Not GZipS Is Nothing Then GZipS.Close()
            If Not RDstream Is Nothing Then RDstream.Close()
            If Not RFstream Is Nothing Then RFstream.Close()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Same as CheckLic, except that the program symbol and version are compared with
    ''' SymbolProgramu2 and Wersja2. The package symbol and lock file rules are shared, so a change
    ''' to one method usually belongs in both.
    ''' </summary>
    Private Function CheckLic2(Lic As LicStruct, ByRef ErrStr As String) As Boolean
        If Lic.GUID <> m_Guid Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongGUID
            Return False
        End If
        If Lic.SymbolPakietu <> SymbolPakietu Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongPackageSymbol + Lic.SymbolPakietu
            Return False
        End If
        If Lic.SymbolProgramu <> SymbolProgramu2 Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongProgramSymbol + Lic.SymbolProgramu
            Return False
        End If
        If Lic.Wersja <> Wersja2 Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongVersion + CStr(Lic.Wersja)
            Return False
        End If
        If (Not WeryfikujNumer(Lic.NrLicencji)) Then
            ErrStr = My.Resources.BobEngine_CheckLic_WrongLicNo + Lic.NrLicencji
            Return False
        End If

        Dim RFstream As FileStream = Nothing
        Dim RDstream As Stream = Nothing
        Dim GZipS As GZipStream = Nothing
        Dim xdoc As XmlReader = Nothing
        Try

            RFstream = New FileStream(Plik_Blokad(), FileMode.Open, FileAccess.Read)
            RDstream = Util_Szyfrowanie.Decrypt_CreateStream(RFstream, SymbolProgramu2)
            GZipS = New GZipStream(RDstream, CompressionMode.Decompress)
            Dim rsaParams As RSAParameters = New RSAParameters()
            rsaParams.Modulus = modulus
            rsaParams.Exponent = exponent
            Dim RsaServ As RSACryptoServiceProvider = New RSACryptoServiceProvider()
            RsaServ.ImportParameters(rsaParams)

            Dim PlaintextStream As MemoryStream = Util_Szyfrowanie.Podpis_Sprawdz(GZipS, RsaServ)

            Dim xreadset As XmlReaderSettings = New XmlReaderSettings()
            xreadset.ConformanceLevel = ConformanceLevel.Fragment
            xreadset.IgnoreWhitespace = True
            xreadset.IgnoreComments = True
            xdoc = XmlReader.Create(PlaintextStream, xreadset)
            xdoc.MoveToContent()
            If xdoc.Name <> "MsgPrg_Blokady" Then Throw New ApplicationException(My.Resources.BobEngine_CheckLic_WrongFileType + xdoc.Name)
            xdoc.Read()
            If xdoc.Name <> "Podwersja" Then
                ErrStr = My.Resources.BobEngine_CheckLib_WrongFile + Plik_Blokad()
                Return False
            Else
                If PodWersja <> xdoc.ReadElementContentAsInt() Then
                    ErrStr = My.Resources.BobEngine_CheckLib_WrongLockFile
                    Return False
                End If
            End If

            Do While Not xdoc.EOF
                If xdoc.IsStartElement() Then
                    Select Case xdoc.Name
                        Case "Blokada"
                            xdoc.Read()
                            Continue Do
                        Case "GUID"
                            If Lic.GUID = xdoc.ReadElementContentAsString() Then
                                ErrStr = My.Resources.BobEngine_CheckLib_LockedGUID
                                Return False
                            End If
                        Case "NrLicencji"
                            If Lic.NrLicencji = xdoc.ReadElementContentAsString() Then
                                ErrStr = My.Resources.BobEngine_CheckLib_LockedLicNo
                                Return False
                            End If
                        Case Else
                            xdoc.Skip()
                    End Select
                Else
                    xdoc.Read()
                End If
            Loop


        Catch ex As Exception
            ErrStr = ex.Message
            Return False
        Finally
            If Not xdoc Is Nothing Then xdoc.Close()
            If Not GZipS Is Nothing Then GZipS.Close()
            If Not RDstream Is Nothing Then RDstream.Close()
            If Not RFstream Is Nothing Then RFstream.Close()
        End Try
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Parsed content of a license file. Any element absent from the XML leaves its field at the
    ''' default: Nothing for strings and dates, 0 for integers.
    ''' </summary>
    Private Structure LicStruct
        Public GUID As String
        Public NrLicencji As String
        Public SymbolPakietu As String
        Public SymbolProgramu As String
        Public Wersja As Integer
        Public Ilosc As Integer
        Public OdPodwersji As Integer
        Public OdDnia As Date?
        Public DoDnia As Date?
        Public Email As String
        Public Owner As String
    End Structure
End Class
