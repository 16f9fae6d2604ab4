' Keeps the timetables of one DccEngine, which must be given at construction and is serialized
' with the list. The engine drives the list through OnEvery1Sek, which samples the engine clock
' and passes each new tenth of a second to the running timetables. The bulk methods apply start,
' stop, pause and resume to every entry. New entries get a generated unused name, and removing an
' entry clears references to it from timetable nodes.
Imports System.ComponentModel
Imports CydaRio

<Serializable()> _
Public Class TimeTable_List
    Inherits Util_BindingList(Of TimeTable)
    Implements System.Runtime.Serialization.ISerializable

#Region " Fields "

  Private _Engine As DccEngine
  Public ReadOnly Property Engine() As DccEngine
    Get
      Return _Engine
    End Get
  End Property

  ''' <summary>
  ''' Time of the last forwarded tick, down to tenths of a second. All five fields start at zero.
  ''' </summary>
  Private LastDay As Integer
  Private LastHour As Integer
  Private LastMin As Integer
  Private LastSec As Integer
  Private LastMSec As Integer

#End Region

  Public Sub New(ByVal Parent As DccEngine)
    If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")
    _Engine = Parent
  End Sub

  Protected Sub New( _
    ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)

    MyBase.LoadFrom(info)

    Dim Wersja As Integer = CType(info.GetInt32("Wersja2"), Integer)

    Me._Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
  End Sub

  Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    MyBase.SaveTo(info)
    info.AddValue("Engine", Me.Engine)
    info.AddValue("Wersja2", 1)
  End Sub

  ''' <summary>
  ''' Tries the resource name followed by 1, then 2 and so on, taking the first name no entry uses.
  ''' For example, with 1 and 2 taken it picks 3.
  ''' </summary>
  Protected Overrides Function AddNewCore() As Object
    Dim Result As New TimeTable(Me)

    Dim Name As String
    Dim Count As Integer = 1
    Do
      Name = My.Resources.TimeTable_Name & " " & Count
      Dim Ok As Boolean = True
      For Each l1 As TimeTable In Me.Items
        If Name = l1.Name Then
          Ok = False
          Exit For
        End If
      Next
      If Ok Then Exit Do
      Count += 1
    Loop
    Result.Name = Name

    Return Result
  End Function

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    If index >= 0 And index < Me.Count Then
      Dim Item As TimeTable = Me.Item(index)
      If Item IsNot Nothing Then
        ' Every node of every timetable in the engine is scanned, so that no node keeps pointing
        ' at the removed timetable.
        For Each tt As TimeTable In Me.Engine.TimeTables
          For Each ttn As TimeTableNode In tt.Nodes
            If ttn.TimeTableRef Is Item Then
              ttn.TimeTableRef = Nothing
            End If
          Next
        Next
      End If
    End If
    MyBase.RemoveItem(index)
  End Sub

  Public Function ItemByName(ByVal Name As String) As TimeTable
    For Each tt As TimeTable In Me.Items
      ' The match ignores case under the current culture and the first match wins. An unknown name
      ' throws instead of returning Nothing.
      If System.String.Equals(tt.Name, Name, StringComparison.CurrentCultureIgnoreCase) Then Return tt
    Next
    Throw New ApplicationException("Unknown Timetable: " & Name)
  End Function

  Friend Sub OnEvery1Sek()
    If Me.Count = 0 Then Exit Sub

    Dim Now As Date = Engine.Clock_CurrTime
    Dim Day As Integer = Now.Day
    Dim Hour As Integer = Now.Hour
    Dim Min As Integer = Now.Minute
    Dim Sec As Integer = Now.Second
    ' Tenths of a second. CInt rounds, so 949 ms gives 9 and 950 ms gives 10, for a range of 0 to
    ' 10.
    Dim MSec As Integer = CInt(Now.Millisecond / 100)

    If Day <> LastDay OrElse Hour <> LastHour OrElse Min <> LastMin OrElse Sec <> LastSec OrElse MSec <> LastMSec Then
      Dim NewMinuteReached As Boolean = False
      ' True whenever the whole second changed, and false when only the tenth changed.
      If Day <> LastDay OrElse Hour <> LastHour OrElse Min <> LastMin OrElse Sec <> LastSec Then
        NewMinuteReached = True
      End If
      LastDay = Day
      LastHour = Hour
      LastMin = Min
      LastSec = Sec
      LastMSec = MSec

      For Each tt As TimeTable In Engine.TimeTables
        If tt.Status = TimeTable.Statuses.Running Then
          ' A True result ends the loop, so later timetables miss this tick.
          If tt.OnEvery01Sek(Now, NewMinuteReached) Then Return
        End If
      Next
    End If
  End Sub

  Public Sub DoSTARTAll()
    For Each tt As TimeTable In Me
      tt.DoSTART(False)
    Next
  End Sub

  Public Sub DoSTOPAll()
    For Each tt As TimeTable In Me
      tt.DoSTOP()
    Next
  End Sub

  Public Sub DoPAUSEAll(ByVal AlsoTrain As Boolean)
    For Each tt As TimeTable In Me
      tt.DoPAUSE(True, AlsoTrain)
    Next
  End Sub
  Public Sub DoRESUMEAll(ByVal AlsoTrain As Boolean)
    For Each tt As TimeTable In Me
      ' Only paused timetables are restarted; the others are left as they are.
      If tt.Status = TimeTable.Statuses.Paused Then tt.DoSTART(AlsoTrain)
    Next
  End Sub

  Public Sub ClearStartAndRunningTime()
    For Each tt As TimeTable In Me
      If tt.Status = TimeTable.Statuses.Paused Then
        tt.StartTime = Nothing
        tt.RunningTime = Nothing
      End If
    Next
  End Sub


End Class
