Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SymeDor.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLib: Sämtliche Dateien konnten nicht verifiziert werden, da keine Lizenz gefunden wurde..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLib_LockedGUID() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_LockedGUID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLib: Die GBB-Lock-Datei kann nicht gelesen werden. Für verschiedene Versionen müssen auch verschiedene GBB-Lock-Dateien benutzt werden..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLib_LockedLicNo() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_LockedLicNo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLib: Die Datei kann nicht gefunden werden..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLib_WrongFile() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_WrongFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLib: Die GBB-Lock-Datei ist ungültig oder enthält eine Datei, die nicht lizensiert ist..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLib_WrongLockFile() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLib_WrongLockFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLic: Der Progammtyp der Dateien stimmt nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLic_WrongFileType() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongFileType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLic: Es wurde kein Lizenzschlüssel vorgegeben..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLic_WrongGUID() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongGUID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLic: Der Lizenzschlüssel ist ungültig..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLic_WrongLicNo() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongLicNo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLic: Der Typ der Dateien stimmt nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLic_WrongPackageSymbol() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongPackageSymbol", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLic: Der Programmtyp der Dateien stimmt nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLic_WrongProgramSymbol() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongProgramSymbol", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CheckLic: Die Versionsnummern der Dateien stimmen nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_CheckLic_WrongVersion() As String
            Get
                Return ResourceManager.GetString("BobEngine_CheckLic_WrongVersion", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CopyReg: Der Benutzer ist nicht registriert..
        '''</summary>
        Friend ReadOnly Property BobEngine_CopyReg_NoReg() As String
            Get
                Return ResourceManager.GetString("BobEngine_CopyReg_NoReg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Datei existiert bereits..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_FileExists() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_FileExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Es wurde kein Lizenzschlüssel vorgegeben..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_NoGuid() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_NoGuid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Ungültige Stadt..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_WrongCity() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongCity", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Ungültiges Land..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_WrongCountry() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongCountry", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Ungültige E-Mail-Adresse..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_WrongEmail() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongEmail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Der Lizenzschlüssel muss 30, 31, 32, 33, 34, 35, 36, 37, 38 oder 39 sein..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_WrongLicNo() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongLicNo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.CreateReg: Ungültiger Name des Besitzers..
        '''</summary>
        Friend ReadOnly Property BobEngine_CreateReg_WrongOwner() As String
            Get
                Return ResourceManager.GetString("BobEngine_CreateReg_WrongOwner", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.Init: Die Registrierbedingungen sind nicht mehr gültig..
        '''</summary>
        Friend ReadOnly Property BobEngine_Init_OutOfDate() As String
            Get
                Return ResourceManager.GetString("BobEngine_Init_OutOfDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.Init: Die Registriervebsionsnummern stimmen nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_Init_WrongVersion() As String
            Get
                Return ResourceManager.GetString("BobEngine_Init_WrongVersion", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.Init: Die Systemzeit stimmt nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_Init_WrongYourDate() As String
            Get
                Return ResourceManager.GetString("BobEngine_Init_WrongYourDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.Load: Der Programmtyp des Projektes und der anderen Dateien stimmen nicht überein..
        '''</summary>
        Friend ReadOnly Property BobEngine_Load_WrongFileType() As String
            Get
                Return ResourceManager.GetString("BobEngine_Load_WrongFileType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BobEngine.RegFile: Der Lizenzschlüssel muss 30, 31, 32, 33, 34, 35, 36, 37, 38 oder 39 sein..
        '''</summary>
        Friend ReadOnly Property BobEngine_RegFile_Wrong() As String
            Get
                Return ResourceManager.GetString("BobEngine_RegFile_Wrong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Collector: Die Aktion ist in der DEMO-Version von Baumbibliothek nicht verfügbar..
        '''</summary>
        Friend ReadOnly Property Collector_DEMO() As String
            Get
                Return ResourceManager.GetString("Collector_DEMO", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Collector.IsReadOnly: Die Datei steht im Nur-Lesen-Modus.
        '''Die Datei kann erst durch Laden in den Lese-Schreib-Modus geschaltet werden..
        '''</summary>
        Friend ReadOnly Property Collector_IsReadOnly() As String
            Get
                Return ResourceManager.GetString("Collector_IsReadOnly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Bildet eine optionale Beschreibung des Wertes..
        '''</summary>
        Friend ReadOnly Property Item_Description_PROPDesc() As String
            Get
                Return ResourceManager.GetString("Item_Description_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Beschreibung - Item.
        '''</summary>
        Friend ReadOnly Property Item_Description_PROPName() As String
            Get
                Return ResourceManager.GetString("Item_Description_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt die Identifikationsnummer des Items zurück..
        '''</summary>
        Friend ReadOnly Property Item_Id_PROPDesc() As String
            Get
                Return ResourceManager.GetString("Item_Id_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Id - Item.
        '''</summary>
        Friend ReadOnly Property Item_Id_PROPName() As String
            Get
                Return ResourceManager.GetString("Item_Id_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Jedes Item innerhalb einer Collection muss durch eine eingedeutige Identifikationsnummer verfügen. Es dürfen keine zwei Item mit der derselben Identifikationsnummer in einer Collection aufgenommen werden..
        '''</summary>
        Friend ReadOnly Property Item_Id_Unique() As String
            Get
                Return ResourceManager.GetString("Item_Id_Unique", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Item.
        '''</summary>
        Friend ReadOnly Property Item_Name_Default() As String
            Get
                Return ResourceManager.GetString("Item_Name_Default", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt den Namen des Items zurück..
        '''</summary>
        Friend ReadOnly Property Item_Name_PROPDesc() As String
            Get
                Return ResourceManager.GetString("Item_Name_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name - Item.
        '''</summary>
        Friend ReadOnly Property Item_Name_PROPName() As String
            Get
                Return ResourceManager.GetString("Item_Name_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Jedes Item innerhalb der Collection muss durch einen eindeutigen Namen verfügen. Es dürfen keine zwei Items mit dem gleichen Namen in einer Collection aufgenommen werden..
        '''</summary>
        Friend ReadOnly Property Item_Name_Unique() As String
            Get
                Return ResourceManager.GetString("Item_Name_Unique", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Zuweisung eines Unterverzeichnisses ist nur möglich, wenn kein Basispfad angegeben wurde..
        '''</summary>
        Friend ReadOnly Property Item_SubDir_NoBasePath() As String
            Get
                Return ResourceManager.GetString("Item_SubDir_NoBasePath", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Verweisz giebt die optionale Zuweisz eines Unterverzeichnis an. Es dient als Ablageverzeichnis für das Pojekt und entsteht aus der Zusammensetzung vom Basispfad und Unterverzeichnis..
        '''</summary>
        Friend ReadOnly Property Item_SubDir_PROPDesc() As String
            Get
                Return ResourceManager.GetString("Item_SubDir_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Verweis - Item.
        '''</summary>
        Friend ReadOnly Property Item_SubDir_PROPName() As String
            Get
                Return ResourceManager.GetString("Item_SubDir_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die Value-Eigenschaft muss auf String beschränkt sein..
        '''</summary>
        Friend ReadOnly Property Item_UnknownValue() As String
            Get
                Return ResourceManager.GetString("Item_UnknownValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die List-Eigenschaft wird auto-matisch mit neuen Daten aktualisiert..
        '''</summary>
        Friend ReadOnly Property ItemProperty_AutoAddNewValues_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_AutoAddNewValues_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Update-Items.
        '''</summary>
        Friend ReadOnly Property ItemProperty_AutoAddNewValues_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_AutoAddNewValues_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wenn die List-Eigenschaft aktualisert wird, dann bedeutet demnach, dass diese keine alten Daten mehr beinhalten darf. Somit können sämtliche Items gelöscht werden, die in der Collection nicht verstommen..
        '''</summary>
        Friend ReadOnly Property ItemProperty_AutoDeleteValues_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_AutoDeleteValues_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Update Löschen.
        '''</summary>
        Friend ReadOnly Property ItemProperty_AutoDeleteValues_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_AutoDeleteValues_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Am Ende werden die Items sortiert..
        '''</summary>
        Friend ReadOnly Property ItemProperty_AutoSortValues_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_AutoSortValues_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Update Sort.
        '''</summary>
        Friend ReadOnly Property ItemProperty_AutoSortValues_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_AutoSortValues_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt en Standard-Wert der Eigenschaft an..
        '''</summary>
        Friend ReadOnly Property ItemProperty_DefaultValue_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_DefaultValue_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Standartwert.
        '''</summary>
        Friend ReadOnly Property ItemProperty_DefaultValue_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_DefaultValue_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Umrandet das Original-Wert der Eigenschaft im Auswahlfenster..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Display_IsLineColor_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Display_IsLineColor_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Als Umrandungsfarbe darstellen.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Display_IsLineColor_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Display_IsLineColor_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt den Namen der Eigenschaft zurück..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Group_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Group_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gruppe - ItemProperty.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Group_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Group_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt an, in welchem Abstand die Properties im Auswahlfenster gruppiert werden..
        '''</summary>
        Friend ReadOnly Property ItemProperty_GroupEveryN_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_GroupEveryN_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gruppierung.
        '''</summary>
        Friend ReadOnly Property ItemProperty_GroupEveryN_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_GroupEveryN_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wenn keine Eigenschaften geladen wurden, dann kann die Filter Funktion während der Arbeit die Eigenschaft benutzen. Dies spart Speicherplatz und Ladezeit. Für allgemeine Filter kann eine zweite ItemProperty zugewiesen werden..
        '''</summary>
        Friend ReadOnly Property ItemProperty_IsForFilter_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_IsForFilter_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Eigenschaft für Filterung.
        '''</summary>
        Friend ReadOnly Property ItemProperty_IsForFilter_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_IsForFilter_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Item enthält noch Eigenschaften..
        '''</summary>
        Friend ReadOnly Property ItemProperty_List_CantDelete() As String
            Get
                Return ResourceManager.GetString("ItemProperty_List_CantDelete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Eigenschaft kann nicht gelöscht werden und ist im Itemtypen unbedingt erforderlich..
        '''</summary>
        Friend ReadOnly Property ItemProperty_List_CantDelete2() As String
            Get
                Return ResourceManager.GetString("ItemProperty_List_CantDelete2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Eigenschaft.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Name_Default() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Name_Default", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Jede Eigenschaft innerhalb eines Item muss durch einen eindeutigen Namen verfügen. Es dürfen keine zwei Eigenschaften mit dem gleichen Namen in einem Item aufgenommen sein..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Name_MustUnique() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Name_MustUnique", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt den Namen der Eigenschaft zurück..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Name_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Name_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name - Eigenschaft.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Name_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Name_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die Value-Eigenschaft muss auf Item beschränkt sein..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Parent_Converter_Unknown() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Parent_Converter_Unknown", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Definiert das dazughörige Item der Eigenschaft..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Parent_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Parent_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Item.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Parent_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Parent_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wenn das Auswahlfenster geöffnet wird kann automatisch die Filter Funktion aufgerufen werden, um nach speziellen Elementen zu suchen..
        '''</summary>
        Friend ReadOnly Property ItemProperty_ShowFilterOnStart_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_ShowFilterOnStart_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Filter anzeigen.
        '''</summary>
        Friend ReadOnly Property ItemProperty_ShowFilterOnStart_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_ShowFilterOnStart_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Symbolisiert ein Symbol der Eigenschaft..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Symbol_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Symbol_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Symbol - Eigenschaft.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Symbol_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Symbol_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Eine bereits existierende ItemProperty kann nicht verändert werden..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Type_CantChange() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Type_CantChange", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt den Subtyp der Eigenschaft an..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Type_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Type_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Subtyp - Eigenschaft.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Type_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Type_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Bei Aktion wird das Auswahlfenster um eine zweite Farbauswahl geöffnet..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Value_EditColor_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Value_EditColor_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Farbauswahl.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Value_EditColor_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Value_EditColor_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Bei Aktion wird das Auswahlfenster um ein Datumsfeld erweitert..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Value_EditDate_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Value_EditDate_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Datumsfeld.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Value_EditDate_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Value_EditDate_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gibt den Wert der Eigenschaft zurück..
        '''</summary>
        Friend ReadOnly Property ItemProperty_Value_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Value_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wert - Eigenschaft.
        '''</summary>
        Friend ReadOnly Property ItemProperty_Value_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_Value_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auskunft, ob die Eigenschaft bei der XML-Export-Funktuion in das Unterverzeichnis \dll kopiert wird..
        '''</summary>
        Friend ReadOnly Property ItemProperty_XMLItemExport_Exported_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_XMLItemExport_Exported_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wert wird zu XML exportiert.
        '''</summary>
        Friend ReadOnly Property ItemProperty_XMLItemExport_Exported_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_XMLItemExport_Exported_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auskunft, ob die Eigenschaft bei der XML-Export-Funktuion in der XML-Datei gespeichert wird..
        '''</summary>
        Friend ReadOnly Property ItemProperty_XMLPropExport_Exported_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemProperty_XMLPropExport_Exported_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wert wird als Eigenschaft zu XML exportiert.
        '''</summary>
        Friend ReadOnly Property ItemProperty_XMLPropExport_Exported_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemProperty_XMLPropExport_Exported_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ItemPropertyGroup enthält noch Eigenschaften..
        '''</summary>
        Friend ReadOnly Property ItemPropertyGroup_List_CantDelete() As String
            Get
                Return ResourceManager.GetString("ItemPropertyGroup_List_CantDelete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Eigenschaftsgruppe.
        '''</summary>
        Friend ReadOnly Property ItemPropertyGroup_Name_Default() As String
            Get
                Return ResourceManager.GetString("ItemPropertyGroup_Name_Default", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Zu jeder ItemPropertyGroup muss ein eindeutigen Namen innerhalb von einem Item verfügen. Mehrere Gruppen mit dem gleichen Namen können nicht innerhalb eines Items aufgenommen werden..
        '''</summary>
        Friend ReadOnly Property ItemPropertyGroup_Name_MustUnique() As String
            Get
                Return ResourceManager.GetString("ItemPropertyGroup_Name_MustUnique", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Repräsentiert den Namen der Eigenschaftsgruppe..
        '''</summary>
        Friend ReadOnly Property ItemPropertyGroup_Name_PROPDesc() As String
            Get
                Return ResourceManager.GetString("ItemPropertyGroup_Name_PROPDesc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name - ItemPropertyGroup.
        '''</summary>
        Friend ReadOnly Property ItemPropertyGroup_Name_PROPName() As String
            Get
                Return ResourceManager.GetString("ItemPropertyGroup_Name_PROPName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Farbe.
        '''</summary>
        Friend ReadOnly Property ItemPropertyTypes_Type_Colour() As String
            Get
                Return ResourceManager.GetString("ItemPropertyTypes_Type_Colour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Datum.
        '''</summary>
        Friend ReadOnly Property ItemPropertyTypes_Type_Date() As String
            Get
                Return ResourceManager.GetString("ItemPropertyTypes_Type_Date", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Kommazahl.
        '''</summary>
        Friend ReadOnly Property ItemPropertyTypes_Type_Double() As String
            Get
                Return ResourceManager.GetString("ItemPropertyTypes_Type_Double", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ganzzahl.
        '''</summary>
        Friend ReadOnly Property ItemPropertyTypes_Type_Integer() As String
            Get
                Return ResourceManager.GetString("ItemPropertyTypes_Type_Integer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Währung.
        '''</summary>
        Friend ReadOnly Property ItemPropertyTypes_Type_Money() As String
            Get
                Return ResourceManager.GetString("ItemPropertyTypes_Type_Money", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text.
        '''</summary>
        Friend ReadOnly Property ItemPropertyTypes_Type_String() As String
            Get
                Return ResourceManager.GetString("ItemPropertyTypes_Type_String", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ItemValue kann nicht gelöscht werden. Es wird sonst ein jeweiliges &quot;Values&quot;-Objekt entfernt, welches als Array in einem Item-Knoten abgelegt ist..
        '''</summary>
        Friend ReadOnly Property ItemValue_List_Delete1() As String
            Get
                Return ResourceManager.GetString("ItemValue_List_Delete1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ItemValue kann nicht direkt gelöscht werden, sondern durch Zuweisung einer Eigenschaft des Item mit dem dazugehörigen Property-Wert..
        '''</summary>
        Friend ReadOnly Property ItemValue_List_Delete2() As String
            Get
                Return ResourceManager.GetString("ItemValue_List_Delete2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Das Value von ItemValue darf kein Backslash (\) ethalten..
        '''</summary>
        Friend ReadOnly Property ItemValue_Value_NoBackslash() As String
            Get
                Return ResourceManager.GetString("ItemValue_Value_NoBackslash", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Der Wert muss innerhalb des Itemtpen eindeutig sein und darf somit nicht mehrfach vergeben werden..
        '''</summary>
        Friend ReadOnly Property ItemValue_Value_Unique() As String
            Get
                Return ResourceManager.GetString("ItemValue_Value_Unique", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Additional.
        '''</summary>
        Friend ReadOnly Property PROP_AdditionalGroup() As String
            Get
                Return ResourceManager.GetString("PROP_AdditionalGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erscheinungsbild.
        '''</summary>
        Friend ReadOnly Property PROP_Appearance() As String
            Get
                Return ResourceManager.GetString("PROP_Appearance", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Design.
        '''</summary>
        Friend ReadOnly Property PROP_Design() As String
            Get
                Return ResourceManager.GetString("PROP_Design", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Anzeige.
        '''</summary>
        Friend ReadOnly Property PROP_Display() As String
            Get
                Return ResourceManager.GetString("PROP_Display", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Export.
        '''</summary>
        Friend ReadOnly Property PROP_ExportGroup() As String
            Get
                Return ResourceManager.GetString("PROP_ExportGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Allgemein.
        '''</summary>
        Friend ReadOnly Property PROP_MainGroup() As String
            Get
                Return ResourceManager.GetString("PROP_MainGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Randabstand.
        '''</summary>
        Friend ReadOnly Property PROP_Margin() As String
            Get
                Return ResourceManager.GetString("PROP_Margin", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Größe / Position.
        '''</summary>
        Friend ReadOnly Property PROP_SizePosition() As String
            Get
                Return ResourceManager.GetString("PROP_SizePosition", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Eigener Editor.
        '''</summary>
        Friend ReadOnly Property PROP_SpecialEditors() As String
            Get
                Return ResourceManager.GetString("PROP_SpecialEditors", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hintergrundrechnenlinien in X- und Y-Achsenrichtung anzeigen..
        '''</summary>
        Friend ReadOnly Property Report_GridOn_Desc() As String
            Get
                Return ResourceManager.GetString("Report_GridOn_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ein.
        '''</summary>
        Friend ReadOnly Property Report_GridOn_Name() As String
            Get
                Return ResourceManager.GetString("Report_GridOn_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abstand der Hintergrundrechnenlinien in X-Richtung..
        '''</summary>
        Friend ReadOnly Property Report_GridX_Desc() As String
            Get
                Return ResourceManager.GetString("Report_GridX_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Raster X.
        '''</summary>
        Friend ReadOnly Property Report_GridX_Name() As String
            Get
                Return ResourceManager.GetString("Report_GridX_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abstand der Hintergrundrechnenlinien in Y-Richtung..
        '''</summary>
        Friend ReadOnly Property Report_GridY_Desc() As String
            Get
                Return ResourceManager.GetString("Report_GridY_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Raster Y.
        '''</summary>
        Friend ReadOnly Property Report_GridY_Name() As String
            Get
                Return ResourceManager.GetString("Report_GridY_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Auswahl, ob die DIN-A4 im Quer- oder Hochformat gedruckt wird..
        '''</summary>
        Friend ReadOnly Property Report_Landscape_Desc() As String
            Get
                Return ResourceManager.GetString("Report_Landscape_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Querformat.
        '''</summary>
        Friend ReadOnly Property Report_Landscape_Name() As String
            Get
                Return ResourceManager.GetString("Report_Landscape_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erlaubter Bereich, welcher für den unteren Rand der Druckausgabe nicht bedruckt wird..
        '''</summary>
        Friend ReadOnly Property Report_Margin_Bottom_Desc() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Bottom_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unten.
        '''</summary>
        Friend ReadOnly Property Report_Margin_Bottom_Name() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Bottom_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erlaubter Bereich, welcher für den linken Rand der Druckausgabe nicht bedruckt wird..
        '''</summary>
        Friend ReadOnly Property Report_Margin_Left_Desc() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Left_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Links.
        '''</summary>
        Friend ReadOnly Property Report_Margin_Left_Name() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Left_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erlaubter Bereich, welcher für den rechten Rand der Druckausgabe nicht bedruckt wird..
        '''</summary>
        Friend ReadOnly Property Report_Margin_Right_Desc() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Right_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Rechts.
        '''</summary>
        Friend ReadOnly Property Report_Margin_Right_Name() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Right_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erlaubter Bereich, welcher für den oberen Rand der Druckausgabe nicht bedruckt wird..
        '''</summary>
        Friend ReadOnly Property Report_Margin_Top_Desc() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Top_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Oben.
        '''</summary>
        Friend ReadOnly Property Report_Margin_Top_Name() As String
            Get
                Return ResourceManager.GetString("Report_Margin_Top_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name des Druckprotokolls..
        '''</summary>
        Friend ReadOnly Property Report_Name_Desc() As String
            Get
                Return ResourceManager.GetString("Report_Name_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend ReadOnly Property Report_Name_Name() As String
            Get
                Return ResourceManager.GetString("Report_Name_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Jede Bind-Element darf nur einmal an Report gebunden werden. Ansonsten sieht man immer dasselbe Ergebnis in der Druckausgabe..
        '''</summary>
        Friend ReadOnly Property ReportBindings_MustBeUnique() As String
            Get
                Return ResourceManager.GetString("ReportBindings_MustBeUnique", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Bei Druckausgabe in absteigender Reihenfolge sortieren..
        '''</summary>
        Friend ReadOnly Property ReportGroupField_Descending_Desc() As String
            Get
                Return ResourceManager.GetString("ReportGroupField_Descending_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Absteigend.
        '''</summary>
        Friend ReadOnly Property ReportGroupField_Descending_Name() As String
            Get
                Return ResourceManager.GetString("ReportGroupField_Descending_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Farbe der Umrandung setzen..
        '''</summary>
        Friend ReadOnly Property ReportItem_BorderColor_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_BorderColor_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Umrandungsfarbe.
        '''</summary>
        Friend ReadOnly Property ReportItem_BorderColor_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_BorderColor_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Farbe des Hintergrundes setzen..
        '''</summary>
        Friend ReadOnly Property ReportItem_FillColor1_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_FillColor1_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Füllfarbe 1.
        '''</summary>
        Friend ReadOnly Property ReportItem_FillColor1_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_FillColor1_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Farbe des Hintergrundes setzen..
        '''</summary>
        Friend ReadOnly Property ReportItem_FillColor2_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_FillColor2_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Füllfarbe 2.
        '''</summary>
        Friend ReadOnly Property ReportItem_FillColor2_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_FillColor2_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Oberfläche ausfüllen..
        '''</summary>
        Friend ReadOnly Property ReportItem_Filled_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Filled_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Füllung.
        '''</summary>
        Friend ReadOnly Property ReportItem_Filled_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Filled_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Art der Füllung der Oberfläche..
        '''</summary>
        Friend ReadOnly Property ReportItem_FillMode_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_FillMode_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Füllmodus.
        '''</summary>
        Friend ReadOnly Property ReportItem_FillMode_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_FillMode_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Höhe des Rahmen einstellen..
        '''</summary>
        Friend ReadOnly Property ReportItem_Heigth_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Heigth_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Höhe.
        '''</summary>
        Friend ReadOnly Property ReportItem_Heigth_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Heigth_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Existierende ItemProperty wird gedruck..
        '''</summary>
        Friend ReadOnly Property ReportItem_ItemPropertyName_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_ItemPropertyName_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Itemeigenschaft.
        '''</summary>
        Friend ReadOnly Property ReportItem_ItemPropertyName_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_ItemPropertyName_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name des Elementes..
        '''</summary>
        Friend ReadOnly Property ReportItem_Name_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Name_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Elementname.
        '''</summary>
        Friend ReadOnly Property ReportItem_Name_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Name_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text, welchen man statisch drucken will..
        '''</summary>
        Friend ReadOnly Property ReportItem_Text_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Text_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Statischer Text.
        '''</summary>
        Friend ReadOnly Property ReportItem_Text_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Text_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text in Fettschrift..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextBold_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextBold_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fettschrift.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextBold_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextBold_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Textfarbe1..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextColor1_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextColor1_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Textfarbe 1.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextColor1_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextColor1_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Textfarbe 2.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextColor2_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextColor2_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Textfarbe 2.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextColor2_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextColor2_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Art der Textfüllung..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextFillMode_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextFillMode_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Textfüllung.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextFillMode_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextFillMode_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Art der Schriftart..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextFontName_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextFontName_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Schriftart.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextFontName_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextFontName_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Schriftgröße..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextFontSize_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextFontSize_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Schriftgröße.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextFontSize_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextFontSize_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text kursiv drucken..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextItalic_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextItalic_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Kursiv.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextItalic_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextItalic_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text druchstreichen..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextStrikeout_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextStrikeout_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Durchstreichen.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextStrikeout_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextStrikeout_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text unterstreichen..
        '''</summary>
        Friend ReadOnly Property ReportItem_TextUnderline_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextUnderline_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unterstreichen.
        '''</summary>
        Friend ReadOnly Property ReportItem_TextUnderline_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_TextUnderline_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sichtbarkeit des Elementes..
        '''</summary>
        Friend ReadOnly Property ReportItem_Visible_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Visible_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sichtbarkeit.
        '''</summary>
        Friend ReadOnly Property ReportItem_Visible_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Visible_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Breite des Rahmen einstellen..
        '''</summary>
        Friend ReadOnly Property ReportItem_Width_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Width_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Breite.
        '''</summary>
        Friend ReadOnly Property ReportItem_Width_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Width_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Koordinate des Rahmen in X-Richtung einstellen..
        '''</summary>
        Friend ReadOnly Property ReportItem_X_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_X_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to X-Koordinate.
        '''</summary>
        Friend ReadOnly Property ReportItem_X_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_X_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Koordinate des Rahmen in Y-Richtung einstellen..
        '''</summary>
        Friend ReadOnly Property ReportItem_Y_Desc() As String
            Get
                Return ResourceManager.GetString("ReportItem_Y_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Y-Koordinate.
        '''</summary>
        Friend ReadOnly Property ReportItem_Y_Name() As String
            Get
                Return ResourceManager.GetString("ReportItem_Y_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Balkenhöhe in cm einstellen..
        '''</summary>
        Friend ReadOnly Property ReportSection_Height_Desc() As String
            Get
                Return ResourceManager.GetString("ReportSection_Height_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sektionshöhe.
        '''</summary>
        Friend ReadOnly Property ReportSection_Height_Name() As String
            Get
                Return ResourceManager.GetString("ReportSection_Height_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sektionsname der Druckausgabe..
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_Desc() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_Desc", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to GroupFooter.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_GroupFooter() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_GroupFooter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to GroupHeader.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_GroupHeader() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_GroupHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to MainSection.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_MainSection() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_MainSection", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sektionsname.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_Name() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PageFooter.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_PageFooter() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_PageFooter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PageHeader.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_PageHeader() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_PageHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ReportFooter.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_ReportFooter() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_ReportFooter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ReportHeader.
        '''</summary>
        Friend ReadOnly Property ReportSection_Name_ReportHeader() As String
            Get
                Return ResourceManager.GetString("ReportSection_Name_ReportHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Farbe.
        '''</summary>
        Friend ReadOnly Property RowColor_PropertyName() As String
            Get
                Return ResourceManager.GetString("RowColor_PropertyName", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
