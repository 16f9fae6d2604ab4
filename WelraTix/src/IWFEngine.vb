' Engine contract for WFEvent objects: prepare new events, react to name changes, upgrade events,
' compile or cancel all of them for a DccEngine, report through a BackgroundWorker, and run single
' events or lists.
Imports System.ComponentModel
Imports System.Threading

Public Interface IWFEngine
    Sub InitNewEvent(ByVal evnt As WFEvent)
    Sub AfterNameChanges(ByVal cfg As WFEvent)

    Sub UpgradeEvent(ByVal e As WFEvent)

    Sub CompileAll(ByVal Engine As DccEngine, ByVal ReportingChannel As BackgroundWorker)
    Sub CancelAll(ByVal engine As DccEngine)

    Sub RunEventList(ByVal l As WFEvent_List, ByVal DoneCallback As SendOrPostCallback, ByVal ctx As WelraTix.WFEventContext)
    Sub RunEvent(ByVal cfg As WFEvent, ByVal ctx As WelraTix.WFEventContext)
End Interface
