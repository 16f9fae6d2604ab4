''' <summary>
''' Holds one enumeration that gives each help topic a pair of numeric IDs: a base value (1000, then
''' 1010 to 1022 in no particular order) and an _EN counterpart. The _EN values run from 1023 to
''' 1036, one per topic, in the order the topics are declared.
''' </summary>
Public Module ExportIds
    ''' <summary>
    '''  Export IDs for the help topics.
    ''' </summary>
    Public Enum HelpTopicIds
        HELP__START = 1000
        HELP__START_EN = 1023
        HELP_AUTOPRZEJAZDY = 1011
        HELP_AUTOPRZEJAZDY_EN = 1024
        HELP_BLOKI = 1013
        HELP_BLOKI_EN = 1025
        HELP_ELEMENTYDCC = 1019
        HELP_ELEMENTYDCC_EN = 1026
        HELP_LOKOMOTYWY = 1020
        HELP_LOKOMOTYWY_EN = 1027
        HELP_PARAMETRY = 1012
        HELP_PARAMETRY_EN = 1028
        HELP_PLANSZE = 1017
        HELP_PLANSZE_EN = 1029
        HELP_PROFILOWANIE = 1014
        HELP_PROFILOWANIE_EN = 1030
        HELP_PROGRAMOWANIE = 1010
        HELP_PROGRAMOWANIE_EN = 1031
        HELP_SEMAFOR = 1015
        HELP_SEMAFOR_EN = 1032
        HELP_SKALE = 1021
        HELP_SKALE_EN = 1033
        HELP_SYSTEMYDCC = 1022
        HELP_SYSTEMYDCC_EN = 1034
        HELP_URZADZENIA = 1016
        HELP_URZADZENIA_EN = 1035
        HELP_ZWROTNICA = 1018
        HELP_ZWROTNICA_EN = 1036
    End Enum
End Module
