' Handles licensing for the program through a lazily created singleton. Inicjuj runs once per
' instance. It derives a machine identifier, then loads and accepts the stored licence file. The
' licence file is decrypted, decompressed and signature-checked by LoadInfo. CheckLic then
' validates it against the constants, the machine identifier and a lock list kept beside the
' assembly. CreateRegistrationFile writes an encrypted XML request, and RegisterFile installs a
' licence that passes the same checks. CheckLevel and WezInfo answer queries from the state that
' Inicjuj stored.
#Region "Imports"

Imports System.Xml
Imports CydaRio
Imports System.IO.Compression
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.IO

#End Region


Public Class BobEngine


#Region "Konfiguracja"


    ''' <summary>
    ''' Package and program symbols are compared with a licence's SymbolPakietu and SymbolProgramu
    ''' in CheckLic, and both are written into registration requests.
    ''' </summary>
    Private Const SymbolPakietu As String = "VelteVoPakiet"

    Private Const SymbolProgramu As String = "VelteVo"

    ''' <summary>
    ''' Wersja must equal a licence's Wersja and is part of the licence file name. PodWersja must be
    ''' no lower than a licence's OdPodwersji and must equal the lock file's Podwersja.
    ''' </summary>
    Private Const Wersja As Integer = 1

    Private Const PodWersja As Integer = 8

    ''' <summary>
    ''' Three-character trade codes that sit at positions 3 to 5 of a licence number, e.g. the code
    ''' in "12-KP1-1234548". They select the permission table in CheckLevel.
    ''' </summary>
    Private Const Prof_KodHandlowy As String = "KP1"

    Private Const Lite_KodHandlowy As String = "KL1"

#End Region

#Region "Funkcje win32"

    Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByVal nSize As Long) As Long

    ''' <summary>
    ''' ANSI import called twice by Inicjuj: once to learn buffer sizes, once to fill the SID
    ''' buffer.
    ''' </summary>
    Private Declare Function LookupAccountName Lib "advapi32.dll" Alias "LookupAccountNameA" (ByVal lpSystemName As String, ByVal lpAccountName As String, ByVal Sid As IntPtr, ByRef cbSid As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Long

    Private Declare Auto Function ConvertSidToStringSid Lib "advapi32.dll" (ByVal bSID As IntPtr, <Runtime.InteropServices.In(), Runtime.InteropServices.Out(), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByRef SIDString As String) As Integer

#End Region

#Region "Klucz publiczny"

    ''' <summary>
    ''' RSA public key parts used in LoadInfo and CheckLic to verify signatures, and passed to
    ''' AsymEncrypt_CreateStream when writing registration requests.
    ''' </summary>
    Private Shared modulus() As Byte = New Byte() {0}
    Private Shared exponent() As Byte = New Byte() {1, 0, 1}

#End Region

#Region "Struktury wewnętrzne"

    ''' <summary>
    ''' Licence contents filled element by element in LoadInfo. Fields absent from the file keep
    ''' their defaults: Nothing for strings and dates, 0 for integers.
    ''' </summary>
    Private Structure LicStruct

        Public GUID As String
        Public NrLicencji As String
        Public SymbolPakietu As String
        Public SymbolProgramu As String
        Public Wersja As Integer
        Public Ilosc As Integer
        Public OdPodwersji As Integer

        Public OdDnia As DateTime?
        Public DoDnia As DateTime?

        Public Email As String
        Public Owner As String

    End Structure

#End Region

#Region "Struktury wyjściowe"


    ''' <summary>
    ''' Licence summary returned by WezInfo. When JestLicencja is False, the other fields stay at
    ''' their defaults.
    ''' </summary>
    Public Structure InfoStruct

        Public JestLicencja As Boolean

        Public NrLicencji As String
        Public DoDnia As DateTime?
        Public Email As String
        Public Owner As String
    End Structure
#End Region

#Region "Singleton"

    Private Sub New()
    End Sub

    Private Shared m_Instance As BobEngine

    ''' <summary>
    ''' Each call reaches Inicjuj, but Inicjuj returns at once after its first run, so licence state
    ''' is read only once per process.
    ''' </summary>
    Shared Function Instance() As BobEngine
        If m_Instance Is Nothing Then
            m_Instance = New BobEngine
        End If
        m_Instance.Inicjuj()
        Return m_Instance
    End Function

#End Region

#Region "Sprawdzenie poziomu kodu handlowego"

    ''' <summary>
    ''' Answers whether a feature level is allowed. The licence number is taken only if Inicjuj
    ''' accepted a licence; otherwise an empty string is used. With no licence, IndexOf returns -1,
    ''' giving start 0, so both trade-code tests fail and the default table applies: levels 0 and 50
    ''' are allowed, 100, 150 and 200 are not. A level not handled by the matching trade-code table
    ''' falls through to the default table, which throws for anything other than 0, 50, 100, 150 or
    ''' 200.
    ''' </summary>
    Public Function CheckLevel(ByVal Level As Integer) As Boolean
        Inicjuj()

        Dim NrLicencji As String = ""
        If m_LicJest AndAlso Not m_Lic.NrLicencji Is Nothing AndAlso m_Lic.NrLicencji.Length > 0 Then NrLicencji = m_Lic.NrLicencji

        Dim KodHandlowy_Start As Integer
        ' Trade code begins after the first dash. For "12-KL1-…" the dash is at index 2, so the
        ' code is read from index 3.
        KodHandlowy_Start = NrLicencji.IndexOf("-") + 1

        ' Trade code KL1 allows levels 50 and 100 only.
        If (KodHandlowy_Start + 03) <= NrLicencji.Length AndAlso (NrLicencji.Substring(KodHandlowy_Start, 3) = Lite_KodHandlowy) Then
            If Level = 0 Then
                Return False
            ElseIf Level = 50 Then
                Return True
            ElseIf Level = 100 Then
                Return True
            ElseIf Level = 150 Then
                Return False
            ElseIf Level = 200 Then
                Return False
            End If
        End If
        ' Trade code KP1 allows levels 50 and 200 only.
        If (KodHandlowy_Start + 03) <= NrLicencji.Length AndAlso (NrLicencji.Substring(KodHandlowy_Start, 3) = Prof_KodHandlowy) Then
            If Level = 0 Then
                Return False
            ElseIf Level = 50 Then
                Return True
            ElseIf Level = 100 Then
                Return False
            ElseIf Level = 150 Then
                Return False
            ElseIf Level = 200 Then
                Return True
            End If
        End If

        If Level = 0 Then
            Return True
        ElseIf Level = 50 Then
            Return True
        ElseIf Level = 100 Then
            Return False
        ElseIf Level = 150 Then
            Return False
        ElseIf Level = 200 Then
            Return False
        Else
            Throw New ArgumentException("CheckLevel: wrong arguments")
        End If

    End Function

#End Region

#Region "Rejestracja klienta"

    ''' <summary>
    ''' Validates the inputs in order: machine identifier, owner of at least 5 characters, e-mail of
    ''' at least 5 characters containing "@", non-empty city and country, and a well-formed licence
    ''' number. Each failure throws before any file is touched. The request is written to the shared
    ''' registration path and then copied to File, replacing any existing file there. Param must not
    ''' be Nothing, and each Symbol must be a valid XML element name.
    ''' </summary>
    Public Sub CreateRegistrationFile(ByVal Numer As String, ByVal owner As String, ByVal Email As String, ByVal Miasto As String, ByVal Kraj As String, ByVal File As String, ByVal Param() As StatParams)
        Inicjuj()
        If m_Guid Is Nothing OrElse m_Guid.Length = 0 Then Throw New ApplicationException(My.Resources.BobEngine_CreateReg_NoGuid)

        If owner Is Nothing OrElse owner.Length < 5 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongOwner)
        If Email Is Nothing OrElse Email.Length < 5 OrElse Email.IndexOf("@") < 0 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongEmail)
        If Miasto Is Nothing OrElse Miasto.Length = 0 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongCity)
        If Kraj Is Nothing OrElse Kraj.Length = 0 Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongCountry)

        If Not WeryfikujNumer(Numer) Then Throw New ArgumentException(My.Resources.BobEngine_CreateReg_WrongLicNo)

        Dim SciezkaPliku As String = Pliki_Zgloszenie()

        Dim fs As New FileStream(SciezkaPliku, FileMode.Create)
        ' XML is written through the stream returned for the public key, so the file on disk holds
        ' only that stream's output.
        Dim fc As Stream = Util_Szyfrowanie.AsymEncrypt_CreateStream(fs, modulus, exponent)

        Dim wrs As New XmlWriterSettings
        wrs.Encoding = System.Text.Encoding.Unicode
        wrs.Indent = True
        Dim xml As XmlWriter = XmlWriter.Create(fc, wrs)

        xml.WriteStartDocument()
        xml.WriteStartElement("MsgPrg_NowyKlient")
        xml.WriteAttributeString("Wersja", "1")
        xml.WriteElementString("NrLicencji", Numer)

        xml.WriteElementString("SymbolPakietu", SymbolPakietu)
        xml.WriteElementString("SymbolProgramu", SymbolProgramu)
        xml.WriteElementString("Wersja", Wersja)
        xml.WriteElementString("Podwersja", PodWersja)

        xml.WriteElementString("Owner", owner)
        xml.WriteElementString("Email", Email)
        xml.WriteElementString("Miasto", Miasto)
        xml.WriteElementString("Kraj", Kraj)

        xml.WriteElementString("GUID", m_Guid)
        xml.WriteElementString("DataStworzenia", XmlConvert.ToString(Date.Now, XmlDateTimeSerializationMode.Local))

        ' Describes any licence already installed. weryf starts True, so when LoadInfo succeeds
        ' but CheckLic rejects, both Poprz_Err and the previous licence fields are written. When
        ' the licence file is missing, LoadInfo's exception message becomes Poprz_Err.
        Dim Lic As New LicStruct
        Dim weryf As Boolean = True
        Dim ErrStr As String = ""
        Try
            weryf = LoadInfo(Plik_Licencja(), Lic, ErrStr)
            If weryf Then
                CheckLic(Lic, ErrStr)
            End If
        Catch ex As Exception
            weryf = False
            If ErrStr.Length = 0 Then ErrStr = ex.Message
        End Try
        If ErrStr.Length > 0 Then xml.WriteElementString("Poprz_Err", ErrStr)
        If weryf Then
            xml.WriteElementString("Poprz_NrLicencji", Lic.NrLicencji)
            xml.WriteElementString("Poprz_SymbolPakietu", Lic.SymbolPakietu)
            xml.WriteElementString("Poprz_SymbolProgramu", Lic.SymbolProgramu)
            xml.WriteElementString("Poprz_Wersja", Lic.Wersja)
            xml.WriteElementString("Poprz_OdPodwersji", Lic.OdPodwersji)
            xml.WriteElementString("Poprz_GUID", Lic.GUID)

            If Lic.OdDnia.HasValue Then
                xml.WriteElementString("Poprz_OdDnia", XmlConvert.ToString(Lic.OdDnia.Value, XmlDateTimeSerializationMode.Local))
            End If
            If Lic.DoDnia.HasValue Then
                xml.WriteElementString("Poprz_DoDnia", XmlConvert.ToString(Lic.DoDnia.Value, XmlDateTimeSerializationMode.Local))
            End If

            xml.WriteElementString("Poprz_Owner", Lic.Owner)
            xml.WriteElementString("Poprz_Email", Lic.Email)
            xml.WriteElementString("Poprz_Ilosc", Lic.Ilosc)
        End If

        xml.WriteStartElement("Parametry")
        For Each elem As StatParams In Param
            xml.WriteElementString(elem.Symbol, elem.Value)
        Next
        xml.WriteEndElement()

        xml.WriteEndElement()
        xml.WriteEndDocument()

        ' Closes from the inner writer outward, so buffered XML passes through the encrypting
        ' stream before the file closes. The copy below needs the finished file.
        xml.Close()

        fc.Close()
        fs.Close()

        If IO.File.Exists(File) Then IO.File.Delete(File)
        IO.File.Copy(SciezkaPliku, File)

    End Sub

    Public Structure StatParams

        Public Symbol As String
        Public Value As String

    End Structure

    ''' <summary>
    ''' Reports whether a registration request has been created at the shared path.
    ''' </summary>
    Public Function JestPlikRejestracyjny() As Boolean
        Return IO.File.Exists(Pliki_Zgloszenie)
    End Function

    ''' <summary>
    ''' File.Copy is called without overwrite, so an existing target file makes it throw.
    ''' </summary>
    Public Sub CopyRegFile(ByVal File As String)
        If Not JestPlikRejestracyjny() Then Throw New ApplicationException(My.Resources.BobEngine_CopyReg_NoReg)

        IO.File.Copy(Pliki_Zgloszenie, File)
    End Sub

#End Region

#Region "Rejestracja pliku licencji"


    ''' <summary>
    ''' Accepts a licence only if it loads and passes CheckLic against the current machine
    ''' identifier. It then copies the file over the stored licence, overwriting it, or skips the
    ''' copy when file already is the stored path. Inicjuj is not rerun, so m_Lic and m_LicJest keep
    ''' their earlier values.
    ''' </summary>
    Public Sub RegisterFile(ByVal file As String)
        Inicjuj()

        Dim ErrStr As String = ""
        Dim Lic As New LicStruct

        If Not LoadInfo(file, Lic, ErrStr) OrElse Not CheckLic(Lic, ErrStr) Then Throw New ArgumentException(My.Resources.BobEngine_RegFile_Wrong + ErrStr)

        Dim licPlik As String = Plik_Licencja()
        If licPlik <> file Then
            IO.File.Copy(file, licPlik, True)
        End If

    End Sub
#End Region

#Region "Informacje o licencji"

    ''' <summary>
    ''' Set only by Inicjuj, and only when a licence passes every check, including the date and
    ''' subversion tests.
    ''' </summary>
    Private m_Lic As LicStruct

    Private m_LicJest As Boolean

    ''' <summary>
    ''' Machine identifier that a licence's GUID must match. It stays empty if detection fails.
    ''' </summary>
    Private m_Guid As String

    ''' <summary>
    ''' Set before the work is done, so a failed initialisation is not retried; the failure is left
    ''' in m_LastError.
    ''' </summary>
    Private m_Zainicjowane As Boolean

    Private m_LastError As String

    ''' <summary>
    ''' NrLicencji is returned without the text up to the first dash. For example, "12-KP1-1234548"
    ''' becomes "KP1-1234548".
    ''' </summary>
    Function WezInfo() As InfoStruct
        Inicjuj()

        Dim S As InfoStruct
        S = New InfoStruct
        S.JestLicencja = m_LicJest
        If m_LicJest Then
            Dim KodHandlowy_Start As Integer
            KodHandlowy_Start = m_Lic.NrLicencji.IndexOf("-") + 1
            S.NrLicencji = m_Lic.NrLicencji.Substring(KodHandlowy_Start)
            If m_Lic.DoDnia.HasValue Then S.DoDnia = m_Lic.DoDnia
            S.Email = m_Lic.Email
            S.Owner = m_Lic.Owner
        End If

        Return S
    End Function

    Public ReadOnly Property LastError() As String
        Get
            Return m_LastError
        End Get
    End Property

    ''' <summary>
    ''' Chooses the identifier source. If /etc/machine-id exists, its trimmed contents are used.
    ''' Otherwise, when the platform value is above Win32Windows and the user is a WindowsIdentity,
    ''' the computer account SID string is used. Failing both, the registry ProductId is used. Any
    ''' exception is stored whole in m_LastError, and the licence stays absent.
    ''' </summary>
    Private Sub Inicjuj()
        If m_Zainicjowane Then Return

        m_Guid = ""

        m_Zainicjowane = True

        Try

            ' określanie Guid
            Dim GuidStr As String = ""
            If File.Exists("/etc/machine-id") Then
                ' Linux (Mono) has no machine SID to look up (no advapi32): its machine id is used.
                GuidStr = File.ReadAllText("/etc/machine-id").Trim()
            ElseIf Environment.OSVersion.Platform > PlatformID.Win32Windows AndAlso TypeOf My.User.CurrentPrincipal.Identity Is System.Security.Principal.WindowsIdentity Then

                ' Get computer name
                Dim lpSystemName As String
                lpSystemName = My.Computer.Name

                ' Get the length of the SID, first time
                ' This routine should retun False
                Dim cbSid As Integer = 0
                Dim cbReferencedDomainName As Integer = 0
                Dim peUse As Integer = 0
                Dim AccountName As String = Nothing, ReferencedDomainName As String = Nothing
                Dim Sid As IntPtr = Nothing

                ' First call uses zero sizes only to fill cbSid and cbReferencedDomainName. The
                ' buffers below are then sized from them.
                LookupAccountName(AccountName, lpSystemName, Sid, cbSid, ReferencedDomainName, cbReferencedDomainName, peUse)

                ' Create buffers of the correct size
                ReferencedDomainName = Space(cbReferencedDomainName)
                Sid = System.Runtime.InteropServices.Marshal.AllocHGlobal(cbSid)
                ' Now get the SID for this computer:
                AccountName = Nothing
                ' A nonzero return means the lookup succeeded. On failure GuidStr stays empty, so
                ' every licence GUID check would fail.
                If LookupAccountName(AccountName, lpSystemName, Sid, cbSid, ReferencedDomainName, cbReferencedDomainName, peUse) <> 0 Then
                    ' If LookupAccountName succeeded
                    Dim SIDString As String = ""
                    ConvertSidToStringSid(Sid, SIDString)
                    GuidStr = SIDString.Trim
                End If

            Else
                GuidStr = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion", _
                            "ProductId", _
                            "")

            End If

            m_Guid = GuidStr


            ' Pobieranie licencji
            Dim LicPlik As String = Plik_Licencja()
            If File.Exists(LicPlik) Then
                Dim Lic As New LicStruct
                Dim ErrStr As String = ""
                If Not LoadInfo(LicPlik, Lic, ErrStr) Then
                    m_LastError = ErrStr
                ElseIf Not CheckLic(Lic, ErrStr) Then
                    m_LastError = ErrStr
                Else
                    ' Checks run in order, and the first failure sets m_LastError: expiry before
                    ' today, start after today, then minimum subversion. For example, OdPodwersji
                    ' 9 is rejected with the text "1.8" appended, since PodWersja is 8.
                    If Lic.DoDnia.HasValue AndAlso (Lic.DoDnia.GetValueOrDefault < Date.Today) Then
                        m_LastError = My.Resources.BobEngine_Init_OutOfDate & Lic.DoDnia.ToString
                    ElseIf Lic.OdDnia.HasValue AndAlso (Lic.OdDnia.GetValueOrDefault > Date.Today) Then
                        m_LastError = My.Resources.BobEngine_Init_WrongYourDate
                    ElseIf Lic.OdPodwersji > PodWersja Then
                        m_LastError = My.Resources.BobEngine_Init_WrongVersion & Wersja & "." & PodWersja
                    Else
                        ' ok
                        m_Lic = Lic
                        m_LicJest = True
                    End If
                End If
            End If

        Catch ex As Exception
            m_LastError = ex.ToString
        End Try

    End Sub

#End Region

#Region "Sciezki"


    ''' <summary>
    ''' Builds a vendor folder and a program folder under common application data, creating each if
    ''' it is missing. Callers can therefore write there directly.
    ''' </summary>
    Private Function Pliki_Baza() As String
        Dim foldername As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        foldername = Path.Combine(foldername, "Velvator Software")
        If (Not System.IO.Directory.Exists(foldername)) Then
            System.IO.Directory.CreateDirectory(foldername)
        End If

        foldername = Path.Combine(foldername, "VelteVo")
        If (Not System.IO.Directory.Exists(foldername)) Then
            System.IO.Directory.CreateDirectory(foldername)
        End If

        Return foldername
    End Function

    Private Function Pliki_Zgloszenie() As String
        Return Path.Combine(Pliki_Baza(), "VelteVo.gbbmsg")
    End Function

    ''' <summary>
    ''' Licence file name carries Wersja, so version 1 gives a name ending "_1.lic".
    ''' </summary>
    Private Function Plik_Licencja() As String
        Return Path.Combine(Pliki_Baza(), "VelteVo_" & Wersja & ".lic")
    End Function


    ''' <summary>
    ''' Lock file lives beside the executing assembly, not in the data folder.
    ''' </summary>
    Private Function Plik_Blokad() As String
        Dim filename As String
        filename = System.Reflection.Assembly.GetExecutingAssembly.Location
        filename = Path.GetDirectoryName(filename)
        filename = Path.Combine(filename, "VelteVoPakiet.blk")

        Return filename
    End Function
#End Region

#Region "Weryfikacja numeru licencji"

    ''' <summary>
    ''' Accepts 14 characters after upper-casing: two digits, a dash, a trade code, a dash, then
    ''' seven digits. The last two digits must equal the sum of the character codes of the first
    ''' twelve characters, mod 100, written as two digits. Example "12-KP1-12345??":
    ''' 49+50+45+75+80+49+45+49+50+51+52+53 = 648, so the checksum is 48, giving "12-KP1-1234548".
    ''' Lower-case trade codes pass because the sum is taken after upper-casing.
    ''' </summary>
    Private Shared Function WeryfikujNumer(ByVal s As String) As Boolean
        If s Is Nothing Then Return False

        s = s.ToUpper

        If s.Length <> 14 Then Return False

        Dim c As Char() = s.ToCharArray

        If c(0) < "0"c Or c(0) > "9"c Then Return False
        If c(1) < "0"c Or c(1) > "9"c Then Return False
        If c(2) <> "-"c Then Return False
        If s.Substring(3, 3) <> Prof_KodHandlowy AndAlso s.Substring(3, 3) <> Lite_KodHandlowy Then Return False
        If c(6) <> "-"c Then Return False
        For i As Integer = 7 To 13
            If c(i) < "0"c Or c(i) > "9"c Then Return False
        Next

        Dim s1 As Integer = 0

        For i As Integer = 0 To s.Length - 3
            s1 = s1 + Asc(c(i))
        Next

        If s.Substring(s.Length - 2, 2) <> (s1 Mod 100).ToString("d2") Then Return False

        Return True

    End Function

#End Region

#Region "Weryfikacja i wczytanie pliku licencji"

    ''' <summary>
    ''' Runs the file through the same stages in order: decryption keyed by SymbolProgramu, GZip
    ''' decompression, then signature verification with the public key, which yields the XML. Any
    ''' failure, including a wrong root name, returns False with the exception message, and LicRet
    ''' is left unchanged.
    ''' </summary>
    Private Function LoadInfo(ByVal File As String, ByRef LicRet As LicStruct, ByRef ErrStr As String) As Boolean

        Try

            Dim fs As New FileStream(File, FileMode.Open, FileAccess.Read)


            Dim s As Stream = Util_Szyfrowanie.Decrypt_CreateStream(fs, SymbolProgramu)

            Dim gz As New GZipStream(s, CompressionMode.Decompress)

            Dim parameters As New System.Security.Cryptography.RSAParameters
            parameters.Modulus = modulus
            parameters.Exponent = exponent
            Dim rsa As New RSACryptoServiceProvider
            rsa.ImportParameters(parameters)

            Dim MS As MemoryStream = Util_Szyfrowanie.Podpis_Sprawdz(gz, rsa)

            Dim wrs As New XmlReaderSettings
            wrs.ConformanceLevel = ConformanceLevel.Fragment
            wrs.IgnoreWhitespace = True
            wrs.IgnoreComments = True
            Dim xml As XmlReader = XmlReader.Create(MS, wrs)

            xml.MoveToContent()

            ' Root must be MsgPrg_Licencja. Unknown child elements are skipped.
            If xml.Name <> "MsgPrg_Licencja" Then Throw New ApplicationException(My.Resources.BobEngine_Load_WrongFileType + xml.Name)

            xml.Read()

            Dim Lic As New LicStruct

            While Not xml.EOF
                If xml.IsStartElement Then
                    Select Case xml.Name
                        Case "GUID" : Lic.GUID = xml.ReadElementContentAsString
                        Case "NrLicencji" : Lic.NrLicencji = xml.ReadElementContentAsString
                        Case "SymbolPakietu" : Lic.SymbolPakietu = xml.ReadElementContentAsString
                        Case "SymbolProgramu" : Lic.SymbolProgramu = xml.ReadElementContentAsString
                        Case "Wersja" : Lic.Wersja = xml.ReadElementContentAsInt
                        Case "Ilosc" : Lic.Ilosc = xml.ReadElementContentAsInt
                        ' String value is converted implicitly to Integer; non-numeric text throws
                        ' and the load fails.
                        Case "OdPodwersji" : Lic.OdPodwersji = xml.ReadElementContentAsString
                        Case "OdDnia" : Lic.OdDnia = xml.ReadElementContentAsDateTime
                        Case "DoDnia" : Lic.DoDnia = xml.ReadElementContentAsDateTime
                        Case "Owner" : Lic.Owner = xml.ReadElementContentAsString
                        Case "Email" : Lic.Email = xml.ReadElementContentAsString

                        Case Else
                            xml.Skip()
                    End Select
                Else
                    xml.Read()
                End If
            End While

            xml.Close()

            LicRet = Lic
            Return True
        Catch ex As Exception
            ErrStr = ex.Message
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Checks in order: GUID against m_Guid, so Inicjuj must have run; package and program symbols;
    ''' Wersja; and licence number format. Each failure stops with its own message. It then reads
    ''' the lock file through the same decrypt, decompress and verify pipeline. A missing or
    ''' unreadable lock file rejects the licence.
    ''' </summary>
    Private Function CheckLic(ByVal Lic As LicStruct, ByRef ErrStr As String) As Boolean

        If Lic.GUID <> m_Guid Then ErrStr = My.Resources.BobEngine_CheckLic_WrongGUID : Return False

        If Lic.SymbolPakietu <> SymbolPakietu Then ErrStr = My.Resources.BobEngine_CheckLic_WrongPackageSymbol & Lic.SymbolPakietu : Return False
        If Lic.SymbolProgramu <> SymbolProgramu Then ErrStr = My.Resources.BobEngine_CheckLic_WrongProgramSymbol & Lic.SymbolProgramu : Return False
        If Lic.Wersja <> Wersja Then ErrStr = My.Resources.BobEngine_CheckLic_WrongVersion & Lic.Wersja : Return False

        If Not WeryfikujNumer(Lic.NrLicencji) Then ErrStr = My.Resources.BobEngine_CheckLic_WrongLicNo & Lic.NrLicencji : Return False

        Dim fs As System.IO.FileStream = Nothing
        Dim s As IO.Stream = Nothing
        Dim gz As GZipStream = Nothing
        Dim xml As XmlReader = Nothing

        Try

            fs = New System.IO.FileStream(Plik_Blokad, IO.FileMode.Open, IO.FileAccess.Read)

            s = Util_Szyfrowanie.Decrypt_CreateStream(fs, SymbolProgramu)

            gz = New GZipStream(s, CompressionMode.Decompress)

            Dim parameters As New System.Security.Cryptography.RSAParameters
            parameters.Modulus = modulus
            parameters.Exponent = exponent
            Dim rsa As New RSACryptoServiceProvider
            rsa.ImportParameters(parameters)

            Dim MS As IO.MemoryStream = Util_Szyfrowanie.Podpis_Sprawdz(gz, rsa)

            Dim wrs As New XmlReaderSettings
            wrs.ConformanceLevel = ConformanceLevel.Fragment
            wrs.IgnoreWhitespace = True
            wrs.IgnoreComments = True
            xml = XmlReader.Create(MS, wrs)

            xml.MoveToContent()

            If xml.Name <> "MsgPrg_Blokady" Then Throw New ApplicationException(My.Resources.BobEngine_CheckLic_WrongFileType + xml.Name)

            xml.Read()

            ' First child of MsgPrg_Blokady must be Podwersja, and its value must equal PodWersja.
            If xml.Name <> "Podwersja" Then ErrStr = My.Resources.BobEngine_CheckLib_WrongFile & Plik_Blokad() : Return False

            If PodWersja <> xml.ReadElementContentAsInt Then ErrStr = My.Resources.BobEngine_CheckLib_WrongLockFile : Return False


            Do While Not xml.EOF
                If xml.IsStartElement Then
                    Select Case xml.Name
                        ' Reading into Blokada lets the loop inspect its child GUID and NrLicencji
                        ' elements. A match on either one rejects the licence.
                        Case "Blokada"
                            xml.Read()
                        Case "GUID"
                            If Lic.GUID = xml.ReadElementContentAsString Then ErrStr = My.Resources.BobEngine_CheckLib_LockedGUID : Return False
                        Case "NrLicencji"
                            If Lic.NrLicencji = xml.ReadElementContentAsString Then ErrStr = My.Resources.BobEngine_CheckLib_LockedLicNo : Return False
                        Case Else
                            xml.Skip()
                    End Select
                Else
                    xml.Read()
                End If
            Loop

        Catch ex As Exception
            ErrStr = ex.Message
            Return False
        Finally
            ' Runs on every exit, including the early Return False lines. Readers are closed from
            ' the innermost outward.
            If Not xml Is Nothing Then xml.Close()
            If Not gz Is Nothing Then gz.Close()
            If Not s Is Nothing Then s.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try


        Return True
    End Function

#End Region



End Class
