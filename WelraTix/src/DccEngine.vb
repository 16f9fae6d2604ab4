Imports CydaRio.GeneralTools2
Imports System.Threading
Imports System.Xml
Imports System.IO
Imports System.Runtime.Serialization

<Serializable()> Partial Public Class DccEngine
    Implements System.Runtime.Serialization.ISerializable
    Implements IDisposable

    Public Function isRemoteMode() As Boolean
        Return RemoteClient IsNot Nothing
    End Function

    'Variables specific for client in remote mode (to send messages to the server)
    Private m_RemoteClient As IRemoteClient
    Public Property RemoteClient() As IRemoteClient
        Get
            Return m_RemoteClient
        End Get
        Friend Set(ByVal value As IRemoteClient)
            m_RemoteClient = value
        End Set
    End Property

    Private RemoteClient_ToServerQueue As New Queue(Of IRemoteClient.ClientToServerMessage)
    Private RemoteClient_ToServerThread As Threading.Thread
    Private RemoteClient_ToServerSignal As New Threading.AutoResetEvent(False)

    Public Shared Function RemoteClient_START(ByVal client As IRemoteClient) As DccEngine
        Dim e = client.Init
        e.RemoteClient = client
        Try
            AddHandler client.OnMessageFromServer, AddressOf e.MessageFromServer
            client.Connect()

            'Thread for sending messages to server
            e.RemoteClient_ToServerThread = New Threading.Thread(AddressOf e.RemoteClient_toServerThreadProc)
            e.RemoteClient_ToServerThread.Name = "RemoteClient toServerPomp Thread"
            e.RemoteClient_ToServerThread.Start()

        Catch ex As Exception
            e.RemoteClient_STOP()
            Throw
        End Try
        Return e
    End Function

    Public Sub RemoteClient_STOP()
        If isRemoteMode() Then
            RemoveHandler RemoteClient.OnMessageFromServer, AddressOf MessageFromServer
            If RemoteClient_ToServerThread IsNot Nothing AndAlso RemoteClient_ToServerThread.ThreadState <> Threading.ThreadState.Unstarted Then
                RemoteClient_SendOperationToServer( _
                    New IRemoteClient.ClientToServerMessage( _
                        IRemoteClient.ClientToServerMessage.Operations.ClearAndEndQueue))
                RemoteClient_ToServerThread.Join(100)
                RemoteClient_ToServerThread.Abort()
            End If
            RemoteClient_ToServerThread = Nothing
            RemoteClient.Disconnect()
        End If
    End Sub

    'Send operations (from UI) to RemoteServer to run in different thread
    Friend Sub RemoteClient_SendOperationToServer(ByVal itm As IRemoteClient.ClientToServerMessage)
        SyncLock RemoteClient_ToServerQueue
            If itm.Operation = IRemoteClient.ClientToServerMessage.Operations.ClearAndEndQueue Then
                RemoteClient_ToServerQueue.Clear()
            End If
            Dim fAdd As Boolean = True
            For Each i As IRemoteClient.ClientToServerMessage In RemoteClient_ToServerQueue
                If itm.IsEqual(i) Then
                    itm.CopyTo(i)
                    fAdd = False
                    Exit For
                End If
            Next
            If fAdd Then
                RemoteClient_ToServerQueue.Enqueue(itm)
                RemoteClient_ToServerSignal.Set()
            End If
        End SyncLock
    End Sub

    'Thread procedure to send objects from RemoteClient_SendOperationToServer to RemoteServer
    Private Sub RemoteClient_toServerThreadProc()
        Try
            While True
                RemoteClient_ToServerSignal.WaitOne()
                While True
                    Dim itm As IRemoteClient.ClientToServerMessage = Nothing
                    SyncLock RemoteClient_ToServerQueue
                        If RemoteClient_ToServerQueue.Count > 0 Then itm = RemoteClient_ToServerQueue.Dequeue()
                    End SyncLock
                    If itm Is Nothing OrElse itm.Operation = IRemoteClient.ClientToServerMessage.Operations.ClearAndEndQueue Then Exit While
                    Try
                        '// send to server
                        RemoteClient.SendToServer(itm)
                        If itm.callback IsNot Nothing Then itm.callback.CallCallback()

                    Catch ex As Exception
                        If itm.callback IsNot Nothing Then
                            itm.callback.CallCallback(Nothing, ex)
                        Else
                            Log_Exception(ex, "RemoteClient: SentToServer")
                        End If
                    End Try
                End While
            End While
        Catch ex As ThreadAbortException
            'Interrupted by Abort
        Catch ex As Exception
            Log_Exception(ex, "RemoteClient: toServerThreadProc")
        End Try
    End Sub

    Private Sub MessageFromServer(ByVal itm As IRemoteClient.ClientToServerMessage)
        itm.WaitForEnd_Signal = New Threading.AutoResetEvent(False)
        SynchContx.Post(AddressOf MessageFromServer2, itm)
        itm.WaitForEnd_Signal.WaitOne(0)
    End Sub

    Private Sub MessageFromServer2(ByVal itm As IRemoteClient.ClientToServerMessage)
        Dim callback As New EndOfJobCallback( _
                    Nothing, _
                    AddressOf MessageFromServerEnd)
        callback.Param = itm
        Try
            Dim ServerCtx As New IRemoteClient.ServerClientCtx(True)
            SRCP_Execute(itm, ServerCtx, callback)
        Catch ex As Exception
            Log_Exception(ex, "Processing info from SRCPClient")
            itm.WaitForEnd_Signal.Set()
        End Try
    End Sub

    Private Sub MessageFromServerEnd(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        If arg IsNot Nothing Then
            If arg.WasException IsNot Nothing Then Log_Exception(arg.WasException, "Processing info from SRCPClient")
            CType(arg.Param, IRemoteClient.ClientToServerMessage).WaitForEnd_Signal.Set()
        End If
    End Sub

    Private Clock_LastRealTime As Date
    Private Clock_LastTime As Date

    Private m_Clock_Running As Boolean = True
    Public Property Clock_IsRunning() As Boolean
        Get
            Return m_Clock_Running
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_Running Then
                Clock_FixTime()
                m_Clock_Running = value
                OnClockRunningChanges()
            End If
        End Set
    End Property

    Public Event AfterClockRunningChangesEvent(ByVal sender As Object, ByVal arg As EventArgs)
    Protected Overridable Sub OnClockRunningChanges()
        RaiseEvent AfterClockRunningChangesEvent(Me, New EventArgs())
    End Sub

    Private m_Clock_FX As Integer = 1
    ReadOnly Property Clock_FX() As Integer
        Get
            Return m_Clock_FX
        End Get
    End Property
    ReadOnly Property Clock_FY() As Integer
        Get
            Return m_Clock_FY
        End Get
    End Property
    Private m_Clock_FY As Integer = 1
    Public Sub Clock_SetFX_FY(ByVal Fx As Integer, ByVal Fy As Integer)
        If Fx <= 0 OrElse Fx > 100 OrElse Fy <= 0 OrElse Fy > 100 Then Throw New ArgumentException(My.Resources.Engine_Clock_SetFX_FY)
        If Fx <> m_Clock_FX OrElse Fy <> m_Clock_FY Then
            Clock_FixTime()
            m_Clock_FX = Fx
            m_Clock_FY = Fy
            Dirty = True
        End If
    End Sub

    Private m_Clock_OnStart_CurrTime As Boolean = True
    Public Property Clock_OnStart_CurrTime() As Boolean
        Get
            Return m_Clock_OnStart_CurrTime
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_OnStart_CurrTime Then
                m_Clock_OnStart_CurrTime = value
                Dirty = True
            End If
        End Set
    End Property
    Private m_Clock_OnStart_Time As TimeSpan
    Public Property Clock_OnStart_Time() As TimeSpan
        Get
            Return m_Clock_OnStart_Time
        End Get
        Set(ByVal value As TimeSpan)
            If m_Clock_OnStart_Time <> value Then
                m_Clock_OnStart_Time = value
                Dirty = True
            End If
        End Set
    End Property

    Private m_Clock_OnStart_CurrDate As Boolean = True
    Public Property Clock_OnStart_CurrDate() As Boolean
        Get
            Return m_Clock_OnStart_CurrDate
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_OnStart_CurrDate Then
                m_Clock_OnStart_CurrDate = value
                Dirty = True
            End If
        End Set
    End Property
    Private m_Clock_OnStart_Date As New Date(630822816000000000)
    Public Property Clock_OnStart_Date() As Date
        Get
            Return m_Clock_OnStart_Date
        End Get
        Set(ByVal value As Date)
            If m_Clock_OnStart_Date <> value Then
                m_Clock_OnStart_Date = value
                Dirty = True
            End If
        End Set
    End Property

    Private m_Clock_OnStart_Show As Boolean
    Public Property Clock_OnStart_Show() As Boolean
        Get
            Return m_Clock_OnStart_Show
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_OnStart_Show Then
                m_Clock_OnStart_Show = value
                Dirty = True
            End If
        End Set
    End Property

    Private m_Clock_StopIfDisconnected As Boolean
    Public Property Clock_StopIfDisconnected() As Boolean
        Get
            Return m_Clock_StopIfDisconnected
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_StopIfDisconnected Then
                m_Clock_StopIfDisconnected = value
                Dirty = True
            End If
        End Set
    End Property

    Private m_Clock_StopIfEmergencyStop As Boolean
    Public Property Clock_StopIfEmergencyStop() As Boolean
        Get
            Return m_Clock_StopIfEmergencyStop
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_StopIfEmergencyStop Then
                m_Clock_StopIfEmergencyStop = value
                Dirty = True
            End If
        End Set
    End Property

    Private m_Clock_Digital As Boolean
    Public Property Clock_Digital() As Boolean
        Get
            Return m_Clock_Digital
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Clock_Digital Then
                m_Clock_Digital = value
                Dirty = True
            End If
        End Set
    End Property

    Public Sub Clock_SetTime(ByVal Onlydate As Date, ByVal Onlytime As TimeSpan)
        Clock_CurrTime = Onlydate.Add(Onlytime)
    End Sub

    Private Sub Clock_Init()
        Dim StartDate As Date
        If Clock_OnStart_CurrDate Then
            StartDate = Date.Today
        Else
            StartDate = Clock_OnStart_Date
        End If
        Dim StartTime As TimeSpan
        If Clock_OnStart_CurrTime Then
            StartTime = Date.Now.Subtract(Date.Today)
        Else
            StartTime = Clock_OnStart_Time
        End If
        Clock_SetTime(StartDate, StartTime)
        Clock_IsRunning = Not Clock_StopIfDisconnected
    End Sub

    Private Sub Clock_FixTime()
        Try
            Dim RealNow As Date = Now
            If m_Clock_Running AndAlso RealNow >= Clock_LastRealTime Then
                Dim Seconds As Double = RealNow.Subtract(Clock_LastRealTime).TotalSeconds
                Clock_LastTime = Clock_LastTime.AddSeconds(Seconds * Clock_FX / Clock_FY)
            End If
            Clock_LastRealTime = RealNow
        Catch ex As Exception
            Log_Exception(ex, "ClockFix: ")
        End Try
    End Sub

    Public Property Clock_CurrTime() As Date
        Get
            Dim ret As Date
            If m_Clock_Running Then
                Dim RealNow As Date = Now
                If RealNow < Clock_LastRealTime Then
                    Clock_FixTime()
                    RealNow = Now
                End If
                Dim Elapsed As TimeSpan = RealNow.Subtract(Clock_LastRealTime)
                ret = Clock_LastTime.AddSeconds(Elapsed.TotalSeconds * Clock_FX / Clock_FY)
            Else
                ret = Clock_LastTime
            End If
            Return ret
        End Get
        Set(ByVal value As Date)
            Clock_LastRealTime = Now
            Clock_LastTime = value
        End Set
    End Property

    Private Const TIMER_TICKS As Long = 1000000
    Friend Const LIMIT_ElementyDCC As Integer = 10
    Friend Const LIMIT_Lokomotywy As Integer = 5
    Friend Const LIMIT_CzasMinut As Integer = 60

    Private m__EngineStatus As EngineStatus

    ''' <summary>
    ''' A log where event occurs or exception. It's set in Init. Can be null in the beginning, before call to Init
    ''' </summary>
    ''' <remarks>Doesn't need to be serialized or verified because it's set in Init and copied</remarks>
    <System.ComponentModel.Browsable(False)> Public Log As CydaRio.ILog
    Public Shared CurrentEngine As DccEngine
    <System.ComponentModel.Browsable(False)> Public ReadOnly Bob As BobEngine
    Private BobTime As Date
    Private BobLastTime As Date

    <System.ComponentModel.Browsable(False)> Public ReadOnly MainThread As System.Threading.Thread
    <System.ComponentModel.Browsable(False)> Public ReadOnly SynchContx As System.Threading.SynchronizationContext

    Private Timer1s_Counter As Integer
    Private Timer60s_Counter As Integer
    Private LastUpdateLok As Integer = -1

    Public Sub New()
        Dim s As System.Threading.SynchronizationContext
        MainThread = System.Threading.Thread.CurrentThread
        s = Threading.SynchronizationContext.Current
        If s Is Nothing Then s = New SynchronizationContext
        SynchContx = s

        Sheets = New Sheet(1) {}
        Sheets(0) = New Sheet(Me)
        Sheets(1) = New Sheet(Me)
        m_IsConnected = False
        DodajDomyslneSkale()
        Bob = BobEngine.Instance()
        BobTime = Date.Now
        BobLastTime = BobTime

        'Default Train Tab
        TrainTabs.Add(New Train_Tab(My.Resources.Train_Tab_FirstName))

        'Dirty handle
        Dirty = False
        AddHandler m_TrainTabs.ListChanged, AddressOf Common_ListChanged
        AddHandler m_TrainGroups.ListChanged, AddressOf Common_ListChanged

        'Clock
        Clock_Init()
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim s As System.Threading.SynchronizationContext
        MainThread = System.Threading.Thread.CurrentThread
        s = Threading.SynchronizationContext.Current
        If s Is Nothing Then s = New SynchronizationContext
        SynchContx = s

        Dim FileVersion As Integer
        FileVersion = info.GetInt32("Wersja")

        m_Systemy = CType(info.GetValue("Systemy", GetType(ArrayList)), ArrayList)
        m_Parameters = CType(info.GetValue("Parametry", GetType(Parameters)), Parameters)
        Sheets = CType(info.GetValue("Matryce", GetType(Sheet())), Sheet())
        If FileVersion >= 2 Then
            m_Blocks = CType(info.GetValue("Bloki", GetType(ArrayList)), ArrayList)
        End If
        If FileVersion < 3 Then
            DodajDomyslneSkale()
        Else
            mSkale = CType(info.GetValue("Skale", GetType(ArrayList)), ArrayList)
            m_DefaultScale = CType(info.GetValue("DomyslnaSkala", GetType(Scale)), Scale)
            mMiejscaProfilowania = CType(info.GetValue("MiejscaProfilowania", GetType(ArrayList)), ArrayList)
        End If
        If FileVersion >= 4 Then
            m_AutoRuns = CType(info.GetValue("AutoPrzejazdy", GetType(OurArrayList)), OurArrayList)
        End If
        If FileVersion >= 5 Then
            m_CVSets = CType(info.GetValue("CVSets", GetType(CVSet_List)), CVSet_List)

        End If
        If FileVersion < 6 Then
            m_LokomotywyOld = CType(info.GetValue("Lokomotywy", GetType(ArrayList)), ArrayList)
        Else
            m_Trains = CType(info.GetValue("Lokomotywy", GetType(Train_List)), Train_List)
        End If

        For k As Integer = m_Blocks.Count - 1 To 0 Step -1
            Dim BlokOld As Block = CType(m_Blocks(k), Block)
            If BlokOld IsNot Nothing AndAlso BlokOld.Cells.Count = 0 Then
                While BlokOld.AutoRun_Blocks.Count > 0
                    CType(BlokOld.AutoRun_Blocks(0), AutoRun_Block).AutoPrzejazd = Nothing
                End While
                BlokOld.Engine = Nothing
            End If
        Next

        If FileVersion >= 7 Then
            m_Events = CType(info.GetValue("Events", GetType(WFEvent_MasterList)), WFEvent_MasterList)
            m_GlobalVariables = CType(info.GetValue("Globals", GetType(WFGlobalVariable_List)), WFGlobalVariable_List)
        End If
        If FileVersion >= 8 Then
            m_Clock_FX = info.GetInt32("Clock_FX")
            m_Clock_FY = info.GetInt32("Clock_FY")
            m_Clock_OnStart_CurrTime = info.GetBoolean("Clock_OnStart_CurrTime")
            m_Clock_OnStart_Time = CType(info.GetValue("Clock_OnStart_Time", GetType(TimeSpan)), TimeSpan)
            m_Clock_OnStart_CurrDate = info.GetBoolean("Clock_OnStart_CurrDate")
            m_Clock_OnStart_Date = info.GetDateTime("Clock_OnStart_Date")
            m_Clock_OnStart_Show = info.GetBoolean("Clock_OnStart_Show")
            m_Clock_StopIfDisconnected = info.GetBoolean("Clock_StopIfDisconnected")
            m_Clock_StopIfEmergencyStop = info.GetBoolean("Clock_StopIfEmergencyStop")
        End If
        If FileVersion >= 9 Then
            m_Clock_Digital = info.GetBoolean("Clock_Digital")
        End If
        If FileVersion >= 10 Then
            m_Turntables = CType(info.GetValue("Turntables", GetType(TurntableList)), TurntableList)
        End If
        If FileVersion >= 11 Then
            m_TrainTabs = CType(info.GetValue("TrainTabs", GetType(Train_Tab_List)), Train_Tab_List)
        Else
            m_TrainTabs.Add(New Train_Tab(My.Resources.Train_Tab_FirstName))
            For Each trn In Trains
                If trn.TrainTab Is Nothing Then trn.TrainTab = TrainTabs(0)
            Next
        End If
        If FileVersion >= 12 Then
            m_Routes = CType(info.GetValue("Routes", GetType(RouteList)), RouteList)
        End If
        If FileVersion >= 13 Then
            m_TrainGroups = CType(info.GetValue("TrainGroups", GetType(TrainGroup_List)), TrainGroup_List)
        End If
        If FileVersion >= 14 Then
            _TimeTables = CType(info.GetValue("TimeTables", GetType(TimeTable_List)), TimeTable_List)
        End If

        'Dirty handle
        AddHandler m_TrainTabs.ListChanged, AddressOf Common_ListChanged
        AddHandler m_TrainGroups.ListChanged, AddressOf Common_ListChanged

        'Clock
        Clock_Init()

        m_IsConnected = False
        Dirty = False
        Bob = BobEngine.Instance()
        BobTime = Date.Now
        BobLastTime = BobTime
        If Bob.CheckLevel(0) Then
            Dim ElementyDCC_RazemWPlanszach As Integer = 0
            For Each System As SystemBaza In Systemy
                ElementyDCC_RazemWPlanszach += System.Elementy.Count
            Next
            If ElementyDCC_RazemWPlanszach > LIMIT_ElementyDCC Then Throw New ApplicationException(String.Format(My.Resources.Engine_DemoLimit1, LIMIT_ElementyDCC))
            If m_Trains.Count > LIMIT_Lokomotywy Then Throw New ApplicationException(String.Format(My.Resources.Engine_DemoLimit2, LIMIT_Lokomotywy))
        End If
    End Sub

    Private Sub DodajDomyslneSkale()
        Dim tmpSkala As Scale
        tmpSkala = New Scale("N", 160)
        tmpSkala.Engine = Me

        tmpSkala = New Scale("TT", 120)
        tmpSkala.Engine = Me
        tmpSkala = New Scale("H0", 87)
        tmpSkala.Engine = Me
        m_DefaultScale = tmpSkala
        tmpSkala = New Scale("0", 45)
        tmpSkala.Engine = Me
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Protected Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        If Bob.CheckLevel(0) Then
            Dim ElementyDCC_RazemWPlanszach As Integer = 0
            For Each System As SystemBaza In Systemy
                ElementyDCC_RazemWPlanszach += System.Elementy.Count
            Next
            If ElementyDCC_RazemWPlanszach > LIMIT_ElementyDCC Then Throw New ApplicationException(String.Format(My.Resources.Engine_DemoLimit1, LIMIT_ElementyDCC))
            If Trains.Count > LIMIT_Lokomotywy Then Throw New ApplicationException(String.Format(My.Resources.Engine_DemoLimit2, LIMIT_Lokomotywy))
        End If
        info.AddValue("Systemy", Systemy, GetType(ArrayList))
        info.AddValue("Parametry", Parameters, GetType(Parameters))
        info.AddValue("Lokomotywy", Trains, GetType(ArrayList))
        info.AddValue("Matryce", Sheets, GetType(Sheet()))
        info.AddValue("Bloki", m_Blocks)
        info.AddValue("Przebiegi", Nothing, GetType(List(Of Route)))
        info.AddValue("Skale", mSkale, GetType(ArrayList))
        info.AddValue("DomyslnaSkala", m_DefaultScale, GetType(Scale))
        info.AddValue("MiejscaProfilowania", mMiejscaProfilowania, GetType(ArrayList))
        info.AddValue("AutoPrzejazdy", m_AutoRuns, GetType(OurArrayList))
        info.AddValue("CVSets", m_CVSets, GetType(CVSet_List))
        info.AddValue("Events", m_Events, GetType(WFEvent_MasterList))
        info.AddValue("Globals", m_GlobalVariables, GetType(WFGlobalVariable_List))
        info.AddValue("Clock_FX", m_Clock_FX)
        info.AddValue("Clock_FY", m_Clock_FY)
        info.AddValue("Clock_OnStart_CurrTime", m_Clock_OnStart_CurrTime)
        info.AddValue("Clock_OnStart_Time", m_Clock_OnStart_Time, GetType(TimeSpan))
        info.AddValue("Clock_OnStart_CurrDate", m_Clock_OnStart_CurrDate)
        info.AddValue("Clock_OnStart_Date", m_Clock_OnStart_Date)
        info.AddValue("Clock_OnStart_Show", m_Clock_OnStart_Show)
        info.AddValue("Clock_StopIfDisconnected", m_Clock_StopIfDisconnected)
        info.AddValue("Clock_StopIfEmergencyStop", m_Clock_StopIfEmergencyStop)
        info.AddValue("Clock_Digital", m_Clock_Digital)
        info.AddValue("Turntables", m_Turntables, GetType(TurntableList))
        info.AddValue("TrainTabs", m_TrainTabs, GetType(Train_Tab_List))
        info.AddValue("Routes", m_Routes)
        info.AddValue("TrainGroups", m_TrainGroups, GetType(TrainGroup_List))
        info.AddValue("TimeTables", TimeTables, GetType(TimeTable_List))

        info.AddValue("Wersja", VERSION)
    End Sub

#Region "Save2XML"
    Public Sub SaveToXML(ByVal x As System.Xml.XmlWriter)
        x.WriteStartElement("Engine")
        x.WriteAttributeString("Version", XmlConvert.ToString(VERSION))

        x.WriteStartElement("Sheets")
        For Each sh In Sheets
            sh.SaveToXML(x)
        Next
        x.WriteEndElement()

        x.WriteStartElement("Blocks")
        For Each b As Block In Blocks
            b.SaveToXML(x)
        Next
        x.WriteEndElement()

        x.WriteEndElement()
    End Sub

    Public Sub SaveToXML(ByVal str As System.IO.Stream)
        Dim settings As New XmlWriterSettings
        With settings
            .Indent = True
            .IndentChars = "  "
        End With

        Using x = XmlWriter.Create(str, settings)
            x.WriteStartDocument()
            x.WriteStartElement("VelteVoFile")

            x.WriteStartElement("Configuration")

            Me.SaveToXML(x)

            x.WriteEndElement()
            x.WriteEndElement()
            x.WriteEndDocument()
            x.Flush()
            x.Close()
        End Using
    End Sub

#End Region
    '''<summary>
    ''' Load the Engine from a file - for backward support
    ''' </summary>
    ''' <param name="FileName">File to load from</param>
    Public Shared Function Load(ByVal FileName As String) As DccEngine
        Dim s As Stream
        s = Nothing
        Try
            s = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Load = Load(s)
        Finally
            If s IsNot Nothing Then s.Close()
        End Try
    End Function

    Public Shared Function Load(ByVal stream As Stream) As DccEngine
        Dim rets As DccEngine
        Dim rets2 As DccEngine
        Try
            Dim b As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            b.Binder = New Engine_DeserializationBinder
            rets = CType(b.Deserialize(stream), DccEngine)
            stream.Close()
            stream = Nothing
            For Each Bl As Block In rets.Blocks
                Bl.AfterEngineLoad()
            Next Bl
            For Each Lok In rets.Trains
                Lok.AfterEngineLoad()
            Next
            For Each sheet In rets.Sheets
                For Each cell As CellBase In sheet.Cells_List
                    cell.AfterEngineLoad()
                Next cell
            Next sheet
            rets.Dirty = False

            For k As Integer = rets.Events.Count - 1 To 0 Step -1
                Dim ev As WFEvent = rets.Events(k)
                If ev.List IsNot Nothing AndAlso ev.List.OwnerList Is Nothing Then
                    rets.Events.Remove(ev)
                End If
            Next k

            'Remove invalid lines
            For Each sh In rets.Sheets
                For k As Integer = sh.Shapes.Count - 1 To 0 Step -1
                    Dim shp As Shapes.ShapeBase = sh.Shapes(k)
                    If TypeOf shp Is Shapes.Shape_Lines AndAlso shp.Points.Count < 2 Then
                        sh.Shapes.Remove(shp)
                    End If
                Next k
            Next
            rets2 = rets
            Return rets2
        Catch Ex As Exception
            If Ex.InnerException IsNot Nothing Then
                Throw Ex.InnerException
            Else
                Throw
            End If
        End Try
    End Function

    ''' <summary>
    ''' Save the Engine to a file - for backward support
    ''' </summary>
    ''' <param name="FileName">File to save to</param>
    Public Sub Save(ByVal FileName As String)
        Dim TmpFile As String = FileName & ".tmp"
        If System.IO.File.Exists(TmpFile) Then System.IO.File.Delete(TmpFile)
        Dim s As Stream = New FileStream(TmpFile, FileMode.Create, FileAccess.Write, FileShare.None)
        Try
            Me.Save(s)
            s.Close()
        Catch ex As Exception
            s.Close()
            If System.IO.File.Exists(TmpFile) Then System.IO.File.Delete(TmpFile)
            Throw
        End Try
        Dim BakFile As String = FileName & ".bak"
        If System.IO.File.Exists(FileName) Then
            If System.IO.File.Exists(BakFile) Then System.IO.File.Delete(BakFile)
            System.IO.File.Move(FileName, BakFile)
        End If
        System.IO.File.Move(TmpFile, FileName)
    End Sub

    ''' <summary>
    ''' Save the Engine to a stream - for backward support
    ''' </summary>
    ''' <param name="stream">stream to save to</param>
    Public Sub Save(ByVal stream As Stream)
        Try
            Dim b As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            b.Serialize(stream, Me)
        Catch Ex As Exception
            If Ex.InnerException IsNot Nothing Then
                Throw Ex.InnerException
            Else
                Throw
            End If
        End Try
    End Sub

#Region "Save2XML_STAN"
    Public Sub SaveToXML_State(ByVal Filename As String)
        Dim setings As New XmlWriterSettings
        setings.Indent = True
        setings.CloseOutput = True
        setings.Encoding = System.Text.Encoding.Default
        Using x As XmlWriter = XmlWriter.Create(Filename, setings)
            SaveToXML_State(x)
            x.Close()
        End Using
    End Sub

    Public Sub SaveToXML_State(ByVal x As System.Xml.XmlWriter)
        x.WriteStartDocument()
        x.WriteStartElement("LastState")
        For Each Lok As Block In Blocks
            Lok.SaveToXML_State(x)
        Next
        For Each Lok In Turntables
            Lok.SaveToXML_State(x)
        Next
        x.WriteEndElement()
        x.WriteEndDocument()
    End Sub
    Public Sub LoadFromXML_State(ByVal FileName As String)
        Using x = XmlReader.Create(FileName)
            LoadFromXML_State(x)
            x.Close()
        End Using
    End Sub
    Public Sub LoadFromXML_State(ByVal x As XmlReader)
        x.ReadStartElement("LastState")
        If x.IsEmptyElement Then Exit Sub
        While x.NodeType <> XmlNodeType.EndElement AndAlso x.NodeType <> XmlNodeType.None
            If x.NodeType = XmlNodeType.Element Then
                Dim eln As String = x.Name
                Select Case eln
                    Case "Block"
                        Dim bn As String = x.GetAttribute("Name")
                        If bn IsNot Nothing Then
                            For Each Blok As Block In Blocks
                                If Blok.Name = bn Then
                                    Blok.LoadFromXML_State(x)
                                    GoTo ELSE_block
                                End If
                            Next Blok
                        End If
                    Case "TurnTable"
                        Dim bn As String = x.GetAttribute("Name")
                        If bn IsNot Nothing Then
                            For Each tt In Turntables
                                If tt.Name = bn Then
                                    tt.LoadFromXML_State(x)
                                    GoTo ELSE_block
                                End If
                            Next
                        End If
                End Select
            End If
ELSE_block: x.Skip()
        End While
    End Sub
#End Region

#Region "SAVE_LOAD Trains"
    Public Sub SaveToXML_Trains(ByVal FileName As String, ByVal Lok() As Train)
        Dim setings As New XmlWriterSettings
        setings.Indent = True
        setings.CloseOutput = True
        setings.Encoding = System.Text.Encoding.Default
        Using x As XmlWriter = XmlWriter.Create(FileName, setings)
            x.WriteStartDocument()
            x.WriteStartElement("Engines")
            If Lok Is Nothing Then
                For Each Loc As Train In Trains
                    Loc.SaveToXML(x)
                Next
            Else
                Dim LocX As Train
                For Each LocX In Lok
                    LocX.SaveToXML(x)
                Next
            End If
            x.WriteEndElement()
            x.WriteEndDocument()
            x.Close()
        End Using
    End Sub
    Public Sub LoadFromXML_Trains(ByVal FileName As String, ByVal Loki() As String)
        Dim BazaX As SystemBaza = Nothing
        For Each sys As SystemBaza In Systemy
            If sys.IsLocSupported() Then BazaX = sys : Exit For
        Next

        Using x As XmlReader = XmlReader.Create(FileName)
            x.ReadStartElement("Engines")
            If x.IsEmptyElement Then Exit Sub
            While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element AndAlso x.Name = "Engine" Then
                    Dim LokoNazwa As String
                    Dim LocFromRoster As Train = Nothing
                    LokoNazwa = x.GetAttribute("Name")
                    Dim CzyPotrzebna As Boolean
                    If LokoNazwa IsNot Nothing Then
                        'find Target Loc
                        For Each Loc As Train In Trains
                            If Loc.Name = LokoNazwa Then LocFromRoster = Loc
                        Next

                        'is the Loc requested
                        If Loki Is Nothing Then
                            CzyPotrzebna = True
                        Else
                            CzyPotrzebna = False
                            For Each LN In Loki
                                If LN = LokoNazwa Then CzyPotrzebna = True
                            Next
                        End If
                    Else
                        CzyPotrzebna = True
                    End If
                    If CzyPotrzebna Then
                        Train.LoadFromXML(x, Me, LocFromRoster, BazaX)
                    End If
                End If
                x.Skip()
            End While
            x.Close()
        End Using
    End Sub
#End Region

    Public Event OnShutdownEvent(ByVal caller As Object, ByVal arg As EventArgs)
    Protected Overridable Sub OnShutdown()
        RaiseEvent OnShutdownEvent(Me, New EventArgs())
    End Sub
    Private Enum EngineStatus
        BeforeInit
        AfterInit
        BeforeShutdown
        AfterShutdown
    End Enum

    ''' <summary>
    ''' Init the Engine: - called after Create or after load from file
    ''' </summary>
    ''' <param name="Log">Log - where events are saved to</param>
    Public Sub Init(ByVal Log As CydaRio.ILog, ByVal SetAsCurrent As Boolean)
        If m__EngineStatus <> EngineStatus.BeforeInit Then Throw New ApplicationException("Can't inited engine again!")
        Me.Log = Log
        Me.Timer = New Timer(Me)
        m__EngineStatus = EngineStatus.AfterInit
        If SetAsCurrent Then CurrentEngine = Me
        For Each Train In Trains
            Train.OnInit()
        Next Train
    End Sub

    ''' <summary>
    ''' Shutdown the Engine: - called before close application
    ''' </summary>
    Public Sub Shutdown()
        If m__EngineStatus = EngineStatus.AfterInit Then
            Try
                m__EngineStatus = EngineStatus.BeforeShutdown
                Try
                    DisconnectFromDCCSystems()
                Finally
                    Me.OnShutdown()
                    Me.Timer = Nothing
                End Try
            Finally
                m__EngineStatus = EngineStatus.AfterShutdown
            End Try
        End If
        For Each Train In Trains
            Train.BeforeShutdown()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shutdown()
    End Sub

    Private _Timer As Timer
    <ComponentModel.Browsable(False)> _
    Public Property Timer() As Timer
        Get
            Return _Timer
        End Get
        Set(ByVal Value As Timer)
            If _Timer IsNot Nothing Then
                _Timer.UsunWszystkie(Timer.TimerWpis.FlagList.Normal, New ApplicationException("Changing of timer property"))
            End If
            _Timer = Value
            If _Timer IsNot Nothing Then
                _Timer.Dodaj(New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal, AddressOf Timer01s), New TimeSpan(TIMER_TICKS))
            End If
        End Set
    End Property
    Private Const VERSION As Integer = 14

    Private Sub Timer01s(ByVal Wpis As Timer.TimerWpis, ByVal WasException As Exception)
        If WasException Is Nothing Then
            Timer1s_Counter += 1
            If Timer1s_Counter = 10 Then
                Timer1s_Counter = 0
                Timer60s_Counter += 1
                If Timer60s_Counter = 60 Then Timer60s_Counter = 0
            End If

            If _Timer IsNot Nothing Then _Timer.Dodaj(Wpis, New TimeSpan(TIMER_TICKS))

            Lok_UpdateEvery1s(Timer1s_Counter)

            If Timer1s_Counter = 0 Or Timer1s_Counter = 5 Then
                For Each Train In Trains
                    Train.Dist_CalcCurrent(False, True)
                Next
            End If


            If Timer1s_Counter = 2 Then
                For Each SYS As SystemBaza In Systemy
                    SYS.Wykonaj_Timer1s()
                Next
                Dim BobX As BobEngine = Me.Bob
                Dim TimeNow As DateTime = Date.Now()
                If TimeNow < BobLastTime OrElse TimeNow < BobTime OrElse TimeNow > BobTime.AddMinutes(60) Then
                    Dim DoSave As Boolean = True

                    'penalty for changing the system time
                    Dim ElementyDCC_RazemWPlanszach As Integer = 0
                    For Each Sys2 As SystemBaza In Systemy
                        ElementyDCC_RazemWPlanszach += Sys2.Elementy.Count
                    Next
                    If ElementyDCC_RazemWPlanszach > 0 Then
                        If Not BobX.CheckLevel(50) OrElse BobX.CheckLevel(150) OrElse BobX.CheckLevel(0) Then
                            Try
                                If Me.IsConnected Then
                                    If Me.PowerStatus = 0 Then Me.PowerStatus_Set(PowerStatuses.Status_1EmergencyStop, Nothing)
                                    Me.DisconnectFromDCCSystems()
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                System.AppDomain.Unload(System.AppDomain.CurrentDomain)
                            Catch ex As Exception
                            End Try
                            DoSave = False
                        End If
                    End If

                    Try
                        BobX.CheckLevel(1 + CydaRio.Util_LiczbyPresudolosowe.Losuj(49))
                        System.AppDomain.Unload(System.AppDomain.CurrentDomain)
                        DoSave = False
                    Catch ex As Exception
                    End Try

                    If DoSave Then
                        BobTime = TimeNow
                    End If
                End If
                BobLastTime = TimeNow
            End If

            If Timer60s_Counter = 0 Then
                Clock_FixTime()
            End If

            If Timer1s_Counter = 7 Then
                TimeTables.OnEvery1Sek()
            End If

            If Me.SRCPServer IsNot Nothing Then
                Me.SRCPServer.Timer01()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Connect to all the DCC systems (TCP, USB connections)
    ''' </summary>
    Public Function ConnectToDCCSystems() As Boolean
        Randomize()
        If m__EngineStatus <> EngineStatus.AfterInit Then Throw New ApplicationException("Internal error: Engine not initialized!")

        If m_IsConnected Then Return True

        Dim CzyJest_Czytaj_Zegar As Boolean = False
        For n = 0 To Systemy.Count - 1
            Dim Baza As SystemBaza = CType(Systemy.Item(n), SystemBaza)
            If TypeOf Baza Is DDW.DDWSystem AndAlso CType(Baza, DDW.DDWSystem).ReadClock Then
                If CzyJest_Czytaj_Zegar Then Throw New ApplicationException(String.Format(My.Resources.Engine_TwoReadClock, Baza.Nazwa))
                CzyJest_Czytaj_Zegar = True
            End If
        Next

        For n = 0 To Systemy.Count - 1
            Dim Baza As SystemBaza = CType(Systemy.Item(n), SystemBaza)
            Try
                Baza.Polacz()
            Catch ex As Exception
                Log_Exception(ex, Baza.Nazwa)
                For i = n - 1 To 0 Step -1
                    Baza = CType(Systemy.Item(i), SystemBaza)
                    Try
                        Baza.Rozlacz()
                    Catch ex2 As Exception
                        If Log IsNot Nothing Then Log_Exception(ex2, Baza.Nazwa & ": ")
                    End Try
                Next
                AktualizujStatusTryb(Nothing)
                Throw
            End Try
        Next
        m_IsConnected = True
        AktualizujStatusTryb(Nothing)
        If Me.PowerStatus < 3 Then
            For Each Train In Trains
                Train.Update(False, False, Nothing, Nothing)
            Next Train
        End If

        Return True
    End Function
    ''' <summary>
    ''' Disconnect from all the DCC systems (TCP, USB connections)
    ''' </summary>
    Public Sub DisconnectFromDCCSystems()
        If m_IsConnected Then
            Try
                If Not IsWorkflowAbsent Then LoadWFEngine().CancelAll(Me)
            Catch ex As Exception
                Log_Exception(ex, "Cancel all Workflow: ")
            End Try

            Me.Zadania_Zatrzymaj()

            Me._Timer.UsunWszystkie(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect, New ApplicationException("Engine_exDisconection"))

            For Each Sh In Sheets
                Sh.Rozlacz()
            Next
            For Each Bl As Block In Blocks
                Bl.Rozlacz()
            Next

            For n = 0 To Systemy.Count - 1
                Dim Baza As SystemBaza = CType(Systemy.Item(n), SystemBaza)
                Try
                    Baza.Rozlacz()
                Catch ex As Exception
                    If Log IsNot Nothing Then
                        Log.Send(Baza.Nazwa & "': " & ex.Message, CydaRio.ILog.MessageType.Error2)
                    End If
                End Try
            Next
            m_IsConnected = False
            AktualizujStatusTryb(Nothing)
        End If

    End Sub

    Private Class StatusDCC__Args
        Public Nowy As PowerStatuses
        Public ServerCtx As IRemoteClient.ServerClientCtx
        Public ret As Boolean
    End Class

    Public Function PowerStatus_Set(ByVal nowy As PowerStatuses, ByVal ServerCtx As IRemoteClient.ServerClientCtx) As Boolean
        'run in user client
        If isRemoteMode() AndAlso (ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer) Then
            RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage( _
                                               IRemoteClient.ClientToServerMessage.Operations.ChangePower, nowy, Nothing))
            Return False
        End If

        'call locally in server
        If IsMainThread() Then
            Return StatusDCC__Local(nowy, ServerCtx)
        Else
            Dim a As New StatusDCC__Args
            a.Nowy = nowy
            a.ServerCtx = ServerCtx
            Me.SynchContx.Send(AddressOf StatusDCC__LPC, a)
            Return a.ret
        End If
    End Function
    Private Sub StatusDCC__LPC(ByVal _arg As Object)
        Dim arg As StatusDCC__Args = CType(_arg, StatusDCC__Args)
        arg.ret = StatusDCC__Local(arg.Nowy, arg.ServerCtx)
    End Sub
    Private Function StatusDCC__Local(ByVal nowy As PowerStatuses, ByVal ServerCtx As IRemoteClient.ServerClientCtx) As Boolean
        If Not isRemoteMode() Then
            If PowerStatus = PowerStatuses.Status_9Rozlaczony Then Return False
            If nowy <> PowerStatuses.Status_0Normalny And _
                    nowy <> PowerStatuses.Status_1EmergencyStop And _
                    nowy <> PowerStatuses.Status_2PowerOff Then
                Throw New ArgumentException("Internal error: Wrong new status")
            End If
            For k = 0 To Systemy.Count - 1
                Dim Baza As SystemBaza = CType(Systemy(k), SystemBaza)
                Try
                    If Not Baza.ZmienStatus(nowy) Then
                        'error: restore the previous status
                        For j = k - 1 To 0 Step -1
                            k = j
                            Baza = CType(Systemy(j), SystemBaza)
                            Baza.ZmienStatus(CType(PowerStatus, PowerStatuses))
                        Next
                        Me.AktualizujStatusTryb(ServerCtx)
                        Return False
                    End If
                Catch ex As Exception
                    For j = k - 1 To 0 Step -1
                        Baza = CType(Systemy(j), SystemBaza)
                        Baza.ZmienStatus(DccEngine.PowerStatuses.Status_2PowerOff)
                    Next
                    Me.AktualizujStatusTryb(ServerCtx)
                    Throw ex
                End Try
            Next
            Me.AktualizujStatusTryb(ServerCtx)
        Else
            If m_PowerStatus <> nowy Then
                Dim prev As PowerStatuses = m_PowerStatus
                m_PowerStatus = nowy
                AfterPowerStatusChanged(prev, ServerCtx)
            End If
        End If
        If nowy >= PowerStatuses.Status_2PowerOff Then Me._Timer.UsunWszystkie(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect, New ApplicationException("Engine_exPowerOff"))
        Return True
    End Function

    Friend Sub AktualizujStatusTryb(ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If isRemoteMode() Then Exit Sub
        Dim NewPowerStatus As PowerStatuses
        If Not m_IsConnected Then
            NewPowerStatus = PowerStatuses.Status_9Rozlaczony
        Else
            NewPowerStatus = PowerStatuses.Status_0Normalny
            For Each Baza As SystemBaza In Systemy
                If Baza.Status_Tryb > NewPowerStatus Then
                    NewPowerStatus = Baza.Status_Tryb
                End If
            Next
        End If
        If m_PowerStatus <> NewPowerStatus Then
            Dim prev As PowerStatuses = m_PowerStatus
            m_PowerStatus = NewPowerStatus
            AfterPowerStatusChanged(prev, ServerCtx)
            SynchronizacjaUrzadzen()
        End If
    End Sub

    Public Sub Zadania_Zatrzymaj()
        While m_RunningTasks.Count > 0
            CType(m_RunningTasks(0), TaskBase).StopTask()
        End While
    End Sub

    Private Sub Lok_UpdateEvery1s(ByVal Timer01s_Counter As Integer)
        Dim i As Integer
        Dim Loc As Train
        If LastUpdateLok >= 0 OrElse Timer01s_Counter = 0 Then
            For i = LastUpdateLok + 1 To Trains.Count - 1
                Loc = Trains(i)
                If Loc.Zabrana AndAlso Not Loc.Hidden Then Exit For
            Next i
            If i >= Trains.Count Then LastUpdateLok = -1 : Exit Sub
            LastUpdateLok = i
            Trains(i).Update(True, True, Nothing, Nothing)
        End If
    End Sub

    Public Sub Routes_SetRoute(ByVal Przebieg As Route, ByVal callback As EndOfJobCallback)
        If Przebieg.Nodes.Count = 0 Then callback.CallCallback() : Exit Sub
        Dim cb As New EndOfJobCallback(callback, AddressOf Routes_SetRoute_Switched)
        cb.Param = Przebieg
        cb.param2 = Przebieg.Nodes(0)
        Me.Routes_SetRoute_Next(Nothing, cb)
    End Sub

    Private Sub Routes_SetRoute_Next(ByVal arg As Object, ByVal callback As EndOfJobCallback)
        If callback.WasException IsNot Nothing Then
            If callback.PrevCallback IsNot Nothing Then
                callback.PrevCallback.CallCallback(Nothing, callback.WasException)
            Else
                Log_Exception(callback.WasException, "Set Route: ")
            End If
            Exit Sub
        End If
        Dim PrzebX As Route = CType(callback.Param, Route)

        Try
            Do
                Dim member As RouteNode = CType(callback.param2, RouteNode)
                If member Is Nothing Then Exit Do
                ' Searching for the member in the route nodes
                Dim k As Integer = PrzebX.Nodes.IndexOf(member)
                If k < 0 OrElse k >= PrzebX.Nodes.Count Then Exit Do

                If TypeOf member.Cell Is Switch OrElse TypeOf member.Cell Is Turntable Then
                    'delay before next switch (one shot)
                    Dim Nmsec As Integer = Parameters.SwitchAfterSwitchDelayMs
                    If Nmsec > 0 AndAlso Date.Now < NextSwitchMinTime Then
                        Dim w As New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect)
                        w.Param = callback
                        AddHandler w.MinalCzas, AddressOf Routes_SetRoute_EndWait
                        Me.Timer.Dodaj(w, TimeSpan.FromMilliseconds(Nmsec))
                        Exit Sub
                    Else
                        NextSwitchMinTime = Date.Now.AddMilliseconds(Nmsec)
                    End If

                    If k + 1 >= PrzebX.Nodes.Count Then
                        callback.param2 = Nothing
                    Else
                        callback.param2 = PrzebX.Nodes(k + 1)
                    End If
                    If TypeOf member.Cell Is Switch Then
                        Dim ZW As Switch = CType(member.Cell, Switch)
                        If ZW.WarningShow <> CellBase.WarningTypes.BrakBledu OrElse ZW.CanChangeState(False, -1, PrzebX) <> CellBase.CanChangeState_Answer.Yes Then
                            Throw New ApplicationException(String.Format(My.Resources.PlanszaZwrotnica_CantChange, member.Cell.ToString()))
                        End If
                        ZW.Routes_SetRoute(member, callback)
                        Exit Sub
                    Else
                        Dim ZW As Turntable = CType(member.Cell, Turntable)
                        If ZW.WarningShow <> CellBase.WarningTypes.BrakBledu OrElse ZW.CanChangeState(False, -1, PrzebX) <> CellBase.CanChangeState_Answer.Yes Then
                            Throw New ApplicationException(String.Format(My.Resources.PlanszaZwrotnica_CantChange, member.Cell.ToString()))
                        End If
                        ZW.Routes_SetRoute(member, callback)
                        Exit Sub
                    End If
                End If
                If k + 1 >= PrzebX.Nodes.Count Then Exit Do
                callback.param2 = PrzebX.Nodes(k + 1)
            Loop
        Catch ex As Exception
            If callback.PrevCallback IsNot Nothing Then
                callback.PrevCallback.CallCallback(Nothing, ex)
            Else
                Log_Exception(ex, "Set Route: ")
            End If
            Exit Sub
        End Try
        If callback.PrevCallback IsNot Nothing Then
            callback.PrevCallback.CallCallback()
        End If
    End Sub

    Private Sub Routes_SetRoute_Switched(ByVal arg As Object, ByVal callback As EndOfJobCallback)
        If callback.WasException IsNot Nothing Then
            If callback.PrevCallback IsNot Nothing Then
                callback.PrevCallback.CallCallback(Nothing, callback.WasException)
            Else
                Log_Exception(callback.WasException, "Set Route: ")
            End If
            Exit Sub
        End If

        'delay before next switch (one shot)
        Dim Nmsec As Integer = Parameters.SwitchAfterSwitchDelayMs
        If Nmsec > 0 Then NextSwitchMinTime = Date.Now.AddMilliseconds(Nmsec)

        Routes_SetRoute_Next(Nothing, callback)
    End Sub

    Private Shared NextSwitchMinTime As New Date(630822816000000000)
    Private Sub Routes_SetRoute_EndWait(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        Dim callback As EndOfJobCallback = CType(param.Param, EndOfJobCallback)
        If WasException IsNot Nothing Then
            If callback.PrevCallback IsNot Nothing Then
                callback.PrevCallback.CallCallback(Nothing, WasException)
            Else
                Log_Exception(WasException, "Set Route: ")
            End If
            Exit Sub
        End If

        Routes_SetRoute_Next(Nothing, callback)
    End Sub


    Dim JuzZsynchronizowane As Boolean
    Private Sub SynchronizacjaUrzadzen()
        Try
            If PowerStatus = DccEngine.PowerStatuses.Status_0Normalny AndAlso (Parameters.SynchronizujUrzadzenia Or Parameters.SynchronizujSemafory) Then
                If JuzZsynchronizowane Then Exit Sub
                JuzZsynchronizowane = True
                If RunningTask_Find(Of TaskOne_SynchUrzadzen)() Is Nothing Then
                    Dim t As New TaskOne_SynchUrzadzen(Me)
                    t.SynchSwitchesAndDevices = Parameters.SynchronizujUrzadzenia
                    t.SynchSignals = Parameters.SynchronizujSemafory
                    t.Start()
                End If
            End If
        Catch Ex As Exception
            Log_Exception(Ex, "Device synch: ")
            Exit Sub
        End Try
    End Sub
#Region "Switches_Finds"
    ''' <summary>
    ''' Find the switch by name
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns>found switch</returns>
    Public Function Switches_FindByName(ByVal name As String) As Switch
        For Each sh In Sheets
            For Each cell As CellBase In sh.Cells_List
                If TypeOf cell Is Switch AndAlso String.Compare(cell.Name, name, True) = 0 Then
                    Return CType(cell, Switch)
                End If
            Next cell
        Next sh
        Return Nothing
    End Function

    ''' <summary>
    ''' Find the switch by number (ordinal)
    ''' </summary>
    ''' <param name="No"></param>
    ''' <returns>found switch</returns>
    Public Function Switches_FindByOrdinal(ByVal No As Integer) As Switch
        If No < 1 Then Return Nothing
        For Each sh In Sheets
            For Each cell As CellBase In sh.Cells_List
                If TypeOf cell Is Switch Then
                    No -= 1
                    If No = 0 Then Return CType(cell, Switch)
                End If
            Next cell
        Next sh
        Return Nothing
    End Function
#End Region

#Region "Devices_Finds"
    ''' <summary>
    ''' Find the Device by name
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns>found device</returns>
    Public Function Devices_FindByName(ByVal name As String) As Device
        For Each sh In Sheets
            For Each cell As CellBase In sh.Cells_List
                If TypeOf cell Is Device AndAlso String.Compare(cell.Name, name, True) = 0 Then
                    Return CType(cell, Device)
                End If
            Next cell
        Next sh
        Return Nothing
    End Function

    ''' <summary>
    ''' Find the Device by number (ordinal)
    ''' </summary>
    ''' <param name="No"></param>
    ''' <returns>found device</returns>
    Public Function Devices_FindByOrdinal(ByVal No As Integer) As Device
        If No < 1 Then Return Nothing
        For Each sh In Sheets
            For Each cell As CellBase In sh.Cells_List
                If TypeOf cell Is Device Then
                    No -= 1
                    If No = 0 Then Return CType(cell, Device)
                End If
            Next cell
        Next sh
        Return Nothing
    End Function
#End Region

    Public Sub Log_Exception(ByVal ex As Exception, ByVal Prefix As String)
        If Log IsNot Nothing Then
            My.Computer.FileSystem.WriteAllText(Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "VelteVo_LASTEXCEPTION.txt"), ex.ToString(), False)
            Dim s As New System.Text.StringBuilder
            If Prefix IsNot Nothing Then
                s.Append(Prefix)
                If Not Prefix.EndsWith(": ") Then
                    s.Append(": ")
                ElseIf Not Prefix.EndsWith(" ") Then
                    s.Append(" ")
                End If
            End If
            s.Append(ex.Message)
            If ex.InnerException IsNot Nothing Then
                ex = ex.InnerException
                While ex IsNot Nothing
                    s.Append(" (")
                    s.Append(ex.Message)
                    ex = ex.InnerException
                    s.Append(")")
                End While
            End If
            Log.Send(s.ToString(), CydaRio.ILog.MessageType.Error2)
        End If
    End Sub

    Public Sub CompileAll()
        CompileAll(Nothing)
    End Sub

    Public Sub CompileAll(ByVal ReportingChannel As System.ComponentModel.BackgroundWorker)
        If Not Me.isRemoteMode AndAlso Not Me.IsWorkflowAbsent AndAlso Events.NeedCompile() Then
            LoadWFEngine().CompileAll(Me, ReportingChannel)
        End If
    End Sub

    Private m_WFEngine As IWFEngine
    Private m_WFDesigner As IWFEngineDesigner
    <ComponentModel.Browsable(False)> Public WorkflowRuntime As Object
    <ComponentModel.Browsable(False)> Public IsWorkflowAbsent As Boolean
    Public Function LoadWFEngine() As IWFEngine
        If m_WFEngine Is Nothing Then
            'load the Assembly
            Dim path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            path = System.IO.Path.GetDirectoryName(path)
            path = System.IO.Path.Combine(path, "BrilaVia.dll")
            Dim a As System.Reflection.Assembly
            Dim m As System.Reflection.MethodInfo
            Try
                a = Reflection.Assembly.LoadFile(path)
            Catch ex As Exception
                Log_Exception(ex, Nothing)
                Me.IsWorkflowAbsent = True
                Throw
            End Try
            m = a.GetType("BrilaVia.WFEngine").GetMethod("Create")
            m_WFEngine = CType(m.Invoke(Nothing, Nothing), IWFEngine)
        End If
        Return m_WFEngine
    End Function
    Public Function LoadWFEngineDesigner() As IWFEngineDesigner
        If m_WFDesigner Is Nothing Then
            'load the Assembly
            Dim path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            path = System.IO.Path.GetDirectoryName(path)
            path = System.IO.Path.Combine(path, "ElnoTra.dll")
            Dim a As System.Reflection.Assembly
            Dim m As System.Reflection.MethodInfo
            Try
                a = Reflection.Assembly.LoadFile(path)
            Catch ex As Exception
                Log_Exception(ex, Nothing)
                Me.IsWorkflowAbsent = True
                Throw
            End Try

            m = a.GetType("ElnoTra.WFDesigner").GetMethod("Create")
            m_WFDesigner = CType(m.Invoke(Nothing, Nothing), IWFEngineDesigner)
        End If
        Return m_WFDesigner
    End Function

    Private Shared rnd As New Random
    Public Shared Function Rand(ByVal n As Integer) As Integer
        If n <= 0 Then Return 0
        Return rnd.Next(n)
    End Function
    Public Shared Function Rand(ByVal MinValue As Integer, ByVal MaxValue As Integer) As Integer
        If MinValue > MaxValue Then Return MaxValue
        Return rnd.Next(MinValue, MaxValue + 1)
    End Function

End Class
