' Holds the program's user-adjustable settings as public fields with declared defaults: behaviour
' flags, timing values in seconds and milliseconds, and drawing colours. Persistence goes through
' custom ISerializable handling. GetObjectData writes every field under a string key, with colours
' flattened to ARGB integers, and stamps the key "Wersja" with 19. The deserialization constructor
' reads Wersja first, then reads only the keys whose version threshold is met and leaves the rest
' at their defaults, so data stored with an older layout still loads. A new setting needs a write
' in GetObjectData, a higher stamped version, and a read gated on that number.
Option Explicit On
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions

''' <summary>
''' The Serializable attribute is still required alongside ISerializable for a formatter to accept
''' the type and then call the custom constructor and GetObjectData.
''' </summary>
<Serializable()> _
Public Class Parameters
    Implements ISerializable

    'true dla SRCP'owców, dla reszty kasuje zbędne elementy SRCP
    Public KasujNiepotrzebneElemDCC As Boolean = True
    Public ZatrzymajMakietePrzyWyjsciu As Boolean = False
    Public ListaLokomotywPoziomo As Boolean = False
    ''' <summary>
    ''' The width defaults to 0 and is restored from data of version 5 or later.
    ''' </summary>
    Public ListaLokomotywSzerokosc As Integer = 0
    Public ListaLokomotywSkrocona As Boolean = False
    Public TouchLockPanel_Show As Boolean = False
    Public TouchLockPanel_Width As Integer = 0
    Public TouchLockPanel_SelectLockSubpanel As Boolean = True
    ''' <summary>
    ''' With no initializer this starts as False and stays False when loading data older than
    ''' version 8.
    ''' </summary>
    Public AllTrainControledByUser As Boolean
    ''' <summary>
    ''' The default of 15 is kept when the loaded data is older than version 9.
    ''' </summary>
    Public SaveStateEverySec As Integer = 15
    Public PgUpPgDownSwap As Boolean
    Public HideStopButton As Boolean
    ''' <summary>
    ''' Both millisecond delays default to 0 and are only overwritten by data from versions 15 and
    ''' 17 onward.
    ''' </summary>
    Public SwitchAfterSwitchDelayMs As Integer = 0
    Public FeedbackMinTimeMs As Integer = 0
    Public SelectFirstRouteOnBlockClick As Boolean = True
    Public RestoreSwitchAfterRemoveRoute As Boolean = False
    Public SynchronizujUrzadzenia As Boolean = True
    Public SynchronizujSemafory As Boolean = True
    Public SRCPServerAutostart As Boolean = False
    Public ConnectToDCCSystemsWithoutAsking As Boolean = False
    Public Plansza_Tlo As Color = Color.White
    Public Plansza_TloAwaria As Color = Color.Red
    Public Plansza_Kreski As Color = Color.Black
    Public Kwadrat_Zaznaczenie As Color = Color.Purple
    Public Kwadrat_Przelaczanie As Color = Color.Yellow
    Public Kwadrat_Awaria As Color = Color.Red
    Public Tor_Ramka As Color = Color.Black
    Public Tor_Wolny As Color = Color.WhiteSmoke
    Public Tor_Zaznaczony As Color = Color.Yellow
    Public Tor_Zarezerwowany As Color = Color.Green
    Public Tor_ZajetyPrzezPociag As Color = Color.Red
    Public Tor_ZwrotnicaProsto As Color = Color.Violet
    Public Blok_Ramka As Color = Color.Blue
    Public Blok_Zaznaczony As Color = Color.Green
    Public Skok_Kreski As Color = Color.Blue
    Public Turntable_KoloColor1 As Color = Color.DarkBlue
    Public Turntable_KoloColor2 As Color = Color.LightBlue
    Public Turntable_BelkaColor As Color = Color.Red
    ''' <summary>
    ''' Field initializers run in declaration order, so this copies the Red already assigned to
    ''' Turntable_BelkaColor. It is a one-time copy: later changes to the beam colour do not carry
    ''' over. The same applies to the other Budka fields below.
    ''' </summary>
    Public Turntable_BudkaColor As Color = Turntable_BelkaColor
    Public Turntable_BelkaEcho As Color = Color.White
    Public Turntable_BudkaEcho As Color = Turntable_BelkaEcho
    Public Turntable_odcinekColor As Color = Color.Violet
    Public TransferTable_BrzegColor1 As Color = Color.DarkBlue
    Public TransferTable_BrzegColor2 As Color = Color.LightBlue
    Public TransferTable_BelkaColor As Color = Color.Red
    Public TransferTable_BudkaColor As Color = TransferTable_BelkaColor
    Public TransferTable_BelkaEcho As Color = Color.White
    Public TransferTable_BudkaEcho As Color = TransferTable_BelkaEcho
    Public TransferTable_odcinekColor As Color = Color.Violet

    ''' <summary>
    ''' Gives an instance holding only the declared defaults; nothing is read from storage.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field initializers run before this body, so any key this constructor skips keeps its
    ''' declared default rather than being left empty.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Read before anything else because every later read is gated on it; a stream without this
        ' key makes GetInt32 throw SerializationException.
        Dim Wersja As Integer = info.GetInt32("Wersja")
        ' The key "KasujNiepotrzebne" differs from the field name and must match the string
        ' written in GetObjectData. It is read unconditionally, so every accepted stream must
        ' contain it.
        KasujNiepotrzebneElemDCC = info.GetBoolean("KasujNiepotrzebne")
        ' Example: data stamped 3 reads this value and SynchronizujUrzadzenia, then skips the
        ' colour block and everything later, which all keep their defaults.
        If Wersja >= 2 Then ZatrzymajMakietePrzyWyjsciu = info.GetBoolean("ZatrzymajMakietePrzyWyjsciu")
        If Wersja >= 3 Then SynchronizujUrzadzenia = info.GetBoolean("SynchronizujUrzadzenia")
        If Wersja >= 4 Then
            ' FromArgb rebuilds the colour from the packed integer, so a named colour such as
            ' White comes back as an unnamed colour with the same ARGB value. Color.Equals against
            ' the named constant then returns False even though the components match.
            Plansza_Tlo = Color.FromArgb(info.GetInt32("Plansza_Tlo"))
            Plansza_TloAwaria = Color.FromArgb(info.GetInt32("Plansza_TloAwaria"))
            Plansza_Kreski = Color.FromArgb(info.GetInt32("Plansza_Kreski"))
            Kwadrat_Zaznaczenie = Color.FromArgb(info.GetInt32("Kwadrat_Zaznaczenie"))
            Kwadrat_Przelaczanie = Color.FromArgb(info.GetInt32("Kwadrat_Przelaczanie"))
            Kwadrat_Awaria = Color.FromArgb(info.GetInt32("Kwadrat_Awaria"))
            Tor_Ramka = Color.FromArgb(info.GetInt32("Tor_Ramka"))
            Tor_Wolny = Color.FromArgb(info.GetInt32("Tor_Wolny"))
            Tor_Zaznaczony = Color.FromArgb(info.GetInt32("Tor_Zaznaczony"))
            Tor_Zarezerwowany = Color.FromArgb(info.GetInt32("Tor_Zarezerwowany"))
            Tor_ZajetyPrzezPociag = Color.FromArgb(info.GetInt32("Tor_ZajetyPrzezPociag"))
            Tor_ZwrotnicaProsto = Color.FromArgb(info.GetInt32("Tor_ZwrotnicaProsto"))
            Blok_Ramka = Color.FromArgb(info.GetInt32("Blok_Ramka"))
            Blok_Zaznaczony = Color.FromArgb(info.GetInt32("Blok_Zaznaczony"))
            Skok_Kreski = Color.FromArgb(info.GetInt32("Skok_Kreski"))
        End If
        ' The horizontal flag and the width entered the format together, so both are read under
        ' one check.
        If Wersja >= 5 Then
            ListaLokomotywPoziomo = info.GetBoolean("ListaLokomotywPoziomo")
            ListaLokomotywSzerokosc = info.GetInt32("ListaLokomotywSzerokosc")
        End If
        If Wersja >= 6 Then ListaLokomotywSkrocona = info.GetBoolean("ListaLokomotywSkrocona")
        If Wersja >= 7 Then
            Turntable_KoloColor1 = Color.FromArgb(info.GetInt32("Turntable_KoloColor1"))
            Turntable_KoloColor2 = Color.FromArgb(info.GetInt32("Turntable_KoloColor2"))
            Turntable_BelkaColor = Color.FromArgb(info.GetInt32("Turntable_BelkaColor"))
            ' Stored separately from the beam colour, so a loaded cabin colour may differ from it
            ' despite the initializer link.
            Turntable_BudkaColor = Color.FromArgb(info.GetInt32("Turntable_BudkaColor"))
            Turntable_BelkaEcho = Color.FromArgb(info.GetInt32("Turntable_BelkaEcho"))
            Turntable_BudkaEcho = Color.FromArgb(info.GetInt32("Turntable_BudkaEcho"))
            Turntable_odcinekColor = Color.FromArgb(info.GetInt32("Turntable_odcinekColor"))

            TransferTable_BrzegColor1 = Color.FromArgb(info.GetInt32("TransferTable_BrzegColor1"))
            TransferTable_BrzegColor2 = Color.FromArgb(info.GetInt32("TransferTable_BrzegColor2"))
            TransferTable_BelkaColor = Color.FromArgb(info.GetInt32("TransferTable_BelkaColor"))
            TransferTable_BudkaColor = Color.FromArgb(info.GetInt32("TransferTable_BudkaColor"))
            TransferTable_BelkaEcho = Color.FromArgb(info.GetInt32("TransferTable_BelkaEcho"))
            TransferTable_BudkaEcho = Color.FromArgb(info.GetInt32("TransferTable_BudkaEcho"))
            TransferTable_odcinekColor = Color.FromArgb(info.GetInt32("TransferTable_odcinekColor"))
        End If
        If Wersja >= 8 Then AllTrainControledByUser = info.GetBoolean("AllTrainControledByUser")
        If Wersja >= 9 Then SaveStateEverySec = info.GetInt32("SaveStateEverySec")
        ' The stored key "PgUpPgDownReverse" differs from the field name; GetObjectData writes the
        ' same string.
        If Wersja >= 10 Then PgUpPgDownSwap = info.GetBoolean("PgUpPgDownReverse")
        If Wersja >= 11 Then
            TouchLockPanel_Show = info.GetBoolean("TouchLockPanel_Show")
            TouchLockPanel_Width = info.GetInt32("TouchLockPanel_Width")
        End If
        If Wersja >= 12 Then HideStopButton = info.GetBoolean("HideStopButton")
        If Wersja >= 13 Then TouchLockPanel_SelectLockSubpanel = info.GetBoolean("TouchLockPanel_SelectLockSubpanel")
        If Wersja >= 14 Then SelectFirstRouteOnBlockClick = info.GetBoolean("SelectFirstRouteOnBlockClick")
        If Wersja >= 15 Then SwitchAfterSwitchDelayMs = info.GetInt32("SwitchAfterSwitchDelayMs")
        ' Must follow the SynchronizujUrzadzenia read. For older data the semaphore flag inherits
        ' the device flag. Example: data stamped 10 with SynchronizujUrzadzenia False gives False
        ' for both; data stamped 1 leaves both at True.
        If Wersja >= 16 Then
            SynchronizujSemafory = info.GetBoolean("SynchronizujSemafory")
        Else
            SynchronizujSemafory = SynchronizujUrzadzenia
        End If
        If Wersja >= 17 Then FeedbackMinTimeMs = info.GetInt32("FeedbackMinTimeMs")
        If Wersja >= 18 Then
            SRCPServerAutostart = info.GetBoolean("SRCPServerAutostart")
            ConnectToDCCSystemsWithoutAsking = info.GetBoolean("ConnectToDCCSystemsWithoutAsking")
        End If
        ' The highest threshold read here equals the version number stamped in GetObjectData.
        If Wersja >= 19 Then RestoreSwitchAfterRemoveRoute = info.GetBoolean("RestoreSwitchAfterRemoveRoute")
    End Sub

    ''' <summary>
    ''' Under code access security, the demand requires callers to hold SerializationFormatter
    ''' permission before the field values are exposed.
    ''' </summary>
    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Every key is written whatever its version gate. Lookups in SerializationInfo are by
        ' name, so this order need not match the read order.
        info.AddValue("KasujNiepotrzebne", KasujNiepotrzebneElemDCC)
        info.AddValue("ZatrzymajMakietePrzyWyjsciu", ZatrzymajMakietePrzyWyjsciu)
        info.AddValue("SynchronizujUrzadzenia", SynchronizujUrzadzenia)
        ' ToArgb packs alpha, red, green and blue into one Int32, which is the form FromArgb
        ' expects when the value is read back.
        info.AddValue("Plansza_Tlo", Plansza_Tlo.ToArgb())
        info.AddValue("Plansza_TloAwaria", Plansza_TloAwaria.ToArgb())
        info.AddValue("Plansza_Kreski", Plansza_Kreski.ToArgb())
        info.AddValue("Kwadrat_Zaznaczenie", Kwadrat_Zaznaczenie.ToArgb())
        info.AddValue("Kwadrat_Przelaczanie", Kwadrat_Przelaczanie.ToArgb())
        info.AddValue("Kwadrat_Awaria", Kwadrat_Awaria.ToArgb())
        info.AddValue("Tor_Ramka", Tor_Ramka.ToArgb())
        info.AddValue("Tor_Wolny", Tor_Wolny.ToArgb())
        info.AddValue("Tor_Zaznaczony", Tor_Zaznaczony.ToArgb())
        info.AddValue("Tor_Zarezerwowany", Tor_Zarezerwowany.ToArgb())
        info.AddValue("Tor_ZajetyPrzezPociag", Tor_ZajetyPrzezPociag.ToArgb())
        info.AddValue("Tor_ZwrotnicaProsto", Tor_ZwrotnicaProsto.ToArgb())
        info.AddValue("Blok_Ramka", Blok_Ramka.ToArgb())
        info.AddValue("Blok_Zaznaczony", Blok_Zaznaczony.ToArgb())
        info.AddValue("Skok_Kreski", Skok_Kreski.ToArgb())
        info.AddValue("ListaLokomotywPoziomo", ListaLokomotywPoziomo)
        info.AddValue("ListaLokomotywSzerokosc", ListaLokomotywSzerokosc)
        info.AddValue("ListaLokomotywSkrocona", ListaLokomotywSkrocona)

        info.AddValue("Turntable_KoloColor1", Turntable_KoloColor1.ToArgb())
        info.AddValue("Turntable_KoloColor2", Turntable_KoloColor2.ToArgb())
        info.AddValue("Turntable_BelkaColor", Turntable_BelkaColor.ToArgb())
        info.AddValue("Turntable_BudkaColor", Turntable_BudkaColor.ToArgb())
        info.AddValue("Turntable_BelkaEcho", Turntable_BelkaEcho.ToArgb())
        info.AddValue("Turntable_BudkaEcho", Turntable_BudkaEcho.ToArgb())
        info.AddValue("Turntable_odcinekColor", Turntable_odcinekColor.ToArgb())

        info.AddValue("TransferTable_BrzegColor1", TransferTable_BrzegColor1.ToArgb())
        info.AddValue("TransferTable_BrzegColor2", TransferTable_BrzegColor2.ToArgb())
        info.AddValue("TransferTable_BelkaColor", TransferTable_BelkaColor.ToArgb())
        info.AddValue("TransferTable_BudkaColor", TransferTable_BudkaColor.ToArgb())
        info.AddValue("TransferTable_BelkaEcho", TransferTable_BelkaEcho.ToArgb())
        info.AddValue("TransferTable_BudkaEcho", TransferTable_BudkaEcho.ToArgb())
        info.AddValue("TransferTable_odcinekColor", TransferTable_odcinekColor.ToArgb())

        info.AddValue("AllTrainControledByUser", AllTrainControledByUser)
        info.AddValue("SaveStateEverySec", SaveStateEverySec)
        ' The key name must stay identical to the one read in the constructor, not the field name.
        info.AddValue("PgUpPgDownReverse", PgUpPgDownSwap)
        info.AddValue("TouchLockPanel_Show", TouchLockPanel_Show)
        info.AddValue("TouchLockPanel_Width", TouchLockPanel_Width)
        info.AddValue("HideStopButton", HideStopButton)
        info.AddValue("TouchLockPanel_SelectLockSubpanel", TouchLockPanel_SelectLockSubpanel)
        info.AddValue("SelectFirstRouteOnBlockClick", SelectFirstRouteOnBlockClick)
        info.AddValue("SwitchAfterSwitchDelayMs", SwitchAfterSwitchDelayMs)
        ' Always written, so data saved by this code never takes the fallback that copies
        ' SynchronizujUrzadzenia.
        info.AddValue("SynchronizujSemafory", SynchronizujSemafory)
        info.AddValue("FeedbackMinTimeMs", FeedbackMinTimeMs)
        info.AddValue("SRCPServerAutostart", SRCPServerAutostart)
        info.AddValue("ConnectToDCCSystemsWithoutAsking", ConnectToDCCSystemsWithoutAsking)
        info.AddValue("RestoreSwitchAfterRemoveRoute", RestoreSwitchAfterRemoveRoute)

        ' Raise this number whenever a key is added, and gate the new read in the constructor on
        ' it. Otherwise loading older data would ask for a key it lacks and throw.
        info.AddValue("Wersja", 19)
    End Sub

End Class
