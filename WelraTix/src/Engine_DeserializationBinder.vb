Imports System.Runtime.Serialization

Public Class Engine_DeserializationBinder
  Inherits SerializationBinder

  ''' <summary>
  ''' Called for each stored type. Renamed type names, including a nested type (joined with +) and
  ''' an array type, are rewritten to their current names. Any other name passes through unchanged.
  ''' </summary>
  Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
    Select Case typeName
      Case "WelraTix.AutoPrzejazd"
        typeName = "WelraTix.AutoRun"
      Case "WelraTix.AutoPrzejazd_Blok"
        typeName = "WelraTix.AutoRun_Block"
      Case "WelraTix.DccEngine_Parametry"
        typeName = "WelraTix.Parameters"
      Case "WelraTix.EngineMiejsceProfilowania"
        typeName = "WelraTix.ProfillingPlace"
      Case "WelraTix.EnginePrzebieg"
        typeName = "WelraTix.Route"
      Case "WelraTix.EnginePrzebiegElement"
        typeName = "WelraTix.RouteNode"
      Case "WelraTix.EngineSkala"
        typeName = "WelraTix.Scale"
      Case "WelraTix.PlanszaBlok"
        typeName = "WelraTix.Block"
      Case "WelraTix.PlanszaElementBaza"
        typeName = "WelraTix.CellBase"
      Case "WelraTix.PlanszaElementBaza[]"
        typeName = "WelraTix.CellBase[]"
      Case "WelraTix.PlanszaMatryca"
        typeName = "WelraTix.Sheet"
      Case "WelraTix.PlanszaSemafor"
        typeName = "WelraTix.Semaphore"
      Case "WelraTix.PlanszaUrzadzenie"
        typeName = "WelraTix.Device"
      Case "WelraTix.PlanszaZwrotnica"
        typeName = "WelraTix.Switch"
      Case "WelraTix.Lokomotywa"
        typeName = "WelraTix.Train"
      Case "WelraTix.Lokomotywa+Funkcje_Rodzaje"
        typeName = "WelraTix.Train+FunctionTypes"
      Case "WelraTix.Lokomotywa+CVElement"
        typeName = "WelraTix.Train+CVItem"
      Case "WelraTix.Lokomotywa_List"
        typeName = "WelraTix.Train_List"
    End Select
    ' The assembly name is kept as stored. For example, WelraTix.Lokomotywa+CVElement is looked up
    ' as WelraTix.Train+CVItem in that same assembly. Type.GetType returns Nothing when it finds
    ' no match.
    Dim FoundType As Type = Type.GetType(typeName & ", " & assemblyName)
    If FoundType Is Nothing Then
      ' Fails with the rewritten type name and the assembly name, so a rename missing from the
      ' table above shows up by name.
      Throw New ApplicationException("Internal error: Not converted type: " & typeName & ", " & assemblyName)
    End If
    Return FoundType
  End Function
End Class
